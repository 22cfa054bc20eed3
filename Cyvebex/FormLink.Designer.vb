Partial Class FormLink
    Inherits System.Windows.Forms.Form

    Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnNoLinkToDB As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents gridWeightBrowse As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents gridFoodBrowse As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents SplitterIngredientBrowse1 As System.Windows.Forms.Splitter
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents dvWeightBrowse As System.Data.DataView
    Friend WithEvents dvFoodBrowse As System.Data.DataView
    Friend WithEvents treeFoodGroup As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents dvWeightSearch As System.Data.DataView
    Friend WithEvents gridWeightSearch As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents gridFoodSearch As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents dvFoodSearch As System.Data.DataView
    Friend WithEvents btnCopyUnit As System.Windows.Forms.Button
    Friend WithEvents btnCopyIngredient As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents SplitterIngredientSearch As System.Windows.Forms.Splitter
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents PanelLinkBrowse As System.Windows.Forms.Panel
    Friend WithEvents PanelLinkSearch As System.Windows.Forms.Panel
    Friend WithEvents _FormLinkAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents _FormLinkUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormLinkUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormLinkUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents _FormLinkUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents lblLinkDescriptTxt As System.Windows.Forms.Label
    Friend WithEvents lblLinkFoodTxt As System.Windows.Forms.Label
    Friend WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents lblLinkUnitTxt As System.Windows.Forms.Label
    Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents UTELinkUnitVal As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents lblLinkDescriptVal As System.Windows.Forms.Label
    Friend WithEvents lblLinkFoodVal As System.Windows.Forms.Label
    Friend WithEvents lblLinkFood_DescrTxt As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents UTELinkFood_DescrVal As Infragistics.Win.UltraWinEditors.UltraTextEditor

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, New System.Guid("7c331c0f-c6df-4782-a20a-d241bb9adb40"))
        Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("d3e888e9-5bd1-43c7-9781-a7cc64b9924c"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("7c331c0f-c6df-4782-a20a-d241bb9adb40"), -1)
        Dim DockableControlPane2 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("d6629c32-2b33-48b5-bb91-e136b23915e6"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("7c331c0f-c6df-4782-a20a-d241bb9adb40"), -1)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormLink))
        Me.PanelLinkSearch = New System.Windows.Forms.Panel
        Me.SplitterIngredientSearch = New System.Windows.Forms.Splitter
        Me.gridWeightSearch = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.gridFoodSearch = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.PanelLinkBrowse = New System.Windows.Forms.Panel
        Me.gridWeightBrowse = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.gridFoodBrowse = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.SplitterIngredientBrowse1 = New System.Windows.Forms.Splitter
        Me.treeFoodGroup = New Infragistics.Win.UltraWinTree.UltraTree
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.UTELinkFood_DescrVal = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblLinkFood_DescrTxt = New System.Windows.Forms.Label
        Me.lblLinkFoodTxt = New System.Windows.Forms.Label
        Me.lblLinkFoodVal = New System.Windows.Forms.Label
        Me.lblLinkDescriptVal = New System.Windows.Forms.Label
        Me.UTELinkUnitVal = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblLinkUnitTxt = New System.Windows.Forms.Label
        Me.lblLinkDescriptTxt = New System.Windows.Forms.Label
        Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._FormLinkUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormLinkUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormLinkUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormLinkUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormLinkAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.DockableWindow2 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.btnSearch = New System.Windows.Forms.Button
        Me.btnCopyIngredient = New System.Windows.Forms.Button
        Me.btnCopyUnit = New System.Windows.Forms.Button
        Me.dvFoodSearch = New System.Data.DataView
        Me.dvWeightSearch = New System.Data.DataView
        Me.dvFoodBrowse = New System.Data.DataView
        Me.dvWeightBrowse = New System.Data.DataView
        Me.btnNoLinkToDB = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button
        Me.PanelLinkSearch.SuspendLayout()
        CType(Me.gridWeightSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridFoodSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLinkBrowse.SuspendLayout()
        CType(Me.gridWeightBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridFoodBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.treeFoodGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WindowDockingArea1.SuspendLayout()
        Me.DockableWindow1.SuspendLayout()
        Me.DockableWindow2.SuspendLayout()
        CType(Me.dvFoodSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvWeightSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvFoodBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvWeightBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelLinkSearch
        '
        Me.PanelLinkSearch.Controls.AddRange(New System.Windows.Forms.Control() {Me.SplitterIngredientSearch, Me.gridWeightSearch, Me.gridFoodSearch})
        Me.PanelLinkSearch.Location = New System.Drawing.Point(1, 3)
        Me.PanelLinkSearch.Name = "PanelLinkSearch"
        Me.PanelLinkSearch.Size = New System.Drawing.Size(644, 307)
        Me.PanelLinkSearch.TabIndex = 28
        '
        'SplitterIngredientSearch
        '
        Me.SplitterIngredientSearch.BackColor = System.Drawing.SystemColors.Control
        Me.SplitterIngredientSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitterIngredientSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitterIngredientSearch.Location = New System.Drawing.Point(0, 216)
        Me.SplitterIngredientSearch.Name = "SplitterIngredientSearch"
        Me.SplitterIngredientSearch.Size = New System.Drawing.Size(644, 3)
        Me.SplitterIngredientSearch.TabIndex = 106
        Me.SplitterIngredientSearch.TabStop = False
        '
        'gridWeightSearch
        '
        Me.gridWeightSearch.AlphaBlendEnabled = False
        Me.gridWeightSearch.DisplayLayout.AddNewBox.Prompt = "Add ..."
        Appearance1.BackColor = System.Drawing.Color.LemonChiffon
        Appearance1.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridWeightSearch.DisplayLayout.Appearance = Appearance1
        UltraGridBand2.AddButtonCaption = "Recipe"
        UltraGridBand2.ScrollTipField = "Recipe"
        Me.gridWeightSearch.DisplayLayout.BandsSerializer.Add(UltraGridBand2)
        Me.gridWeightSearch.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance2.BackColor = System.Drawing.Color.Khaki
        Appearance2.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridWeightSearch.DisplayLayout.CaptionAppearance = Appearance2
        Me.gridWeightSearch.DisplayLayout.GroupByBox.Prompt = "Drag a column header here to group by that column."
        Me.gridWeightSearch.DisplayLayout.MaxColScrollRegions = 2
        Me.gridWeightSearch.DisplayLayout.MaxRowScrollRegions = 2
        Me.gridWeightSearch.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridWeightSearch.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridWeightSearch.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.gridWeightSearch.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridWeightSearch.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridWeightSearch.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridWeightSearch.DisplayLayout.Override.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.NotAllowed
        Me.gridWeightSearch.DisplayLayout.Override.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed
        Me.gridWeightSearch.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridWeightSearch.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.gridWeightSearch.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridWeightSearch.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridWeightSearch.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridWeightSearch.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.gridWeightSearch.DisplayLayout.Override.DefaultColWidth = 0
        Appearance3.BackColor = System.Drawing.Color.Khaki
        Appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridWeightSearch.DisplayLayout.Override.HeaderAppearance = Appearance3
        Me.gridWeightSearch.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
        Appearance4.BackColor = System.Drawing.Color.LemonChiffon
        Appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.gridWeightSearch.DisplayLayout.Override.RowAppearance = Appearance4
        Me.gridWeightSearch.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance5.BackColor = System.Drawing.Color.Khaki
        Me.gridWeightSearch.DisplayLayout.Override.SelectedRowAppearance = Appearance5
        Me.gridWeightSearch.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridWeightSearch.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridWeightSearch.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        Me.gridWeightSearch.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred
        Me.gridWeightSearch.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridWeightSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridWeightSearch.Location = New System.Drawing.Point(0, 216)
        Me.gridWeightSearch.Name = "gridWeightSearch"
        Me.gridWeightSearch.Size = New System.Drawing.Size(644, 91)
        Me.gridWeightSearch.TabIndex = 105
        Me.gridWeightSearch.Text = "Select an equivalent or similar Unit by clicking on the checkboxes"
        Me.gridWeightSearch.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
        '
        'gridFoodSearch
        '
        Me.gridFoodSearch.AlphaBlendEnabled = False
        Me.gridFoodSearch.DisplayLayout.AddNewBox.Prompt = "Add ..."
        Appearance6.BackColor = System.Drawing.Color.LemonChiffon
        Appearance6.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridFoodSearch.DisplayLayout.Appearance = Appearance6
        UltraGridBand1.AddButtonCaption = "Recipe"
        UltraGridBand1.ScrollTipField = "Recipe"
        Me.gridFoodSearch.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.gridFoodSearch.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance7.BackColor = System.Drawing.Color.Khaki
        Appearance7.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridFoodSearch.DisplayLayout.CaptionAppearance = Appearance7
        Me.gridFoodSearch.DisplayLayout.GroupByBox.Prompt = "Drag a column header here to group by that column."
        Me.gridFoodSearch.DisplayLayout.MaxColScrollRegions = 2
        Me.gridFoodSearch.DisplayLayout.MaxRowScrollRegions = 2
        Me.gridFoodSearch.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridFoodSearch.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridFoodSearch.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.gridFoodSearch.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridFoodSearch.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridFoodSearch.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridFoodSearch.DisplayLayout.Override.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.NotAllowed
        Me.gridFoodSearch.DisplayLayout.Override.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed
        Me.gridFoodSearch.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridFoodSearch.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.gridFoodSearch.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridFoodSearch.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridFoodSearch.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridFoodSearch.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.gridFoodSearch.DisplayLayout.Override.DefaultColWidth = 0
        Appearance8.BackColor = System.Drawing.Color.Khaki
        Appearance8.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridFoodSearch.DisplayLayout.Override.HeaderAppearance = Appearance8
        Me.gridFoodSearch.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
        Appearance9.BackColor = System.Drawing.Color.LemonChiffon
        Appearance9.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.gridFoodSearch.DisplayLayout.Override.RowAppearance = Appearance9
        Me.gridFoodSearch.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance10.BackColor = System.Drawing.Color.Khaki
        Me.gridFoodSearch.DisplayLayout.Override.SelectedRowAppearance = Appearance10
        Me.gridFoodSearch.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridFoodSearch.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridFoodSearch.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        Me.gridFoodSearch.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred
        Me.gridFoodSearch.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridFoodSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridFoodSearch.Name = "gridFoodSearch"
        Me.gridFoodSearch.Size = New System.Drawing.Size(644, 216)
        Me.gridFoodSearch.TabIndex = 104
        Me.gridFoodSearch.Text = "Select an equivalent or similar Ingredient by clicking on the checkboxes"
        Me.gridFoodSearch.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
        '
        'PanelLinkBrowse
        '
        Me.PanelLinkBrowse.Controls.AddRange(New System.Windows.Forms.Control() {Me.gridWeightBrowse, Me.Splitter1, Me.gridFoodBrowse, Me.SplitterIngredientBrowse1, Me.treeFoodGroup})
        Me.PanelLinkBrowse.Location = New System.Drawing.Point(1, 3)
        Me.PanelLinkBrowse.Name = "PanelLinkBrowse"
        Me.PanelLinkBrowse.Size = New System.Drawing.Size(644, 307)
        Me.PanelLinkBrowse.TabIndex = 29
        '
        'gridWeightBrowse
        '
        Me.gridWeightBrowse.AlphaBlendEnabled = False
        Me.gridWeightBrowse.DisplayLayout.AddNewBox.Prompt = "Add ..."
        Appearance11.BackColor = System.Drawing.Color.LemonChiffon
        Appearance11.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridWeightBrowse.DisplayLayout.Appearance = Appearance11
        Me.gridWeightBrowse.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance12.BackColor = System.Drawing.Color.Khaki
        Appearance12.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridWeightBrowse.DisplayLayout.CaptionAppearance = Appearance12
        Me.gridWeightBrowse.DisplayLayout.GroupByBox.Prompt = "Drag a column header here to group by that column."
        Me.gridWeightBrowse.DisplayLayout.MaxColScrollRegions = 2
        Me.gridWeightBrowse.DisplayLayout.MaxRowScrollRegions = 2
        Me.gridWeightBrowse.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridWeightBrowse.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridWeightBrowse.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.gridWeightBrowse.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridWeightBrowse.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridWeightBrowse.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridWeightBrowse.DisplayLayout.Override.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.NotAllowed
        Me.gridWeightBrowse.DisplayLayout.Override.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed
        Me.gridWeightBrowse.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridWeightBrowse.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.gridWeightBrowse.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridWeightBrowse.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridWeightBrowse.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridWeightBrowse.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.gridWeightBrowse.DisplayLayout.Override.DefaultColWidth = 0
        Appearance13.BackColor = System.Drawing.Color.Khaki
        Appearance13.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridWeightBrowse.DisplayLayout.Override.HeaderAppearance = Appearance13
        Me.gridWeightBrowse.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
        Appearance14.BackColor = System.Drawing.Color.LemonChiffon
        Appearance14.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.gridWeightBrowse.DisplayLayout.Override.RowAppearance = Appearance14
        Me.gridWeightBrowse.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance15.BackColor = System.Drawing.Color.Khaki
        Me.gridWeightBrowse.DisplayLayout.Override.SelectedRowAppearance = Appearance15
        Me.gridWeightBrowse.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridWeightBrowse.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridWeightBrowse.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        Me.gridWeightBrowse.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred
        Me.gridWeightBrowse.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridWeightBrowse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridWeightBrowse.Location = New System.Drawing.Point(167, 219)
        Me.gridWeightBrowse.Name = "gridWeightBrowse"
        Me.gridWeightBrowse.Size = New System.Drawing.Size(477, 88)
        Me.gridWeightBrowse.TabIndex = 206
        Me.gridWeightBrowse.Text = "Select an equivalent or similar Unit by clicking on the checkboxes"
        Me.gridWeightBrowse.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(167, 216)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(477, 3)
        Me.Splitter1.TabIndex = 207
        Me.Splitter1.TabStop = False
        '
        'gridFoodBrowse
        '
        Me.gridFoodBrowse.AlphaBlendEnabled = False
        Me.gridFoodBrowse.DisplayLayout.AddNewBox.Prompt = "Add ..."
        Appearance16.BackColor = System.Drawing.Color.LemonChiffon
        Appearance16.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridFoodBrowse.DisplayLayout.Appearance = Appearance16
        Me.gridFoodBrowse.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance17.BackColor = System.Drawing.Color.Khaki
        Appearance17.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridFoodBrowse.DisplayLayout.CaptionAppearance = Appearance17
        Me.gridFoodBrowse.DisplayLayout.GroupByBox.Prompt = "Drag a column header here to group by that column."
        Me.gridFoodBrowse.DisplayLayout.MaxColScrollRegions = 2
        Me.gridFoodBrowse.DisplayLayout.MaxRowScrollRegions = 2
        Me.gridFoodBrowse.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridFoodBrowse.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridFoodBrowse.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.gridFoodBrowse.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridFoodBrowse.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridFoodBrowse.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridFoodBrowse.DisplayLayout.Override.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.NotAllowed
        Me.gridFoodBrowse.DisplayLayout.Override.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed
        Me.gridFoodBrowse.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridFoodBrowse.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.gridFoodBrowse.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridFoodBrowse.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridFoodBrowse.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridFoodBrowse.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.gridFoodBrowse.DisplayLayout.Override.DefaultColWidth = 0
        Appearance18.BackColor = System.Drawing.Color.Khaki
        Appearance18.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridFoodBrowse.DisplayLayout.Override.HeaderAppearance = Appearance18
        Me.gridFoodBrowse.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
        Appearance19.BackColor = System.Drawing.Color.LemonChiffon
        Appearance19.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.gridFoodBrowse.DisplayLayout.Override.RowAppearance = Appearance19
        Me.gridFoodBrowse.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance20.BackColor = System.Drawing.Color.Khaki
        Me.gridFoodBrowse.DisplayLayout.Override.SelectedRowAppearance = Appearance20
        Me.gridFoodBrowse.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridFoodBrowse.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridFoodBrowse.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        Me.gridFoodBrowse.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred
        Me.gridFoodBrowse.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridFoodBrowse.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridFoodBrowse.Location = New System.Drawing.Point(167, 0)
        Me.gridFoodBrowse.Name = "gridFoodBrowse"
        Me.gridFoodBrowse.Size = New System.Drawing.Size(477, 216)
        Me.gridFoodBrowse.TabIndex = 201
        Me.gridFoodBrowse.Text = "Select an equivalent or similar Ingredient by clicking on the checkboxes"
        Me.gridFoodBrowse.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
        '
        'SplitterIngredientBrowse1
        '
        Me.SplitterIngredientBrowse1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitterIngredientBrowse1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitterIngredientBrowse1.Location = New System.Drawing.Point(164, 0)
        Me.SplitterIngredientBrowse1.Name = "SplitterIngredientBrowse1"
        Me.SplitterIngredientBrowse1.Size = New System.Drawing.Size(3, 307)
        Me.SplitterIngredientBrowse1.TabIndex = 109
        Me.SplitterIngredientBrowse1.TabStop = False
        '
        'treeFoodGroup
        '
        Appearance21.BackColor = System.Drawing.Color.LemonChiffon
        Me.treeFoodGroup.Appearance = Appearance21
        Me.treeFoodGroup.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.treeFoodGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeFoodGroup.Name = "treeFoodGroup"
        Me.treeFoodGroup.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Solid
        Appearance22.BackColor = System.Drawing.Color.Khaki
        Appearance22.ForeColor = System.Drawing.SystemColors.ControlText
        Override1.ActiveNodeAppearance = Appearance22
        Override1.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Extended
        Override1.TipStyleNode = Infragistics.Win.UltraWinTree.TipStyleNode.Hide
        Me.treeFoodGroup.Override = Override1
        Me.treeFoodGroup.Size = New System.Drawing.Size(164, 307)
        Me.treeFoodGroup.TabIndex = 200
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 465.0R
        Me.ReSize1.InitialHostContainerWidth = 648.0R
        Me.ReSize1.Tag = Nothing
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Location = New System.Drawing.Point(402, 436)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.btnOK, "Accept Link and Return to Ingredient Table")
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(530, 436)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.btnCancel, "Cancel and Return to Ingredient Table")
        '
        'UTELinkFood_DescrVal
        '
        Appearance23.BackColor = System.Drawing.Color.Moccasin
        Appearance23.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.UTELinkFood_DescrVal.Appearance = Appearance23
        Me.UTELinkFood_DescrVal.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.UTELinkFood_DescrVal.Location = New System.Drawing.Point(116, 360)
        Me.UTELinkFood_DescrVal.MaxLength = 100
        Me.UTELinkFood_DescrVal.Name = "UTELinkFood_DescrVal"
        Me.UTELinkFood_DescrVal.Size = New System.Drawing.Size(396, 19)
        Me.UTELinkFood_DescrVal.SupportThemes = False
        Me.UTELinkFood_DescrVal.TabIndex = 1
        Me.UTELinkFood_DescrVal.Text = "Your Ingredient"
        '
        'lblLinkFood_DescrTxt
        '
        Me.lblLinkFood_DescrTxt.Location = New System.Drawing.Point(0, 364)
        Me.lblLinkFood_DescrTxt.Name = "lblLinkFood_DescrTxt"
        Me.lblLinkFood_DescrTxt.Size = New System.Drawing.Size(100, 16)
        Me.lblLinkFood_DescrTxt.TabIndex = 15
        Me.lblLinkFood_DescrTxt.Text = "Your Ingredient:"
        '
        'lblLinkFoodTxt
        '
        Me.lblLinkFoodTxt.Location = New System.Drawing.Point(0, 344)
        Me.lblLinkFoodTxt.Name = "lblLinkFoodTxt"
        Me.lblLinkFoodTxt.Size = New System.Drawing.Size(120, 16)
        Me.lblLinkFoodTxt.TabIndex = 17
        Me.lblLinkFoodTxt.Text = "Nutrient DB Ingredient:"
        '
        'lblLinkFoodVal
        '
        Me.lblLinkFoodVal.BackColor = System.Drawing.Color.LemonChiffon
        Me.lblLinkFoodVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLinkFoodVal.Location = New System.Drawing.Point(116, 340)
        Me.lblLinkFoodVal.Name = "lblLinkFoodVal"
        Me.lblLinkFoodVal.Size = New System.Drawing.Size(528, 16)
        Me.lblLinkFoodVal.TabIndex = 18
        Me.lblLinkFoodVal.Text = "Nutrient DB Ingredient"
        Me.lblLinkFoodVal.UseMnemonic = False
        '
        'lblLinkDescriptVal
        '
        Me.lblLinkDescriptVal.BackColor = System.Drawing.Color.LemonChiffon
        Me.lblLinkDescriptVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLinkDescriptVal.Location = New System.Drawing.Point(116, 388)
        Me.lblLinkDescriptVal.Name = "lblLinkDescriptVal"
        Me.lblLinkDescriptVal.Size = New System.Drawing.Size(528, 16)
        Me.lblLinkDescriptVal.TabIndex = 22
        Me.lblLinkDescriptVal.Text = "Nutrient DB Unit"
        Me.lblLinkDescriptVal.UseMnemonic = False
        '
        'UTELinkUnitVal
        '
        Appearance24.BackColor = System.Drawing.Color.Moccasin
        Appearance24.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.UTELinkUnitVal.Appearance = Appearance24
        Me.UTELinkUnitVal.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.UTELinkUnitVal.Location = New System.Drawing.Point(116, 408)
        Me.UTELinkUnitVal.MaxLength = 100
        Me.UTELinkUnitVal.Name = "UTELinkUnitVal"
        Me.UTELinkUnitVal.Size = New System.Drawing.Size(396, 19)
        Me.UTELinkUnitVal.SupportThemes = False
        Me.UTELinkUnitVal.TabIndex = 2
        Me.UTELinkUnitVal.Text = "Your Unit"
        '
        'lblLinkUnitTxt
        '
        Me.lblLinkUnitTxt.Location = New System.Drawing.Point(0, 412)
        Me.lblLinkUnitTxt.Name = "lblLinkUnitTxt"
        Me.lblLinkUnitTxt.Size = New System.Drawing.Size(100, 16)
        Me.lblLinkUnitTxt.TabIndex = 20
        Me.lblLinkUnitTxt.Text = "Your Unit:"
        '
        'lblLinkDescriptTxt
        '
        Me.lblLinkDescriptTxt.Location = New System.Drawing.Point(0, 392)
        Me.lblLinkDescriptTxt.Name = "lblLinkDescriptTxt"
        Me.lblLinkDescriptTxt.Size = New System.Drawing.Size(100, 16)
        Me.lblLinkDescriptTxt.TabIndex = 21
        Me.lblLinkDescriptTxt.Text = "Nutrient DB Unit:"
        '
        'UltraDockManager1
        '
        Appearance25.BackColor = System.Drawing.Color.PapayaWhip
        Me.UltraDockManager1.DefaultGroupSettings.TabAreaAppearance = Appearance25
        Me.UltraDockManager1.DefaultGroupSettings.TabLocation = Infragistics.Win.UltraWinDock.Location.Bottom
        Me.UltraDockManager1.DefaultGroupSettings.TabStyle = Infragistics.Win.UltraWinTabs.TabStyle.Office2003
        Appearance26.BackColor = System.Drawing.Color.DarkOrange
        Me.UltraDockManager1.DefaultPaneSettings.ActiveTabAppearance = Appearance26
        Me.UltraDockManager1.DefaultPaneSettings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowDockRight = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowDockTop = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowDragging = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowMaximize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowMinimize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraDockManager1.DefaultPaneSettings.AllowPin = Infragistics.Win.DefaultableBoolean.[False]
        Appearance27.BackColor = System.Drawing.Color.PapayaWhip
        Me.UltraDockManager1.DefaultPaneSettings.Appearance = Appearance27
        Me.UltraDockManager1.DefaultPaneSettings.BorderStylePane = Infragistics.Win.UIElementBorderStyle.OfficeStyle
        Me.UltraDockManager1.DefaultPaneSettings.DoubleClickAction = Infragistics.Win.UltraWinDock.PaneDoubleClickAction.None
        Appearance28.BackColor = System.Drawing.Color.DarkOrange
        Me.UltraDockManager1.DefaultPaneSettings.HotTrackingTabAppearance = Appearance28
        Me.UltraDockManager1.DefaultPaneSettings.ShowCaption = Infragistics.Win.DefaultableBoolean.[False]
        Appearance29.BackColor = System.Drawing.Color.Moccasin
        Me.UltraDockManager1.DefaultPaneSettings.TabAppearance = Appearance29
        DockAreaPane1.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockableControlPane1.Control = Me.PanelLinkSearch
        DockableControlPane1.OriginalControlBounds = New System.Drawing.Rectangle(152, 148, 200, 100)
        DockableControlPane1.Size = New System.Drawing.Size(646, 311)
        DockableControlPane1.Text = "Search Results"
        DockableControlPane2.Control = Me.PanelLinkBrowse
        DockableControlPane2.OriginalControlBounds = New System.Drawing.Rectangle(380, 148, 200, 100)
        DockableControlPane2.Size = New System.Drawing.Size(646, 311)
        DockableControlPane2.Text = "Browse Nutrient Database"
        DockAreaPane1.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1, DockableControlPane2})
        DockAreaPane1.Size = New System.Drawing.Size(648, 339)
        Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane1})
        Me.UltraDockManager1.HostControl = Me
        Me.UltraDockManager1.SplitterBarWidth = 0
        '
        '_FormLinkUnpinnedTabAreaLeft
        '
        Me._FormLinkUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._FormLinkUnpinnedTabAreaLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormLinkUnpinnedTabAreaLeft.Name = "_FormLinkUnpinnedTabAreaLeft"
        Me._FormLinkUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
        Me._FormLinkUnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 465)
        Me._FormLinkUnpinnedTabAreaLeft.TabIndex = 23
        '
        '_FormLinkUnpinnedTabAreaRight
        '
        Me._FormLinkUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._FormLinkUnpinnedTabAreaRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormLinkUnpinnedTabAreaRight.Location = New System.Drawing.Point(648, 0)
        Me._FormLinkUnpinnedTabAreaRight.Name = "_FormLinkUnpinnedTabAreaRight"
        Me._FormLinkUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
        Me._FormLinkUnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 465)
        Me._FormLinkUnpinnedTabAreaRight.TabIndex = 24
        '
        '_FormLinkUnpinnedTabAreaTop
        '
        Me._FormLinkUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._FormLinkUnpinnedTabAreaTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormLinkUnpinnedTabAreaTop.Name = "_FormLinkUnpinnedTabAreaTop"
        Me._FormLinkUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
        Me._FormLinkUnpinnedTabAreaTop.Size = New System.Drawing.Size(648, 0)
        Me._FormLinkUnpinnedTabAreaTop.TabIndex = 25
        '
        '_FormLinkUnpinnedTabAreaBottom
        '
        Me._FormLinkUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._FormLinkUnpinnedTabAreaBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormLinkUnpinnedTabAreaBottom.Location = New System.Drawing.Point(0, 465)
        Me._FormLinkUnpinnedTabAreaBottom.Name = "_FormLinkUnpinnedTabAreaBottom"
        Me._FormLinkUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
        Me._FormLinkUnpinnedTabAreaBottom.Size = New System.Drawing.Size(648, 0)
        Me._FormLinkUnpinnedTabAreaBottom.TabIndex = 26
        '
        '_FormLinkAutoHideControl
        '
        Me._FormLinkAutoHideControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormLinkAutoHideControl.Name = "_FormLinkAutoHideControl"
        Me._FormLinkAutoHideControl.Owner = Me.UltraDockManager1
        Me._FormLinkAutoHideControl.TabIndex = 27
        '
        'WindowDockingArea1
        '
        Me.WindowDockingArea1.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockableWindow1, Me.DockableWindow2})
        Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Top
        Me.WindowDockingArea1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me.WindowDockingArea1.Owner = Me.UltraDockManager1
        Me.WindowDockingArea1.Size = New System.Drawing.Size(648, 339)
        Me.WindowDockingArea1.TabIndex = 30
        '
        'DockableWindow1
        '
        Me.DockableWindow1.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelLinkBrowse})
        Me.DockableWindow1.Location = New System.Drawing.Point(-10000, 27)
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Owner = Me.UltraDockManager1
        Me.DockableWindow1.Size = New System.Drawing.Size(649, 311)
        Me.DockableWindow1.TabIndex = 0
        '
        'DockableWindow2
        '
        Me.DockableWindow2.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelLinkSearch})
        Me.DockableWindow2.Location = New System.Drawing.Point(1, 27)
        Me.DockableWindow2.Name = "DockableWindow2"
        Me.DockableWindow2.Owner = Me.UltraDockManager1
        Me.DockableWindow2.Size = New System.Drawing.Size(646, 311)
        Me.DockableWindow2.TabIndex = 1
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnSearch.Location = New System.Drawing.Point(146, 436)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 23)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "Repeat Search"
        Me.ToolTip1.SetToolTip(Me.btnSearch, "Search the Nutrient DB for Your Ingredient")
        '
        'btnCopyIngredient
        '
        Me.btnCopyIngredient.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopyIngredient.Location = New System.Drawing.Point(516, 360)
        Me.btnCopyIngredient.Name = "btnCopyIngredient"
        Me.btnCopyIngredient.Size = New System.Drawing.Size(128, 20)
        Me.btnCopyIngredient.TabIndex = 8
        Me.btnCopyIngredient.Text = "Copy from Nutrient DB"
        Me.ToolTip1.SetToolTip(Me.btnCopyIngredient, "Copy the Nutrient DB Ingredient to Your Ingredient")
        '
        'btnCopyUnit
        '
        Me.btnCopyUnit.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopyUnit.Location = New System.Drawing.Point(516, 408)
        Me.btnCopyUnit.Name = "btnCopyUnit"
        Me.btnCopyUnit.Size = New System.Drawing.Size(128, 20)
        Me.btnCopyUnit.TabIndex = 9
        Me.btnCopyUnit.Text = "Copy from Nutrient DB"
        Me.ToolTip1.SetToolTip(Me.btnCopyUnit, "Copy the Nutrient DB Unit to Your Unit")
        '
        'btnNoLinkToDB
        '
        Me.btnNoLinkToDB.BackColor = System.Drawing.SystemColors.Control
        Me.btnNoLinkToDB.Location = New System.Drawing.Point(274, 436)
        Me.btnNoLinkToDB.Name = "btnNoLinkToDB"
        Me.btnNoLinkToDB.Size = New System.Drawing.Size(100, 23)
        Me.btnNoLinkToDB.TabIndex = 5
        Me.btnNoLinkToDB.Text = "No Link to DB"
        Me.ToolTip1.SetToolTip(Me.btnNoLinkToDB, "Your Ingredient will not be Linked to the Nutrient DB; Return to Ingredient Table")
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Location = New System.Drawing.Point(18, 436)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(100, 23)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        Me.ToolTip1.SetToolTip(Me.btnHelp, "Display Help screen")
        '
        'FormLink
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(648, 465)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnHelp, Me._FormLinkAutoHideControl, Me.btnNoLinkToDB, Me.btnCopyUnit, Me.btnCopyIngredient, Me.btnSearch, Me.lblLinkDescriptVal, Me.UTELinkUnitVal, Me.lblLinkUnitTxt, Me.lblLinkDescriptTxt, Me.lblLinkFoodVal, Me.UTELinkFood_DescrVal, Me.btnCancel, Me.btnOK, Me.lblLinkFood_DescrTxt, Me.lblLinkFoodTxt, Me.WindowDockingArea1, Me._FormLinkUnpinnedTabAreaTop, Me._FormLinkUnpinnedTabAreaBottom, Me._FormLinkUnpinnedTabAreaLeft, Me._FormLinkUnpinnedTabAreaRight})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLink"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Link to Nutrient Database"
        Me.PanelLinkSearch.ResumeLayout(False)
        CType(Me.gridWeightSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridFoodSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLinkBrowse.ResumeLayout(False)
        CType(Me.gridWeightBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridFoodBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.treeFoodGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WindowDockingArea1.ResumeLayout(False)
        Me.DockableWindow1.ResumeLayout(False)
        Me.DockableWindow2.ResumeLayout(False)
        CType(Me.dvFoodSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvWeightSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvFoodBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvWeightBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
