Partial Class FormEdit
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

   Friend WithEvents TreeRecipeType As Infragistics.Win.UltraWinTree.UltraTree
   Friend WithEvents PanelGeneral As System.Windows.Forms.Panel
   Friend WithEvents lblGeneralRecipeTxt As System.Windows.Forms.Label
   Friend WithEvents UTEGeneralRecipeTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents PanelIngredients As System.Windows.Forms.Panel
   Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
   Friend WithEvents _FormEditUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents _FormEditUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents _FormEditUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
   Friend WithEvents _FormEditUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
   Friend WithEvents UTEGeneralCommentTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents lblGeneralCommentTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralSourceTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralCookTimeTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralPrepTimeTxt As System.Windows.Forms.Label
   Friend WithEvents UTEGeneralPrepTimeTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents UTEGeneralCookTimeTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents UTEGeneralSourceTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
   Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
   Friend WithEvents lblGeneralRecipeTypeTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeTypVal As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeTypTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeGrpVal As System.Windows.Forms.Label
   Friend WithEvents lblGeneralRecipeGrpTxt As System.Windows.Forms.Label
   Friend WithEvents lblGeneralArrow As System.Windows.Forms.Label
   Friend WithEvents utmEditRecipe As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
   Friend WithEvents _FormEditAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
   Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
   Friend WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
   Friend WithEvents DockableWindow3 As Infragistics.Win.UltraWinDock.DockableWindow
   Friend WithEvents DockableWindow4 As Infragistics.Win.UltraWinDock.DockableWindow
   Friend WithEvents PaneltlbrEditRecipe As System.Windows.Forms.Panel
   Friend WithEvents UTEPreparationTxt As System.Windows.Forms.TextBox
   Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents lblIngredients3 As System.Windows.Forms.Label
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents _PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents PanelPreparation As System.Windows.Forms.Panel
   Friend WithEvents PanelIngredientsScaling As System.Windows.Forms.Panel
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents lblIngredients1 As System.Windows.Forms.Label
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents UMEIngredientsServings As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
   Friend WithEvents PanelIngredientsDetail As System.Windows.Forms.Panel
   Friend WithEvents _PanelIngredientsDetail_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
   Friend WithEvents utmEditIngredient As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
   Friend WithEvents lblIngredients2 As System.Windows.Forms.Label
   Friend WithEvents gridIngredient As Infragistics.Win.UltraWinGrid.UltraGrid

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container
      Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
      Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
      Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("EditRecipe")
      Dim UltraToolbar2 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("EditIngredient")
      Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Save")
      Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Help")
      Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Move Up")
      Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Units")
      Dim DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, New System.Guid("5b8e3c21-7d4f-4a96-b0e2-c3f1a9d86e47"))
      Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("a1d7f4c8-2e5b-4c39-96a0-8b3e7f1d2c65"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("5b8e3c21-7d4f-4a96-b0e2-c3f1a9d86e47"), -1)
      Dim DockableControlPane2 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("3c6e9a12-f8b4-4d07-a5c1-e2d9b7f4a038"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("5b8e3c21-7d4f-4a96-b0e2-c3f1a9d86e47"), -1)
      Dim DockableControlPane3 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("e9f2b5d3-6a1c-4e8b-b7d4-0f3a6c9e2b71"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("5b8e3c21-7d4f-4a96-b0e2-c3f1a9d86e47"), -1)
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
      Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
      Me.utmEditRecipe = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
      Me.utmEditIngredient = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
      Me.PaneltlbrEditRecipe = New System.Windows.Forms.Panel
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me.PanelGeneral = New System.Windows.Forms.Panel
      Me.lblGeneralRecipeTxt = New System.Windows.Forms.Label
      Me.UTEGeneralRecipeTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
      Me.lblGeneralCommentTxt = New System.Windows.Forms.Label
      Me.UTEGeneralCommentTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
      Me.lblGeneralPrepTimeTxt = New System.Windows.Forms.Label
      Me.UTEGeneralPrepTimeTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
      Me.lblGeneralCookTimeTxt = New System.Windows.Forms.Label
      Me.UTEGeneralCookTimeTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
      Me.lblGeneralSourceTxt = New System.Windows.Forms.Label
      Me.UTEGeneralSourceTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
      Me.lblGeneralRecipeTypeTxt = New System.Windows.Forms.Label
      Me.TreeRecipeType = New Infragistics.Win.UltraWinTree.UltraTree
      Me.lblGeneralArrow = New System.Windows.Forms.Label
      Me.lblGeneralRecipeGrpTxt = New System.Windows.Forms.Label
      Me.lblGeneralRecipeGrpVal = New System.Windows.Forms.Label
      Me.lblGeneralRecipeTypTxt = New System.Windows.Forms.Label
      Me.lblGeneralRecipeTypVal = New System.Windows.Forms.Label
      Me.PanelIngredients = New System.Windows.Forms.Panel
      Me.PanelIngredientsScaling = New System.Windows.Forms.Panel
      Me.lblIngredients1 = New System.Windows.Forms.Label
      Me.UMEIngredientsServings = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
      Me.lblIngredients2 = New System.Windows.Forms.Label
      Me.lblIngredients3 = New System.Windows.Forms.Label
      Me.PanelIngredientsDetail = New System.Windows.Forms.Panel
      Me.gridIngredient = New Infragistics.Win.UltraWinGrid.UltraGrid
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
      Me.PanelPreparation = New System.Windows.Forms.Panel
      Me.UTEPreparationTxt = New System.Windows.Forms.TextBox
      Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
      Me._FormEditUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
      Me._FormEditUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
      Me._FormEditUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
      Me._FormEditUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
      Me._FormEditAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl
      Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea
      Me.DockableWindow2 = New Infragistics.Win.UltraWinDock.DockableWindow
      Me.DockableWindow3 = New Infragistics.Win.UltraWinDock.DockableWindow
      Me.DockableWindow4 = New Infragistics.Win.UltraWinDock.DockableWindow
      Me.PaneltlbrEditRecipe.SuspendLayout()
      Me.PanelGeneral.SuspendLayout()
      CType(Me.TreeRecipeType, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.PanelIngredients.SuspendLayout()
      Me.PanelIngredientsScaling.SuspendLayout()
      Me.PanelIngredientsDetail.SuspendLayout()
      CType(Me.gridIngredient, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.PanelPreparation.SuspendLayout()
      CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.WindowDockingArea1.SuspendLayout()
      Me.DockableWindow2.SuspendLayout()
      Me.DockableWindow3.SuspendLayout()
      Me.DockableWindow4.SuspendLayout()
      Me.SuspendLayout()
      '
      'ImageList1
      '
      Me.ImageList1.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
      '
      'utmEditRecipe
      '
      Me.utmEditRecipe.DockWithinContainer = Me.PaneltlbrEditRecipe
      Me.utmEditRecipe.LockToolbars = True
      ButtonTool1.IsFirstInGroup = True
      ButtonTool2.IsFirstInGroup = True
      UltraToolbar1.Text = "Edit Recipe"
      UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("Spell Check"), ButtonTool1, New Infragistics.Win.UltraWinToolbars.ButtonTool("Cancel"), ButtonTool2})
      Me.utmEditRecipe.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
      Me.utmEditRecipe.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("Spell Check"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Save"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Cancel"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Help")})
      Me.utmEditRecipe.Tools("Spell Check").SharedProps.ToolTipText = "Check the Spelling of the Recipe"
      Me.utmEditRecipe.Tools("Save").SharedProps.ToolTipText = "Save the Recipe and close"
      Me.utmEditRecipe.Tools("Cancel").SharedProps.ToolTipText = "Close without saving the changes"
      '
      'utmEditIngredient
      '
      Me.utmEditIngredient.DockWithinContainer = Me.PanelIngredientsDetail
      Me.utmEditIngredient.LockToolbars = True
      ButtonTool3.IsFirstInGroup = True
      ButtonTool4.IsFirstInGroup = True
      UltraToolbar2.Text = "Edit Ingredient"
      UltraToolbar2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy"), ButtonTool3, New Infragistics.Win.UltraWinToolbars.ButtonTool("Move Down"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete"), ButtonTool4})
      Me.utmEditIngredient.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar2})
      Me.utmEditIngredient.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Move Up"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Move Down"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Units")})
      Me.utmEditIngredient.Tools("Copy").SharedProps.ToolTipText = "Copy the Selected Ingredient to the end of the list"
      Me.utmEditIngredient.Tools("Move Up").SharedProps.ToolTipText = "Move the Selected Ingredient up"
      Me.utmEditIngredient.Tools("Move Down").SharedProps.ToolTipText = "Move the Selected Ingredient down"
      Me.utmEditIngredient.Tools("Delete").SharedProps.ToolTipText = "Delete the Selected Ingredient"
      '
      'toolbar dock areas
      '
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Left.Name = "_PaneltlbrEditRecipe_Toolbars_Dock_Area_Left"
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Left.ToolbarsManager = Me.utmEditRecipe
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Right.Name = "_PaneltlbrEditRecipe_Toolbars_Dock_Area_Right"
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Right.ToolbarsManager = Me.utmEditRecipe
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Top.Name = "_PaneltlbrEditRecipe_Toolbars_Dock_Area_Top"
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Top.ToolbarsManager = Me.utmEditRecipe
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom.Name = "_PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom"
      Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.utmEditRecipe
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Left.Name = "_PanelIngredientsDetail_Toolbars_Dock_Area_Left"
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Left.ToolbarsManager = Me.utmEditIngredient
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Right.Name = "_PanelIngredientsDetail_Toolbars_Dock_Area_Right"
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Right.ToolbarsManager = Me.utmEditIngredient
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Top.Name = "_PanelIngredientsDetail_Toolbars_Dock_Area_Top"
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Top.ToolbarsManager = Me.utmEditIngredient
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Bottom.Name = "_PanelIngredientsDetail_Toolbars_Dock_Area_Bottom"
      Me._PanelIngredientsDetail_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.utmEditIngredient
      '
      'PaneltlbrEditRecipe
      '
      Me.PaneltlbrEditRecipe.Controls.AddRange(New System.Windows.Forms.Control() {Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Left, Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Right, Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Bottom, Me._PaneltlbrEditRecipe_Toolbars_Dock_Area_Top})
      Me.PaneltlbrEditRecipe.Dock = System.Windows.Forms.DockStyle.Top
      Me.PaneltlbrEditRecipe.Name = "PaneltlbrEditRecipe"
      Me.PaneltlbrEditRecipe.Size = New System.Drawing.Size(600, 26)
      Me.PaneltlbrEditRecipe.TabIndex = 1
      '
      'PanelGeneral
      '
      Me.PanelGeneral.BackColor = System.Drawing.Color.PapayaWhip
      Me.PanelGeneral.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblGeneralRecipeTxt, Me.UTEGeneralRecipeTxt, Me.lblGeneralCommentTxt, Me.UTEGeneralCommentTxt, Me.lblGeneralPrepTimeTxt, Me.UTEGeneralPrepTimeTxt, Me.lblGeneralCookTimeTxt, Me.UTEGeneralCookTimeTxt, Me.lblGeneralSourceTxt, Me.UTEGeneralSourceTxt, Me.lblGeneralRecipeTypeTxt, Me.TreeRecipeType, Me.lblGeneralArrow, Me.lblGeneralRecipeGrpTxt, Me.lblGeneralRecipeGrpVal, Me.lblGeneralRecipeTypTxt, Me.lblGeneralRecipeTypVal})
      Me.PanelGeneral.Name = "PanelGeneral"
      Me.PanelGeneral.Size = New System.Drawing.Size(596, 386)
      Me.PanelGeneral.TabIndex = 0
      Me.lblGeneralRecipeTxt.Location = New System.Drawing.Point(8, 11)
      Me.lblGeneralRecipeTxt.Name = "lblGeneralRecipeTxt"
      Me.lblGeneralRecipeTxt.Size = New System.Drawing.Size(80, 16)
      Me.lblGeneralRecipeTxt.Text = "Recipe:"
      Appearance1.BackColor = System.Drawing.Color.LemonChiffon
      Me.UTEGeneralRecipeTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.UTEGeneralRecipeTxt.Appearance = Appearance1
      Me.UTEGeneralRecipeTxt.Location = New System.Drawing.Point(92, 8)
      Me.UTEGeneralRecipeTxt.MaxLength = 255
      Me.UTEGeneralRecipeTxt.Name = "UTEGeneralRecipeTxt"
      Me.UTEGeneralRecipeTxt.Size = New System.Drawing.Size(496, 21)
      Me.UTEGeneralRecipeTxt.TabIndex = 0
      Me.lblGeneralCommentTxt.Location = New System.Drawing.Point(8, 39)
      Me.lblGeneralCommentTxt.Name = "lblGeneralCommentTxt"
      Me.lblGeneralCommentTxt.Size = New System.Drawing.Size(80, 16)
      Me.lblGeneralCommentTxt.Text = "Comment:"
      Me.UTEGeneralCommentTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.UTEGeneralCommentTxt.Appearance = Appearance1
      Me.UTEGeneralCommentTxt.Location = New System.Drawing.Point(92, 36)
      Me.UTEGeneralCommentTxt.MaxLength = 255
      Me.UTEGeneralCommentTxt.Name = "UTEGeneralCommentTxt"
      Me.UTEGeneralCommentTxt.Size = New System.Drawing.Size(496, 21)
      Me.UTEGeneralCommentTxt.TabIndex = 1
      Me.lblGeneralPrepTimeTxt.Location = New System.Drawing.Point(8, 67)
      Me.lblGeneralPrepTimeTxt.Name = "lblGeneralPrepTimeTxt"
      Me.lblGeneralPrepTimeTxt.Size = New System.Drawing.Size(80, 16)
      Me.lblGeneralPrepTimeTxt.Text = "Prep Time:"
      Me.UTEGeneralPrepTimeTxt.Appearance = Appearance1
      Me.UTEGeneralPrepTimeTxt.Location = New System.Drawing.Point(92, 64)
      Me.UTEGeneralPrepTimeTxt.MaxLength = 50
      Me.UTEGeneralPrepTimeTxt.Name = "UTEGeneralPrepTimeTxt"
      Me.UTEGeneralPrepTimeTxt.Size = New System.Drawing.Size(160, 21)
      Me.UTEGeneralPrepTimeTxt.TabIndex = 2
      Me.lblGeneralCookTimeTxt.Location = New System.Drawing.Point(276, 67)
      Me.lblGeneralCookTimeTxt.Name = "lblGeneralCookTimeTxt"
      Me.lblGeneralCookTimeTxt.Size = New System.Drawing.Size(72, 16)
      Me.lblGeneralCookTimeTxt.Text = "Cook Time:"
      Me.UTEGeneralCookTimeTxt.Appearance = Appearance1
      Me.UTEGeneralCookTimeTxt.Location = New System.Drawing.Point(352, 64)
      Me.UTEGeneralCookTimeTxt.MaxLength = 50
      Me.UTEGeneralCookTimeTxt.Name = "UTEGeneralCookTimeTxt"
      Me.UTEGeneralCookTimeTxt.Size = New System.Drawing.Size(160, 21)
      Me.UTEGeneralCookTimeTxt.TabIndex = 3
      Me.lblGeneralSourceTxt.Location = New System.Drawing.Point(8, 95)
      Me.lblGeneralSourceTxt.Name = "lblGeneralSourceTxt"
      Me.lblGeneralSourceTxt.Size = New System.Drawing.Size(80, 16)
      Me.lblGeneralSourceTxt.Text = "Source:"
      Me.UTEGeneralSourceTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.UTEGeneralSourceTxt.Appearance = Appearance1
      Me.UTEGeneralSourceTxt.Location = New System.Drawing.Point(92, 92)
      Me.UTEGeneralSourceTxt.MaxLength = 255
      Me.UTEGeneralSourceTxt.Name = "UTEGeneralSourceTxt"
      Me.UTEGeneralSourceTxt.Size = New System.Drawing.Size(496, 21)
      Me.UTEGeneralSourceTxt.TabIndex = 4
      Me.lblGeneralRecipeTypeTxt.Location = New System.Drawing.Point(8, 124)
      Me.lblGeneralRecipeTypeTxt.Name = "lblGeneralRecipeTypeTxt"
      Me.lblGeneralRecipeTypeTxt.Size = New System.Drawing.Size(580, 16)
      Me.lblGeneralRecipeTypeTxt.Text = "Check the Recipe Groups and Types the Recipe belongs to:"
      Appearance2.BackColor = System.Drawing.Color.LemonChiffon
      Me.TreeRecipeType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.TreeRecipeType.Appearance = Appearance2
      Me.TreeRecipeType.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
      Me.TreeRecipeType.Location = New System.Drawing.Point(8, 144)
      Me.TreeRecipeType.Name = "TreeRecipeType"
      Me.TreeRecipeType.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Solid
      Appearance3.BackColor = System.Drawing.Color.Khaki
      Appearance3.ForeColor = System.Drawing.SystemColors.ControlText
      Override1.ActiveNodeAppearance = Appearance3
      Override1.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
      Override1.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.CheckBox
      Override1.TipStyleNode = Infragistics.Win.UltraWinTree.TipStyleNode.Hide
      Me.TreeRecipeType.Override = Override1
      Me.TreeRecipeType.Size = New System.Drawing.Size(244, 234)
      Me.TreeRecipeType.TabIndex = 5
      Me.lblGeneralArrow.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblGeneralArrow.Location = New System.Drawing.Point(256, 164)
      Me.lblGeneralArrow.Name = "lblGeneralArrow"
      Me.lblGeneralArrow.Size = New System.Drawing.Size(28, 20)
      Me.lblGeneralArrow.Text = "->"
      Me.lblGeneralRecipeGrpTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblGeneralRecipeGrpTxt.Location = New System.Drawing.Point(288, 148)
      Me.lblGeneralRecipeGrpTxt.Name = "lblGeneralRecipeGrpTxt"
      Me.lblGeneralRecipeGrpTxt.Size = New System.Drawing.Size(148, 16)
      Me.lblGeneralRecipeGrpTxt.Text = "Recipe Group"
      Me.lblGeneralRecipeGrpVal.Location = New System.Drawing.Point(288, 168)
      Me.lblGeneralRecipeGrpVal.Name = "lblGeneralRecipeGrpVal"
      Me.lblGeneralRecipeGrpVal.Size = New System.Drawing.Size(148, 208)
      Me.lblGeneralRecipeTypTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblGeneralRecipeTypTxt.Location = New System.Drawing.Point(440, 148)
      Me.lblGeneralRecipeTypTxt.Name = "lblGeneralRecipeTypTxt"
      Me.lblGeneralRecipeTypTxt.Size = New System.Drawing.Size(148, 16)
      Me.lblGeneralRecipeTypTxt.Text = "Recipe Type"
      Me.lblGeneralRecipeTypVal.Location = New System.Drawing.Point(440, 168)
      Me.lblGeneralRecipeTypVal.Name = "lblGeneralRecipeTypVal"
      Me.lblGeneralRecipeTypVal.Size = New System.Drawing.Size(148, 208)
      '
      'PanelIngredients
      '
      Me.PanelIngredients.BackColor = System.Drawing.Color.PapayaWhip
      Me.PanelIngredients.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelIngredientsDetail, Me.PanelIngredientsScaling})
      Me.PanelIngredients.Name = "PanelIngredients"
      Me.PanelIngredients.Size = New System.Drawing.Size(596, 386)
      Me.PanelIngredients.TabIndex = 0
      Me.PanelIngredientsScaling.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblIngredients1, Me.UMEIngredientsServings, Me.lblIngredients2, Me.lblIngredients3})
      Me.PanelIngredientsScaling.Dock = System.Windows.Forms.DockStyle.Top
      Me.PanelIngredientsScaling.Name = "PanelIngredientsScaling"
      Me.PanelIngredientsScaling.Size = New System.Drawing.Size(596, 52)
      Me.PanelIngredientsScaling.TabIndex = 0
      Me.lblIngredients1.Location = New System.Drawing.Point(8, 11)
      Me.lblIngredients1.Name = "lblIngredients1"
      Me.lblIngredients1.Size = New System.Drawing.Size(84, 16)
      Me.lblIngredients1.Text = "Recipe makes"
      Appearance4.BackColor = System.Drawing.Color.LemonChiffon
      Me.UMEIngredientsServings.Appearance = Appearance4
      Me.UMEIngredientsServings.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Integer
      Me.UMEIngredientsServings.InputMask = "nnn"
      Me.UMEIngredientsServings.Location = New System.Drawing.Point(92, 8)
      Me.UMEIngredientsServings.MaxValue = CType(999, Short)
      Me.UMEIngredientsServings.MinValue = CType(1, Short)
      Me.UMEIngredientsServings.Name = "UMEIngredientsServings"
      Me.UMEIngredientsServings.Nullable = False
      Me.UMEIngredientsServings.PromptChar = " "c
      Me.UMEIngredientsServings.Size = New System.Drawing.Size(40, 20)
      Me.UMEIngredientsServings.TabIndex = 0
      Me.lblIngredients2.Location = New System.Drawing.Point(136, 11)
      Me.lblIngredients2.Name = "lblIngredients2"
      Me.lblIngredients2.Size = New System.Drawing.Size(64, 16)
      Me.lblIngredients2.Text = "servings."
      Me.lblIngredients3.Location = New System.Drawing.Point(8, 33)
      Me.lblIngredients3.Name = "lblIngredients3"
      Me.lblIngredients3.Size = New System.Drawing.Size(580, 16)
      Me.lblIngredients3.Text = "You can Add or Edit the Ingredients of the Recipe below; Change links an Ingredient to the Nutrient DB."
      Me.PanelIngredientsDetail.Controls.AddRange(New System.Windows.Forms.Control() {Me.gridIngredient, Me._PanelIngredientsDetail_Toolbars_Dock_Area_Left, Me._PanelIngredientsDetail_Toolbars_Dock_Area_Right, Me._PanelIngredientsDetail_Toolbars_Dock_Area_Bottom, Me._PanelIngredientsDetail_Toolbars_Dock_Area_Top})
      Me.PanelIngredientsDetail.Dock = System.Windows.Forms.DockStyle.Fill
      Me.PanelIngredientsDetail.Name = "PanelIngredientsDetail"
      Me.PanelIngredientsDetail.TabIndex = 1
      '
      'gridIngredient
      '
      Appearance5.BackColor = System.Drawing.Color.LemonChiffon
      Me.gridIngredient.DisplayLayout.Appearance = Appearance5
      Me.gridIngredient.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
      Me.gridIngredient.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
      Me.gridIngredient.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
      Me.gridIngredient.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
      Me.gridIngredient.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
      Me.gridIngredient.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
      Me.gridIngredient.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
      Me.gridIngredient.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
      Appearance6.BackColor = System.Drawing.Color.Khaki
      Appearance6.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
      Me.gridIngredient.DisplayLayout.Override.HeaderAppearance = Appearance6
      Me.gridIngredient.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
      Me.gridIngredient.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
      Me.gridIngredient.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
      Me.gridIngredient.Dock = System.Windows.Forms.DockStyle.Fill
      Me.gridIngredient.Name = "gridIngredient"
      Me.gridIngredient.TabIndex = 0
      Me.gridIngredient.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
      '
      'PanelPreparation
      '
      Me.PanelPreparation.Controls.Add(Me.UTEPreparationTxt)
      Me.PanelPreparation.Name = "PanelPreparation"
      Me.PanelPreparation.Size = New System.Drawing.Size(596, 386)
      Me.PanelPreparation.TabIndex = 0
      Me.UTEPreparationTxt.AcceptsReturn = True
      Me.UTEPreparationTxt.BackColor = System.Drawing.Color.LemonChiffon
      Me.UTEPreparationTxt.Dock = System.Windows.Forms.DockStyle.Fill
      Me.UTEPreparationTxt.MaxLength = 65535
      Me.UTEPreparationTxt.Multiline = True
      Me.UTEPreparationTxt.Name = "UTEPreparationTxt"
      Me.UTEPreparationTxt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
      Me.UTEPreparationTxt.TabIndex = 0
      '
      'UltraDockManager1
      '
      Appearance7.BackColor = System.Drawing.Color.DarkOrange
      Me.UltraDockManager1.DefaultGroupSettings.TabLocation = Infragistics.Win.UltraWinDock.Location.Bottom
      Me.UltraDockManager1.DefaultGroupSettings.TabStyle = Infragistics.Win.UltraWinTabs.TabStyle.Office2003
      Me.UltraDockManager1.DefaultPaneSettings.ActiveTabAppearance = Appearance7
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
      Me.UltraDockManager1.DefaultPaneSettings.BorderStylePane = Infragistics.Win.UIElementBorderStyle.OfficeStyle
      Me.UltraDockManager1.DefaultPaneSettings.DoubleClickAction = Infragistics.Win.UltraWinDock.PaneDoubleClickAction.None
      Me.UltraDockManager1.DefaultPaneSettings.ShowCaption = Infragistics.Win.DefaultableBoolean.[False]
      Appearance8.BackColor = System.Drawing.Color.Moccasin
      Me.UltraDockManager1.DefaultPaneSettings.TabAppearance = Appearance8
      DockAreaPane1.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
      DockableControlPane1.Control = Me.PanelGeneral
      DockableControlPane1.Size = New System.Drawing.Size(596, 386)
      DockableControlPane1.Text = "General"
      DockableControlPane2.Control = Me.PanelIngredients
      DockableControlPane2.Size = New System.Drawing.Size(596, 386)
      DockableControlPane2.Text = "Ingredients"
      DockableControlPane3.Control = Me.PanelPreparation
      DockableControlPane3.Size = New System.Drawing.Size(596, 386)
      DockableControlPane3.Text = "Preparation"
      DockAreaPane1.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1, DockableControlPane2, DockableControlPane3})
      DockAreaPane1.Size = New System.Drawing.Size(600, 414)
      Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane1})
      Me.UltraDockManager1.HostControl = Me
      Me.UltraDockManager1.SplitterBarWidth = 0
      '
      'docking controls
      '
      Me._FormEditUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
      Me._FormEditUnpinnedTabAreaLeft.Name = "_FormEditUnpinnedTabAreaLeft"
      Me._FormEditUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
      Me._FormEditUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
      Me._FormEditUnpinnedTabAreaRight.Name = "_FormEditUnpinnedTabAreaRight"
      Me._FormEditUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
      Me._FormEditUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
      Me._FormEditUnpinnedTabAreaTop.Name = "_FormEditUnpinnedTabAreaTop"
      Me._FormEditUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
      Me._FormEditUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
      Me._FormEditUnpinnedTabAreaBottom.Name = "_FormEditUnpinnedTabAreaBottom"
      Me._FormEditUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
      Me._FormEditAutoHideControl.Name = "_FormEditAutoHideControl"
      Me._FormEditAutoHideControl.Owner = Me.UltraDockManager1
      Me.WindowDockingArea1.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockableWindow2, Me.DockableWindow3, Me.DockableWindow4})
      Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Top
      Me.WindowDockingArea1.Name = "WindowDockingArea1"
      Me.WindowDockingArea1.Owner = Me.UltraDockManager1
      Me.WindowDockingArea1.Size = New System.Drawing.Size(600, 414)
      Me.DockableWindow2.Controls.Add(Me.PanelGeneral)
      Me.DockableWindow2.Name = "DockableWindow2"
      Me.DockableWindow2.Owner = Me.UltraDockManager1
      Me.DockableWindow3.Controls.Add(Me.PanelIngredients)
      Me.DockableWindow3.Location = New System.Drawing.Point(-10000, 0)
      Me.DockableWindow3.Name = "DockableWindow3"
      Me.DockableWindow3.Owner = Me.UltraDockManager1
      Me.DockableWindow4.Controls.Add(Me.PanelPreparation)
      Me.DockableWindow4.Location = New System.Drawing.Point(-10000, 0)
      Me.DockableWindow4.Name = "DockableWindow4"
      Me.DockableWindow4.Owner = Me.UltraDockManager1
      '
      'FormEdit
      '
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
      Me.BackColor = System.Drawing.Color.PapayaWhip
      Me.ClientSize = New System.Drawing.Size(600, 440)
      Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.WindowDockingArea1, Me._FormEditAutoHideControl, Me._FormEditUnpinnedTabAreaTop, Me._FormEditUnpinnedTabAreaBottom, Me._FormEditUnpinnedTabAreaLeft, Me._FormEditUnpinnedTabAreaRight, Me.PaneltlbrEditRecipe})
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FormEdit"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "Recipe"
      Me.PaneltlbrEditRecipe.ResumeLayout(False)
      Me.PanelGeneral.ResumeLayout(False)
      CType(Me.TreeRecipeType, System.ComponentModel.ISupportInitialize).EndInit()
      Me.PanelIngredients.ResumeLayout(False)
      Me.PanelIngredientsScaling.ResumeLayout(False)
      Me.PanelIngredientsDetail.ResumeLayout(False)
      CType(Me.gridIngredient, System.ComponentModel.ISupportInitialize).EndInit()
      Me.PanelPreparation.ResumeLayout(False)
      CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.WindowDockingArea1.ResumeLayout(False)
      Me.DockableWindow2.ResumeLayout(False)
      Me.DockableWindow3.ResumeLayout(False)
      Me.DockableWindow4.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class
