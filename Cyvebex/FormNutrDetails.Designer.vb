Partial Class FormNutrDetails
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblDetailsNote1 As System.Windows.Forms.Label
    Friend WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents btnDetailsOK As System.Windows.Forms.Button
    Friend WithEvents dvDetailsIngredient As System.Data.DataView
    Friend WithEvents gridDetailsIngredients As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents PanelDetailsIngredients As System.Windows.Forms.Panel
    Friend WithEvents PanelDetailsDV As System.Windows.Forms.Panel
    Friend WithEvents _FormNutrDetailsUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormNutrDetailsUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormNutrDetailsUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormNutrDetailsUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _FormNutrDetailsAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents gridDetailsDV As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents lblDetailsNote2 As System.Windows.Forms.Label
    Friend WithEvents dvDetailsDV As System.Data.DataView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, New System.Guid("4a1ab51c-b1cb-48d0-a59c-09e9cac3ecfe"))
        Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("95ac44a5-fe1d-4adc-b6e2-9fdbe25ef0ab"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("4a1ab51c-b1cb-48d0-a59c-09e9cac3ecfe"), -1)
        Dim DockableControlPane2 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("bded1157-e747-44f8-98c6-3e54084a517c"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("4a1ab51c-b1cb-48d0-a59c-09e9cac3ecfe"), -1)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormNutrDetails))
        Me.PanelDetailsDV = New System.Windows.Forms.Panel
        Me.gridDetailsDV = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.PanelDetailsIngredients = New System.Windows.Forms.Panel
        Me.gridDetailsIngredients = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.dvDetailsIngredient = New System.Data.DataView
        Me.btnDetailsOK = New System.Windows.Forms.Button
        Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._FormNutrDetailsUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormNutrDetailsUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormNutrDetailsUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormNutrDetailsUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormNutrDetailsAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.DockableWindow2 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.dvDetailsDV = New System.Data.DataView
        Me.lblDetailsNote1 = New System.Windows.Forms.Label
        Me.lblDetailsNote2 = New System.Windows.Forms.Label
        Me.PanelDetailsDV.SuspendLayout()
        CType(Me.gridDetailsDV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDetailsIngredients.SuspendLayout()
        CType(Me.gridDetailsIngredients, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvDetailsIngredient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WindowDockingArea1.SuspendLayout()
        Me.DockableWindow1.SuspendLayout()
        Me.DockableWindow2.SuspendLayout()
        CType(Me.dvDetailsDV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelDetailsDV
        '
        Me.PanelDetailsDV.Controls.AddRange(New System.Windows.Forms.Control() {Me.gridDetailsDV})
        Me.PanelDetailsDV.Location = New System.Drawing.Point(1, 3)
        Me.PanelDetailsDV.Name = "PanelDetailsDV"
        Me.PanelDetailsDV.Size = New System.Drawing.Size(691, 435)
        Me.PanelDetailsDV.TabIndex = 110
        '
        'gridDetailsDV
        '
        Me.gridDetailsDV.AlphaBlendEnabled = False
        Me.gridDetailsDV.DisplayLayout.AddNewBox.Prompt = "Add ..."
        Appearance1.BackColor = System.Drawing.Color.LemonChiffon
        Appearance1.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridDetailsDV.DisplayLayout.Appearance = Appearance1
        UltraGridBand1.AddButtonCaption = "Recipe"
        UltraGridBand1.ScrollTipField = "Recipe"
        Me.gridDetailsDV.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.gridDetailsDV.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Appearance2.BackColor = System.Drawing.Color.Khaki
        Appearance2.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.gridDetailsDV.DisplayLayout.CaptionAppearance = Appearance2
        Me.gridDetailsDV.DisplayLayout.GroupByBox.Prompt = "Drag a column header here to group by that column."
        Me.gridDetailsDV.DisplayLayout.MaxColScrollRegions = 2
        Me.gridDetailsDV.DisplayLayout.MaxRowScrollRegions = 2
        Me.gridDetailsDV.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridDetailsDV.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridDetailsDV.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.gridDetailsDV.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridDetailsDV.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridDetailsDV.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridDetailsDV.DisplayLayout.Override.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.NotAllowed
        Me.gridDetailsDV.DisplayLayout.Override.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed
        Me.gridDetailsDV.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridDetailsDV.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.gridDetailsDV.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridDetailsDV.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Me.gridDetailsDV.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
        Me.gridDetailsDV.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.gridDetailsDV.DisplayLayout.Override.DefaultColWidth = 0
        Appearance3.BackColor = System.Drawing.Color.Khaki
        Appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.gridDetailsDV.DisplayLayout.Override.HeaderAppearance = Appearance3
        Me.gridDetailsDV.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.[Select]
        Appearance4.BackColor = System.Drawing.Color.LemonChiffon
        Appearance4.TextHAlign = Infragistics.Win.HAlign.Right
        Me.gridDetailsDV.DisplayLayout.Override.RowAppearance = Appearance4
        Me.gridDetailsDV.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance5.BackColor = System.Drawing.Color.Khaki
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridDetailsDV.DisplayLayout.Override.SelectedRowAppearance = Appearance5
        Me.gridDetailsDV.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridDetailsDV.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridDetailsDV.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        Me.gridDetailsDV.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridDetailsDV.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridDetailsDV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridDetailsDV.Name = "gridDetailsDV"
        Me.gridDetailsDV.Size = New System.Drawing.Size(691, 435)
        Me.gridDetailsDV.TabIndex = 106
        Me.gridDetailsDV.Text = "DV Title"
        Me.gridDetailsDV.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
        '
        'PanelDetailsIngredients
        '
        Me.PanelDetailsIngredients.Controls.AddRange(New System.Windows.Forms.Control() {Me.gridDetailsIngredients})
        Me.PanelDetailsIngredients.Location = New System.Drawing.Point(1, 3)
        Me.PanelDetailsIngredients.Name = "PanelDetailsIngredients"
        Me.PanelDetailsIngredients.Size = New System.Drawing.Size(691, 438)
        Me.PanelDetailsIngredients.TabIndex = 109
        '
        'gridDetailsIngredients
        '
        Me.gridDetailsIngredients.AlphaBlendEnabled = False
        Me.gridDetailsIngredients.DisplayLayout.AddNewBox.Prompt = "Add ..."
        Appearance6.BackColor = System.Drawing.Color.LemonChiffon
        Appearance6.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridDetailsIngredients.DisplayLayout.Appearance = Appearance6
        UltraGridBand2.AddButtonCaption = "Recipe"
        UltraGridBand2.ScrollTipField = "Recipe"
        Me.gridDetailsIngredients.DisplayLayout.BandsSerializer.Add(UltraGridBand2)
        Me.gridDetailsIngredients.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Appearance7.BackColor = System.Drawing.Color.Khaki
        Appearance7.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.gridDetailsIngredients.DisplayLayout.CaptionAppearance = Appearance7
        Me.gridDetailsIngredients.DisplayLayout.GroupByBox.Prompt = "Drag a column header here to group by that column."
        Me.gridDetailsIngredients.DisplayLayout.MaxColScrollRegions = 2
        Me.gridDetailsIngredients.DisplayLayout.MaxRowScrollRegions = 2
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.NotAllowed
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.gridDetailsIngredients.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridDetailsIngredients.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Me.gridDetailsIngredients.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
        Me.gridDetailsIngredients.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.gridDetailsIngredients.DisplayLayout.Override.DefaultColWidth = 0
        Appearance8.BackColor = System.Drawing.Color.Khaki
        Appearance8.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.gridDetailsIngredients.DisplayLayout.Override.HeaderAppearance = Appearance8
        Me.gridDetailsIngredients.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.[Select]
        Appearance9.BackColor = System.Drawing.Color.LemonChiffon
        Appearance9.TextHAlign = Infragistics.Win.HAlign.Right
        Me.gridDetailsIngredients.DisplayLayout.Override.RowAppearance = Appearance9
        Me.gridDetailsIngredients.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance10.BackColor = System.Drawing.Color.Khaki
        Appearance10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridDetailsIngredients.DisplayLayout.Override.SelectedRowAppearance = Appearance10
        Me.gridDetailsIngredients.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridDetailsIngredients.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridDetailsIngredients.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        Me.gridDetailsIngredients.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridDetailsIngredients.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridDetailsIngredients.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridDetailsIngredients.Name = "gridDetailsIngredients"
        Me.gridDetailsIngredients.Size = New System.Drawing.Size(691, 438)
        Me.gridDetailsIngredients.TabIndex = 105
        Me.gridDetailsIngredients.Text = "Ingredient Title"
        Me.gridDetailsIngredients.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 500
        Me.ReSize1.InitialHostContainerWidth = 695
        Me.ReSize1.Tag = Nothing
        '
        'btnDetailsOK
        '
        Me.btnDetailsOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnDetailsOK.Location = New System.Drawing.Point(310, 472)
        Me.btnDetailsOK.Name = "btnDetailsOK"
        Me.btnDetailsOK.TabIndex = 106
        Me.btnDetailsOK.Text = "OK"
        '
        'UltraDockManager1
        '
        Appearance11.BackColor = System.Drawing.Color.PapayaWhip
        Me.UltraDockManager1.DefaultGroupSettings.TabAreaAppearance = Appearance11
        Me.UltraDockManager1.DefaultGroupSettings.TabLocation = Infragistics.Win.UltraWinDock.Location.Bottom
        Me.UltraDockManager1.DefaultGroupSettings.TabStyle = Infragistics.Win.UltraWinTabs.TabStyle.ButtonStyle
        Appearance12.BackColor = System.Drawing.Color.DarkOrange
        Me.UltraDockManager1.DefaultPaneSettings.ActiveTabAppearance = Appearance12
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
        Appearance13.BackColor = System.Drawing.Color.PapayaWhip
        Me.UltraDockManager1.DefaultPaneSettings.Appearance = Appearance13
        Me.UltraDockManager1.DefaultPaneSettings.BorderStylePane = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraDockManager1.DefaultPaneSettings.DoubleClickAction = Infragistics.Win.UltraWinDock.PaneDoubleClickAction.None
        Appearance14.BackColor = System.Drawing.Color.DarkOrange
        Me.UltraDockManager1.DefaultPaneSettings.HotTrackingTabAppearance = Appearance14
        Me.UltraDockManager1.DefaultPaneSettings.ShowCaption = Infragistics.Win.DefaultableBoolean.[False]
        Appearance15.BackColor = System.Drawing.Color.Moccasin
        Me.UltraDockManager1.DefaultPaneSettings.TabAppearance = Appearance15
        DockAreaPane1.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockableControlPane1.Control = Me.PanelDetailsDV
        DockableControlPane1.OriginalControlBounds = New System.Drawing.Rectangle(420, 292, 200, 100)
        DockableControlPane1.Size = New System.Drawing.Size(693, 439)
        DockableControlPane1.Text = "Daily Values"
        DockableControlPane2.Control = Me.PanelDetailsIngredients
        DockableControlPane2.OriginalControlBounds = New System.Drawing.Rectangle(56, 192, 304, 196)
        DockableControlPane2.Size = New System.Drawing.Size(693, 439)
        DockableControlPane2.Text = "Ingredients"
        DockAreaPane1.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1, DockableControlPane2})
        DockAreaPane1.Size = New System.Drawing.Size(695, 467)
        Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane1})
        Me.UltraDockManager1.HostControl = Me
        Me.UltraDockManager1.SplitterBarWidth = 0
        '
        '_FormNutrDetailsUnpinnedTabAreaLeft
        '
        Me._FormNutrDetailsUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._FormNutrDetailsUnpinnedTabAreaLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormNutrDetailsUnpinnedTabAreaLeft.Name = "_FormNutrDetailsUnpinnedTabAreaLeft"
        Me._FormNutrDetailsUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
        Me._FormNutrDetailsUnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 500)
        Me._FormNutrDetailsUnpinnedTabAreaLeft.TabIndex = 111
        '
        '_FormNutrDetailsUnpinnedTabAreaRight
        '
        Me._FormNutrDetailsUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._FormNutrDetailsUnpinnedTabAreaRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormNutrDetailsUnpinnedTabAreaRight.Location = New System.Drawing.Point(695, 0)
        Me._FormNutrDetailsUnpinnedTabAreaRight.Name = "_FormNutrDetailsUnpinnedTabAreaRight"
        Me._FormNutrDetailsUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
        Me._FormNutrDetailsUnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 500)
        Me._FormNutrDetailsUnpinnedTabAreaRight.TabIndex = 112
        '
        '_FormNutrDetailsUnpinnedTabAreaTop
        '
        Me._FormNutrDetailsUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._FormNutrDetailsUnpinnedTabAreaTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormNutrDetailsUnpinnedTabAreaTop.Name = "_FormNutrDetailsUnpinnedTabAreaTop"
        Me._FormNutrDetailsUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
        Me._FormNutrDetailsUnpinnedTabAreaTop.Size = New System.Drawing.Size(695, 0)
        Me._FormNutrDetailsUnpinnedTabAreaTop.TabIndex = 113
        '
        '_FormNutrDetailsUnpinnedTabAreaBottom
        '
        Me._FormNutrDetailsUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._FormNutrDetailsUnpinnedTabAreaBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormNutrDetailsUnpinnedTabAreaBottom.Location = New System.Drawing.Point(0, 500)
        Me._FormNutrDetailsUnpinnedTabAreaBottom.Name = "_FormNutrDetailsUnpinnedTabAreaBottom"
        Me._FormNutrDetailsUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
        Me._FormNutrDetailsUnpinnedTabAreaBottom.Size = New System.Drawing.Size(695, 0)
        Me._FormNutrDetailsUnpinnedTabAreaBottom.TabIndex = 114
        '
        '_FormNutrDetailsAutoHideControl
        '
        Me._FormNutrDetailsAutoHideControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FormNutrDetailsAutoHideControl.Name = "_FormNutrDetailsAutoHideControl"
        Me._FormNutrDetailsAutoHideControl.Owner = Me.UltraDockManager1
        Me._FormNutrDetailsAutoHideControl.TabIndex = 115
        '
        'WindowDockingArea1
        '
        Me.WindowDockingArea1.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockableWindow1, Me.DockableWindow2})
        Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Top
        Me.WindowDockingArea1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me.WindowDockingArea1.Owner = Me.UltraDockManager1
        Me.WindowDockingArea1.Size = New System.Drawing.Size(695, 467)
        Me.WindowDockingArea1.TabIndex = 116
        '
        'DockableWindow1
        '
        Me.DockableWindow1.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelDetailsIngredients})
        Me.DockableWindow1.Location = New System.Drawing.Point(-10000, 27)
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Owner = Me.UltraDockManager1
        Me.DockableWindow1.Size = New System.Drawing.Size(696, 442)
        Me.DockableWindow1.TabIndex = 0
        '
        'DockableWindow2
        '
        Me.DockableWindow2.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelDetailsDV})
        Me.DockableWindow2.Location = New System.Drawing.Point(1, 27)
        Me.DockableWindow2.Name = "DockableWindow2"
        Me.DockableWindow2.Owner = Me.UltraDockManager1
        Me.DockableWindow2.Size = New System.Drawing.Size(693, 439)
        Me.DockableWindow2.TabIndex = 1
        '
        'lblDetailsNote1
        '
        Me.lblDetailsNote1.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Bold)
        Me.lblDetailsNote1.Location = New System.Drawing.Point(4, 468)
        Me.lblDetailsNote1.Name = "lblDetailsNote1"
        Me.lblDetailsNote1.Size = New System.Drawing.Size(300, 32)
        Me.lblDetailsNote1.TabIndex = 117
        Me.lblDetailsNote1.Text = "Detail Note 1"
        Me.lblDetailsNote1.UseMnemonic = False
        '
        'lblDetailsNote2
        '
        Me.lblDetailsNote2.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Bold)
        Me.lblDetailsNote2.Location = New System.Drawing.Point(396, 468)
        Me.lblDetailsNote2.Name = "lblDetailsNote2"
        Me.lblDetailsNote2.Size = New System.Drawing.Size(300, 32)
        Me.lblDetailsNote2.TabIndex = 118
        Me.lblDetailsNote2.Text = "Detail Note 2"
        Me.lblDetailsNote2.UseMnemonic = False
        '
        'FormNutrDetails
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(695, 500)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me._FormNutrDetailsAutoHideControl, Me.btnDetailsOK, Me.lblDetailsNote1, Me.lblDetailsNote2, Me.WindowDockingArea1, Me._FormNutrDetailsUnpinnedTabAreaTop, Me._FormNutrDetailsUnpinnedTabAreaBottom, Me._FormNutrDetailsUnpinnedTabAreaLeft, Me._FormNutrDetailsUnpinnedTabAreaRight})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormNutrDetails"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nutrition Facts: Details"
        Me.PanelDetailsDV.ResumeLayout(False)
        CType(Me.gridDetailsDV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDetailsIngredients.ResumeLayout(False)
        CType(Me.gridDetailsIngredients, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvDetailsIngredient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WindowDockingArea1.ResumeLayout(False)
        Me.DockableWindow1.ResumeLayout(False)
        Me.DockableWindow2.ResumeLayout(False)
        CType(Me.dvDetailsDV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
