Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents dvFood_Group As System.Data.DataView
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents dsParameter As dsParameter
    Friend WithEvents dsNB1XML As dsNB1XML
    Friend WithEvents dsFood As dsFood
    Friend WithEvents TreeRecipeType As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents gridRecipe As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents PanelGeneral As System.Windows.Forms.Panel
    Friend WithEvents lblGeneralRecipeTxt As System.Windows.Forms.Label
    Friend WithEvents PanelIngredients As System.Windows.Forms.Panel
    Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents lblGeneralCommentTxt As System.Windows.Forms.Label
    Friend WithEvents lblGeneralSourceTxt As System.Windows.Forms.Label
    Friend WithEvents lblGeneralCookTimeTxt As System.Windows.Forms.Label
    Friend WithEvents lblGeneralPrepTimeTxt As System.Windows.Forms.Label
    Friend WithEvents dvParam_Mail As System.Data.DataView
    Friend WithEvents lblGeneralRecipeTypVal As System.Windows.Forms.Label
    Friend WithEvents lblGeneralRecipeTypTxt As System.Windows.Forms.Label
    Friend WithEvents lblGeneralRecipeGrpVal As System.Windows.Forms.Label
    Private WithEvents mDoc As Drawing.Printing.PrintDocument
    Friend WithEvents lblGeneralRecipeGrpTxt As System.Windows.Forms.Label
    Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Private WithEvents UltraTree_DropHightLight_DrawFilter As UltraTree_DropHightLight_DrawFilter_Class
    Friend WithEvents DockableWindow3 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents PanelPreparation As System.Windows.Forms.Panel
    Friend WithEvents PanelIngredientsScaling As System.Windows.Forms.Panel
    Friend WithEvents lblIngredients1 As System.Windows.Forms.Label
    Friend WithEvents PanelIngredientsDetail As System.Windows.Forms.Panel
    Friend WithEvents lblIngredients2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblIngredients3 As System.Windows.Forms.Label
    Friend WithEvents daParam_Mail As System.Data.OleDb.OleDbDataAdapter
    Friend WithEvents dsRecipe As dsRecipe
    Friend WithEvents dsRecipeTypeTree As dsRecipeTypeTree
    Friend WithEvents ImageListRec As System.Windows.Forms.ImageList
    Friend WithEvents OleDbConnection1 As System.Data.OleDb.OleDbConnection
    Friend WithEvents UltraStatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents PanelRecipeType As System.Windows.Forms.Panel
    Friend WithEvents _PanelRecipeType_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _PanelRecipeType_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _PanelRecipeType_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _PanelRecipeType_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents PanelRecipe As System.Windows.Forms.Panel
    Friend WithEvents _PanelRecipe_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _PanelRecipe_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _PanelRecipe_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _PanelRecipe_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents utmRecipeType As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents utmRecipe As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager



    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.dsRecipe = New dsRecipe
        Me.dsRecipeTypeTree = New dsRecipeTypeTree
        Me.dsFood = New dsFood
        Me.dsParameter = New dsParameter
        Me.dsNB1XML = New dsNB1XML
        Me.dvRecipe = New System.Data.DataView
        Me.dvIngredient = New System.Data.DataView
        Me.dvIngredientFood = New System.Data.DataView
        Me.dvRecipe_Group = New System.Data.DataView
        Me.dvRecipe_Type = New System.Data.DataView
        Me.dvRecipe_Type_Res = New System.Data.DataView
        Me.dvNutrient = New System.Data.DataView
        Me.dvDaily_Values = New System.Data.DataView
        Me.dvFood_Group = New System.Data.DataView
        Me.dvFood = New System.Data.DataView
        Me.dvWeight = New System.Data.DataView
        Me.dvParam_Mail = New System.Data.DataView
        Me.OleDbConnection1 = New System.Data.OleDb.OleDbConnection
        Me.daRecipe_Group = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand1 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand1 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand1 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand1 = New System.Data.OleDb.OleDbCommand
        Me.daRecipe_Type = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand2 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand2 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand2 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand2 = New System.Data.OleDb.OleDbCommand
        Me.daRecipe_Type_Res = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand3 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand3 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand3 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand3 = New System.Data.OleDb.OleDbCommand
        Me.daRecipe = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand4 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand4 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand4 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand4 = New System.Data.OleDb.OleDbCommand
        Me.daIngredient = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand5 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand5 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand5 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand5 = New System.Data.OleDb.OleDbCommand
        Me.daIngredientFood = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand6 = New System.Data.OleDb.OleDbCommand
        Me.daNutrient = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand7 = New System.Data.OleDb.OleDbCommand
        Me.daDaily_Values = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand8 = New System.Data.OleDb.OleDbCommand
        Me.daFood_Group = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand9 = New System.Data.OleDb.OleDbCommand
        Me.daFood = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand10 = New System.Data.OleDb.OleDbCommand
        Me.daWeight = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand11 = New System.Data.OleDb.OleDbCommand
        Me.daParam_General = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand12 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand6 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand6 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand6 = New System.Data.OleDb.OleDbCommand
        Me.daParam_Search = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand13 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand7 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand7 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand7 = New System.Data.OleDb.OleDbCommand
        Me.daParam_MMUnit = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand14 = New System.Data.OleDb.OleDbCommand
        Me.daParam_Mail = New System.Data.OleDb.OleDbDataAdapter
        Me.OleDbSelectCommand15 = New System.Data.OleDb.OleDbCommand
        Me.OleDbInsertCommand8 = New System.Data.OleDb.OleDbCommand
        Me.OleDbUpdateCommand8 = New System.Data.OleDb.OleDbCommand
        Me.OleDbDeleteCommand8 = New System.Data.OleDb.OleDbCommand
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenu")
        Dim UltraToolbar2 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("Recipe")
        Dim UltraToolbar3 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("RecipeType")
        Dim PopupMenuTool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("File")
        Dim PopupMenuTool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Edit")
        Dim PopupMenuTool3 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Search")
        Dim PopupMenuTool4 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Tools")
        Dim PopupMenuTool5 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Help")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Import")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Export")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Backup")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Restore")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Page Setup")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Print Preview")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Print")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("E-Mail")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Exit")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewNode")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("EditNode")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveNode")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteNode")
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewRecipe")
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("CopyRecipe")
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("EditRecipe2")
        Dim ButtonTool17 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteRecipe")
        Dim ButtonTool18 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SearchWhat")
        Dim ButtonTool19 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SearchNext")
        Dim ButtonTool20 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Recalc")
        Dim ButtonTool21 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Units")
        Dim ButtonTool22 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NutritionDetails")
        Dim ButtonTool23 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Options")
        Dim ButtonTool24 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpContents")
        Dim ButtonTool25 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Registration and Ordering")
        Dim ButtonTool26 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpAbout")
        Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Backup")
        Dim ButtonTool28 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Page Setup")
        Dim ButtonTool29 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("E-Mail")
        Dim ButtonTool30 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Exit")
        Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewRecipe")
        Dim ButtonTool32 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Options")
        Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Recipe CyveBex on the Web")
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Registration and Ordering")
        Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpAbout")
        Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Print Preview")
        Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Search")
        Dim ButtonTool38 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Units")
        Dim ButtonTool39 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Help")
        Dim DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, New System.Guid("3f1c3d52-8a0e-4b7c-9d51-2a64e0c1b7a1"))
        Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("b5d0e7a4-61c2-4f3e-8a9b-0c7d2e4f6a13"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("3f1c3d52-8a0e-4b7c-9d51-2a64e0c1b7a1"), -1)
        Dim DockAreaPane2 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedRight, New System.Guid("8c2a6f19-3d4b-4e85-a7c0-5b9e1d2f3c84"))
        Dim DockableControlPane2 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("0e6b9c35-7f21-4a8d-b4e2-9d1c3a5f7b26"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("8c2a6f19-3d4b-4e85-a7c0-5b9e1d2f3c84"), -1)
        Dim DockableControlPane3 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("d4a71e28-9b3c-45f6-8e0d-1f2a3b4c5d67"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("8c2a6f19-3d4b-4e85-a7c0-5b9e1d2f3c84"), -1)
        Dim DockableControlPane4 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("6a9e2d41-c5b7-4083-9f1e-7d3c2b1a0e58"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("8c2a6f19-3d4b-4e85-a7c0-5b9e1d2f3c84"), -1)
        Dim DockableControlPane5 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("f2c83b67-0a1d-4e9c-b5a8-3e6d4c2b1f90"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("8c2a6f19-3d4b-4e85-a7c0-5b9e1d2f3c84"), -1)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageListRec = New System.Windows.Forms.ImageList(Me.components)
        Me.utmMainMenu = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.utmRecipe = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.utmRecipeType = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._FormMain_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._FormMain_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._FormMain_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._FormMain_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipe_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipe_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipe_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipe_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipeType_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipeType_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipeType_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._PanelRecipeType_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraStatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.PanelRecipeType = New System.Windows.Forms.Panel
        Me.TreeRecipeType = New Infragistics.Win.UltraWinTree.UltraTree
        Me.PanelRecipe = New System.Windows.Forms.Panel
        Me.gridRecipe = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.PanelGeneral = New System.Windows.Forms.Panel
        Me.lblGeneralRecipeTxt = New System.Windows.Forms.Label
        Me.lblGeneralRecipeVal = New System.Windows.Forms.Label
        Me.lblGeneralCommentTxt = New System.Windows.Forms.Label
        Me.lblGeneralCommentVal = New System.Windows.Forms.Label
        Me.lblGeneralSourceTxt = New System.Windows.Forms.Label
        Me.lblGeneralSourceVal = New System.Windows.Forms.Label
        Me.lblGeneralPrepTimeTxt = New System.Windows.Forms.Label
        Me.lblGeneralPrepTimeVal = New System.Windows.Forms.Label
        Me.lblGeneralCookTimeTxt = New System.Windows.Forms.Label
        Me.lblGeneralCookTimeVal = New System.Windows.Forms.Label
        Me.lblGeneralRecipeGrpTxt = New System.Windows.Forms.Label
        Me.lblGeneralRecipeGrpVal = New System.Windows.Forms.Label
        Me.lblGeneralRecipeTypTxt = New System.Windows.Forms.Label
        Me.lblGeneralRecipeTypVal = New System.Windows.Forms.Label
        Me.PanelIngredients = New System.Windows.Forms.Panel
        Me.PanelIngredientsScaling = New System.Windows.Forms.Panel
        Me.lblIngredients1 = New System.Windows.Forms.Label
        Me.lblIngredients2 = New System.Windows.Forms.Label
        Me.UMEIngredientsScale = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
        Me.lblIngredients3 = New System.Windows.Forms.Label
        Me.btnIngredientScaleNow = New System.Windows.Forms.Button
        Me.PanelIngredientsDetail = New System.Windows.Forms.Panel
        Me.UTEIngredients = New System.Windows.Forms.TextBox
        Me.PanelNutritionFacts = New System.Windows.Forms.Panel
        Me.btnNFDetails = New System.Windows.Forms.Button
        Me.lblNF7PRule1 = New System.Windows.Forms.Label
        Me.lblNFAmountPerServing1 = New System.Windows.Forms.Label
        Me.lblNF1PRule1 = New System.Windows.Forms.Label
        Me.lblNFCaloriesTxt = New System.Windows.Forms.Label
        Me.lblNFCaloriesVal = New System.Windows.Forms.Label
        Me.lblNFCaloriesFromFatTxt = New System.Windows.Forms.Label
        Me.lblNFCaloriesFromFatVal = New System.Windows.Forms.Label
        Me.lblNF3PRule1 = New System.Windows.Forms.Label
        Me.lblNFDailyValue1 = New System.Windows.Forms.Label
        Me.lblNF1PRule2 = New System.Windows.Forms.Label
        Me.lblNFTotalFatTxt = New System.Windows.Forms.Label
        Me.lblNFTotalFatVal = New System.Windows.Forms.Label
        Me.lblNFTotalFatDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule3 = New System.Windows.Forms.Label
        Me.lblNFSaturatedFatTxt = New System.Windows.Forms.Label
        Me.lblNFSaturatedFatVal = New System.Windows.Forms.Label
        Me.lblNFSaturatedFatDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule4 = New System.Windows.Forms.Label
        Me.lblNFCholesterolTxt = New System.Windows.Forms.Label
        Me.lblNFCholesterolVal = New System.Windows.Forms.Label
        Me.lblNFCholesterolDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule5 = New System.Windows.Forms.Label
        Me.lblNFSodiumTxt = New System.Windows.Forms.Label
        Me.lblNFSodiumVal = New System.Windows.Forms.Label
        Me.lblNFSodiumDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule6 = New System.Windows.Forms.Label
        Me.lblNFPotassiumTxt = New System.Windows.Forms.Label
        Me.lblNFPotassiumVal = New System.Windows.Forms.Label
        Me.lblNFPotassiumDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule7 = New System.Windows.Forms.Label
        Me.lblNFTotalCarbohydrateTxt = New System.Windows.Forms.Label
        Me.lblNFTotalCarbohydrateVal = New System.Windows.Forms.Label
        Me.lblNFTotalCarbohydrateDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule8 = New System.Windows.Forms.Label
        Me.lblNFDietaryFiberTxt = New System.Windows.Forms.Label
        Me.lblNFDietaryFiberVal = New System.Windows.Forms.Label
        Me.lblNFDietaryFiberDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule9 = New System.Windows.Forms.Label
        Me.lblNFSugarsTxt = New System.Windows.Forms.Label
        Me.lblNFSugarsVal = New System.Windows.Forms.Label
        Me.lblNFSugarsDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule10 = New System.Windows.Forms.Label
        Me.lblNFProteinTxt = New System.Windows.Forms.Label
        Me.lblNFProteinVal = New System.Windows.Forms.Label
        Me.lblNFProteinDVal = New System.Windows.Forms.Label
        Me.lblNF7PRule2 = New System.Windows.Forms.Label
        Me.lblNFAmountPerServing2 = New System.Windows.Forms.Label
        Me.lblNFDailyValue2 = New System.Windows.Forms.Label
        Me.lblNFDailyValue3 = New System.Windows.Forms.Label
        Me.lblNF1PRule19 = New System.Windows.Forms.Label
        Me.lblNFVitaminATxt = New System.Windows.Forms.Label
        Me.lblNFVitaminADVal = New System.Windows.Forms.Label
        Me.lblNFBullet1 = New System.Windows.Forms.Label
        Me.lblNFVitaminCTxt = New System.Windows.Forms.Label
        Me.lblNFVitaminCDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule11 = New System.Windows.Forms.Label
        Me.lblNFCalciumTxt = New System.Windows.Forms.Label
        Me.lblNFCalciumDVal = New System.Windows.Forms.Label
        Me.lblNFBullet2 = New System.Windows.Forms.Label
        Me.lblNFIronTxt = New System.Windows.Forms.Label
        Me.lblNFIronDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule12 = New System.Windows.Forms.Label
        Me.lblNFVitaminETxt = New System.Windows.Forms.Label
        Me.lblNFVitaminEDVal = New System.Windows.Forms.Label
        Me.lblNFBullet3 = New System.Windows.Forms.Label
        Me.lblNFThiaminTxt = New System.Windows.Forms.Label
        Me.lblNFThiaminDval = New System.Windows.Forms.Label
        Me.lblNF1PRule13 = New System.Windows.Forms.Label
        Me.lblNFRiboflavinTxt = New System.Windows.Forms.Label
        Me.lblNFRiboflavinDVal = New System.Windows.Forms.Label
        Me.lblNFBullet4 = New System.Windows.Forms.Label
        Me.lblNFNiacinTxt = New System.Windows.Forms.Label
        Me.lblNFNiacinDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule14 = New System.Windows.Forms.Label
        Me.lblNFVitaminB6Txt = New System.Windows.Forms.Label
        Me.lblNFVitaminB6DVal = New System.Windows.Forms.Label
        Me.lblNFBullet5 = New System.Windows.Forms.Label
        Me.lblNFFolateTxt = New System.Windows.Forms.Label
        Me.lblNFFolateDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule15 = New System.Windows.Forms.Label
        Me.lblNFVitaminB12Txt = New System.Windows.Forms.Label
        Me.lblNFVitaminB12DVal = New System.Windows.Forms.Label
        Me.lblNFBullet6 = New System.Windows.Forms.Label
        Me.lblNFPantothenicAcidTxt = New System.Windows.Forms.Label
        Me.lblNFPantothenicAcidDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule16 = New System.Windows.Forms.Label
        Me.lblNFPhosphorusTxt = New System.Windows.Forms.Label
        Me.lblNFPhosphorusDVal = New System.Windows.Forms.Label
        Me.lblNFBullet7 = New System.Windows.Forms.Label
        Me.lblNFMagnesiumTxt = New System.Windows.Forms.Label
        Me.lblNFMagnesiumDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule17 = New System.Windows.Forms.Label
        Me.lblNFZincTxt = New System.Windows.Forms.Label
        Me.lblNFZincDVal = New System.Windows.Forms.Label
        Me.lblNFBullet8 = New System.Windows.Forms.Label
        Me.lblNFCopperTxt = New System.Windows.Forms.Label
        Me.lblNFCopperDVal = New System.Windows.Forms.Label
        Me.lblNF1PRule20 = New System.Windows.Forms.Label
        Me.lblNFFootnote1 = New System.Windows.Forms.Label
        Me.lblNF1PRule21 = New System.Windows.Forms.Label
        Me.lblNFFootnote2 = New System.Windows.Forms.Label
        Me.lblNF1PRule18 = New System.Windows.Forms.Label
        Me.PanelPreparation = New System.Windows.Forms.Panel
        Me.UTEPreparation = New System.Windows.Forms.TextBox
        Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._FormMainUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormMainUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormMainUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormMainUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._FormMainAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.WindowDockingArea2 = New Infragistics.Win.UltraWinDock.WindowDockingArea
        Me.DockableWindow3 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.DockableWindow5 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.DockableWindow6 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.DockableWindow7 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.PanelRecipeType.SuspendLayout()
        CType(Me.TreeRecipeType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRecipe.SuspendLayout()
        CType(Me.gridRecipe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelGeneral.SuspendLayout()
        Me.PanelIngredients.SuspendLayout()
        Me.PanelIngredientsScaling.SuspendLayout()
        Me.PanelIngredientsDetail.SuspendLayout()
        Me.PanelNutritionFacts.SuspendLayout()
        Me.PanelPreparation.SuspendLayout()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WindowDockingArea1.SuspendLayout()
        Me.DockableWindow1.SuspendLayout()
        Me.WindowDockingArea2.SuspendLayout()
        Me.DockableWindow3.SuspendLayout()
        Me.DockableWindow5.SuspendLayout()
        Me.DockableWindow6.SuspendLayout()
        Me.DockableWindow7.SuspendLayout()
        Me.SuspendLayout()
        '
        'dvRecipe
        '
        Me.dvRecipe.Table = Me.dsRecipe.Recipe
        Me.dvRecipe.Sort = "Recipe_Cod"
        '
        'dvIngredient
        '
        Me.dvIngredient.Table = Me.dsRecipe.Ingredient
        Me.dvIngredient.Sort = "Recipe_Cod, Ingred_Cod"
        '
        'dvIngredientFood
        '
        Me.dvIngredientFood.Table = Me.dsRecipe.IngredientFood
        Me.dvIngredientFood.Sort = "Recipe_Cod"
        '
        'dvRecipe_Group
        '
        Me.dvRecipe_Group.Table = Me.dsRecipeTypeTree.Recipe_Group
        Me.dvRecipe_Group.Sort = "Recipe_Grp"
        '
        'dvRecipe_Type
        '
        Me.dvRecipe_Type.Table = Me.dsRecipeTypeTree.Recipe_Type
        Me.dvRecipe_Type.Sort = "Recipe_Grp, Recipe_Typ"
        '
        'dvRecipe_Type_Res
        '
        Me.dvRecipe_Type_Res.Table = Me.dsRecipeTypeTree.Recipe_Type_Res
        Me.dvRecipe_Type_Res.Sort = "Recipe_Grp, Recipe_Typ, Recipe_Cod"
        '
        'dvNutrient
        '
        Me.dvNutrient.Table = Me.dsFood.Nutrient
        Me.dvNutrient.Sort = "Nutr_Code"
        '
        'dvDaily_Values
        '
        Me.dvDaily_Values.Table = Me.dsFood.Daily_Values
        '
        'dvFood_Group
        '
        Me.dvFood_Group.Table = Me.dsFood.Food_Group
        '
        'dvFood
        '
        Me.dvFood.Table = Me.dsFood.Food
        Me.dvFood.Sort = "Food_Code"
        '
        'dvWeight
        '
        Me.dvWeight.Table = Me.dsFood.Weight
        Me.dvWeight.Sort = "Food_Code, Sequence"
        '
        'dvParam_Mail
        '
        Me.dvParam_Mail.Table = Me.dsParameter.Param_Mail
        Me.dvParam_Mail.Sort = "LogNum"
        '
        'OleDbConnection1
        '
        Me.OleDbConnection1.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=CyveBex.mdb;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
        '
        'daRecipe_Group
        '
        Me.daRecipe_Group.DeleteCommand = Me.OleDbDeleteCommand1
        Me.daRecipe_Group.InsertCommand = Me.OleDbInsertCommand1
        Me.daRecipe_Group.SelectCommand = Me.OleDbSelectCommand1
        Me.daRecipe_Group.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Recipe_Group")})
        Me.daRecipe_Group.UpdateCommand = Me.OleDbUpdateCommand1
        '
        'OleDbSelectCommand1
        '
        Me.OleDbSelectCommand1.CommandText = "SELECT * FROM Recipe_Group"
        Me.OleDbSelectCommand1.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand1
        '
        Me.OleDbInsertCommand1.CommandText = "INSERT INTO Recipe_Group (Recipe_Grp) VALUES (?)"
        Me.OleDbInsertCommand1.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand1.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Grp"))
        '
        'OleDbUpdateCommand1
        '
        Me.OleDbUpdateCommand1.CommandText = "UPDATE Recipe_Group SET Recipe_Grp = ? WHERE (Recipe_Grp = ?)"
        Me.OleDbUpdateCommand1.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand1.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Grp"))
        Me.OleDbUpdateCommand1.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Grp", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand1
        '
        Me.OleDbDeleteCommand1.CommandText = "DELETE FROM Recipe_Group WHERE (Recipe_Grp = ?)"
        Me.OleDbDeleteCommand1.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand1.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Grp", System.Data.DataRowVersion.Original, Nothing))
        '
        'daRecipe_Type
        '
        Me.daRecipe_Type.DeleteCommand = Me.OleDbDeleteCommand2
        Me.daRecipe_Type.InsertCommand = Me.OleDbInsertCommand2
        Me.daRecipe_Type.SelectCommand = Me.OleDbSelectCommand2
        Me.daRecipe_Type.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Recipe_Type")})
        Me.daRecipe_Type.UpdateCommand = Me.OleDbUpdateCommand2
        '
        'OleDbSelectCommand2
        '
        Me.OleDbSelectCommand2.CommandText = "SELECT * FROM Recipe_Type"
        Me.OleDbSelectCommand2.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand2
        '
        Me.OleDbInsertCommand2.CommandText = "INSERT INTO Recipe_Type (Recipe_Grp, Recipe_Typ) VALUES (?, ?)"
        Me.OleDbInsertCommand2.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Grp"))
        Me.OleDbInsertCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Typ"))
        '
        'OleDbUpdateCommand2
        '
        Me.OleDbUpdateCommand2.CommandText = "UPDATE Recipe_Type SET Recipe_Grp = ?, Recipe_Typ = ? WHERE (Recipe_Grp = ? AND Recipe_Typ = ?)"
        Me.OleDbUpdateCommand2.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Grp"))
        Me.OleDbUpdateCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Typ"))
        Me.OleDbUpdateCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Grp", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Typ", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand2
        '
        Me.OleDbDeleteCommand2.CommandText = "DELETE FROM Recipe_Type WHERE (Recipe_Grp = ? AND Recipe_Typ = ?)"
        Me.OleDbDeleteCommand2.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Grp", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand2.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Typ", System.Data.DataRowVersion.Original, Nothing))
        '
        'daRecipe_Type_Res
        '
        Me.daRecipe_Type_Res.DeleteCommand = Me.OleDbDeleteCommand3
        Me.daRecipe_Type_Res.InsertCommand = Me.OleDbInsertCommand3
        Me.daRecipe_Type_Res.SelectCommand = Me.OleDbSelectCommand3
        Me.daRecipe_Type_Res.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Recipe_Type_Res")})
        Me.daRecipe_Type_Res.UpdateCommand = Me.OleDbUpdateCommand3
        '
        'OleDbSelectCommand3
        '
        Me.OleDbSelectCommand3.CommandText = "SELECT * FROM Recipe_Type_Res"
        Me.OleDbSelectCommand3.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand3
        '
        Me.OleDbInsertCommand3.CommandText = "INSERT INTO Recipe_Type_Res (Recipe_Grp, Recipe_Typ, Recipe_Cod) VALUES (?, ?, ?)"
        Me.OleDbInsertCommand3.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Grp"))
        Me.OleDbInsertCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Typ"))
        Me.OleDbInsertCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Recipe_Cod"))
        '
        'OleDbUpdateCommand3
        '
        Me.OleDbUpdateCommand3.CommandText = "UPDATE Recipe_Type_Res SET Recipe_Grp = ?, Recipe_Typ = ?, " & _
            "Recipe_Cod = ? WHERE (Recipe_Grp = ? AND Recipe_Typ = ? AND Recipe_Cod = ?)"
        Me.OleDbUpdateCommand3.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Grp"))
        Me.OleDbUpdateCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, "Recipe_Typ"))
        Me.OleDbUpdateCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Recipe_Cod"))
        Me.OleDbUpdateCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Grp", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Typ", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Cod", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand3
        '
        Me.OleDbDeleteCommand3.CommandText = "DELETE FROM Recipe_Type_Res WHERE (Recipe_Grp = ? AND Recipe_Typ = ? AND Recipe_Cod = ?)"
        Me.OleDbDeleteCommand3.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Grp", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Grp", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Typ", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Typ", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand3.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Cod", System.Data.DataRowVersion.Original, Nothing))
        '
        'daRecipe
        '
        Me.daRecipe.DeleteCommand = Me.OleDbDeleteCommand4
        Me.daRecipe.InsertCommand = Me.OleDbInsertCommand4
        Me.daRecipe.SelectCommand = Me.OleDbSelectCommand4
        Me.daRecipe.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Recipe")})
        Me.daRecipe.UpdateCommand = Me.OleDbUpdateCommand4
        '
        'OleDbSelectCommand4
        '
        Me.OleDbSelectCommand4.CommandText = "SELECT * FROM Recipe"
        Me.OleDbSelectCommand4.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand4
        '
        Me.OleDbInsertCommand4.CommandText = "INSERT INTO Recipe (Calcium, Calcium_A, Carbohydrt, Carbohydrt_A, Cholestrl, Cholestrl_A, " & _
            "Comment, Cook_Time, Copper, Copper_A, Energ_Fat, Energ_Fat_A, Energ_Kcal, Energ_Kcal_A, " & _
            "FA_Mono, FA_Mono_A, FA_Poly, FA_Poly_A, FA_Sat, FA_Sat_A, Fiber_TD, Fiber_TD_A, Folate, " & _
            "Folate_A, Iron, Iron_A, Magnesium, Magnesium_A, Manganese, Manganese_A, Niacin, Niacin_A, " & _
            "Panto_acid, Panto_acid_A, Phosphorus, Phosphorus_A, Potassium, Potassium_A, Prep_Time, " & _
            "Preparat, Protein, Protein_A, Recipe, Recipe_Cod, Riboflavin, Riboflavin_A, Scaled, Selenium, " & _
            "Selenium_A, Servings, Sodium, Sodium_A, Source, Sugar, Sugar_A, Thiamin, Thiamin_A, Tot_Lipid, " & _
            "Tot_Lipid_A, Vit_A, Vit_A_A, Vit_B12, Vit_B12_A, Vit_B6, Vit_B6_A, Vit_C, Vit_C_A, Vit_E, " & _
            "Vit_E_A, Zinc, Zinc_A) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        Me.OleDbInsertCommand4.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Calcium", System.Data.OleDb.OleDbType.Single, 0, "Calcium"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Calcium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Calcium_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Carbohydrt", System.Data.OleDb.OleDbType.Single, 0, "Carbohydrt"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Carbohydrt_A", System.Data.OleDb.OleDbType.Boolean, 0, "Carbohydrt_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Cholestrl", System.Data.OleDb.OleDbType.Single, 0, "Cholestrl"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Cholestrl_A", System.Data.OleDb.OleDbType.Boolean, 0, "Cholestrl_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Comment", System.Data.OleDb.OleDbType.VarWChar, 255, "Comment"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Cook_Time", System.Data.OleDb.OleDbType.VarWChar, 50, "Cook_Time"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Copper", System.Data.OleDb.OleDbType.Single, 0, "Copper"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Copper_A", System.Data.OleDb.OleDbType.Boolean, 0, "Copper_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Fat", System.Data.OleDb.OleDbType.Single, 0, "Energ_Fat"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Fat_A", System.Data.OleDb.OleDbType.Boolean, 0, "Energ_Fat_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Kcal", System.Data.OleDb.OleDbType.Single, 0, "Energ_Kcal"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Kcal_A", System.Data.OleDb.OleDbType.Boolean, 0, "Energ_Kcal_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Mono", System.Data.OleDb.OleDbType.Single, 0, "FA_Mono"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Mono_A", System.Data.OleDb.OleDbType.Boolean, 0, "FA_Mono_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Poly", System.Data.OleDb.OleDbType.Single, 0, "FA_Poly"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Poly_A", System.Data.OleDb.OleDbType.Boolean, 0, "FA_Poly_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Sat", System.Data.OleDb.OleDbType.Single, 0, "FA_Sat"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Sat_A", System.Data.OleDb.OleDbType.Boolean, 0, "FA_Sat_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Fiber_TD", System.Data.OleDb.OleDbType.Single, 0, "Fiber_TD"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Fiber_TD_A", System.Data.OleDb.OleDbType.Boolean, 0, "Fiber_TD_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Folate", System.Data.OleDb.OleDbType.Single, 0, "Folate"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Folate_A", System.Data.OleDb.OleDbType.Boolean, 0, "Folate_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Iron", System.Data.OleDb.OleDbType.Single, 0, "Iron"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Iron_A", System.Data.OleDb.OleDbType.Boolean, 0, "Iron_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Magnesium", System.Data.OleDb.OleDbType.Single, 0, "Magnesium"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Magnesium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Magnesium_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Manganese", System.Data.OleDb.OleDbType.Single, 0, "Manganese"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Manganese_A", System.Data.OleDb.OleDbType.Boolean, 0, "Manganese_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Niacin", System.Data.OleDb.OleDbType.Single, 0, "Niacin"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Niacin_A", System.Data.OleDb.OleDbType.Boolean, 0, "Niacin_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Panto_acid", System.Data.OleDb.OleDbType.Single, 0, "Panto_acid"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Panto_acid_A", System.Data.OleDb.OleDbType.Boolean, 0, "Panto_acid_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Phosphorus", System.Data.OleDb.OleDbType.Single, 0, "Phosphorus"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Phosphorus_A", System.Data.OleDb.OleDbType.Boolean, 0, "Phosphorus_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Potassium", System.Data.OleDb.OleDbType.Single, 0, "Potassium"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Potassium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Potassium_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Prep_Time", System.Data.OleDb.OleDbType.VarWChar, 50, "Prep_Time"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Preparat", System.Data.OleDb.OleDbType.LongVarWChar, 0, "Preparat"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Protein", System.Data.OleDb.OleDbType.Single, 0, "Protein"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Protein_A", System.Data.OleDb.OleDbType.Boolean, 0, "Protein_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe", System.Data.OleDb.OleDbType.VarWChar, 255, "Recipe"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Recipe_Cod"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Riboflavin", System.Data.OleDb.OleDbType.Single, 0, "Riboflavin"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Riboflavin_A", System.Data.OleDb.OleDbType.Boolean, 0, "Riboflavin_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Scaled", System.Data.OleDb.OleDbType.SmallInt, 0, "Scaled"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Selenium", System.Data.OleDb.OleDbType.Single, 0, "Selenium"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Selenium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Selenium_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Servings", System.Data.OleDb.OleDbType.SmallInt, 0, "Servings"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sodium", System.Data.OleDb.OleDbType.Single, 0, "Sodium"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sodium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Sodium_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Source", System.Data.OleDb.OleDbType.VarWChar, 255, "Source"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sugar", System.Data.OleDb.OleDbType.Single, 0, "Sugar"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sugar_A", System.Data.OleDb.OleDbType.Boolean, 0, "Sugar_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Thiamin", System.Data.OleDb.OleDbType.Single, 0, "Thiamin"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Thiamin_A", System.Data.OleDb.OleDbType.Boolean, 0, "Thiamin_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Tot_Lipid", System.Data.OleDb.OleDbType.Single, 0, "Tot_Lipid"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Tot_Lipid_A", System.Data.OleDb.OleDbType.Boolean, 0, "Tot_Lipid_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_A", System.Data.OleDb.OleDbType.Single, 0, "Vit_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_A_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_A_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B12", System.Data.OleDb.OleDbType.Single, 0, "Vit_B12"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B12_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_B12_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B6", System.Data.OleDb.OleDbType.Single, 0, "Vit_B6"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B6_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_B6_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_C", System.Data.OleDb.OleDbType.Single, 0, "Vit_C"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_C_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_C_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_E", System.Data.OleDb.OleDbType.Single, 0, "Vit_E"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_E_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_E_A"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Zinc", System.Data.OleDb.OleDbType.Single, 0, "Zinc"))
        Me.OleDbInsertCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Zinc_A", System.Data.OleDb.OleDbType.Boolean, 0, "Zinc_A"))
        '
        'OleDbUpdateCommand4
        '
        Me.OleDbUpdateCommand4.CommandText = "UPDATE Recipe SET Calcium = ?, Calcium_A = ?, Carbohydrt = ?, Carbohydrt_A = ?, Cholestrl = ?, " & _
            "Cholestrl_A = ?, Comment = ?, Cook_Time = ?, Copper = ?, Copper_A = ?, Energ_Fat = ?, " & _
            "Energ_Fat_A = ?, Energ_Kcal = ?, Energ_Kcal_A = ?, FA_Mono = ?, FA_Mono_A = ?, FA_Poly = ?, " & _
            "FA_Poly_A = ?, FA_Sat = ?, FA_Sat_A = ?, Fiber_TD = ?, Fiber_TD_A = ?, Folate = ?, " & _
            "Folate_A = ?, Iron = ?, Iron_A = ?, Magnesium = ?, Magnesium_A = ?, Manganese = ?, " & _
            "Manganese_A = ?, Niacin = ?, Niacin_A = ?, Panto_acid = ?, Panto_acid_A = ?, Phosphorus = ?, " & _
            "Phosphorus_A = ?, Potassium = ?, Potassium_A = ?, Prep_Time = ?, Preparat = ?, Protein = ?, " & _
            "Protein_A = ?, Recipe = ?, Recipe_Cod = ?, Riboflavin = ?, Riboflavin_A = ?, Scaled = ?, " & _
            "Selenium = ?, Selenium_A = ?, Servings = ?, Sodium = ?, Sodium_A = ?, Source = ?, Sugar = ?, " & _
            "Sugar_A = ?, Thiamin = ?, Thiamin_A = ?, Tot_Lipid = ?, Tot_Lipid_A = ?, Vit_A = ?, " & _
            "Vit_A_A = ?, Vit_B12 = ?, Vit_B12_A = ?, Vit_B6 = ?, Vit_B6_A = ?, Vit_C = ?, Vit_C_A = ?, " & _
            "Vit_E = ?, Vit_E_A = ?, Zinc = ?, Zinc_A = ? WHERE (Recipe_Cod = ?)"
        Me.OleDbUpdateCommand4.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Calcium", System.Data.OleDb.OleDbType.Single, 0, "Calcium"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Calcium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Calcium_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Carbohydrt", System.Data.OleDb.OleDbType.Single, 0, "Carbohydrt"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Carbohydrt_A", System.Data.OleDb.OleDbType.Boolean, 0, "Carbohydrt_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Cholestrl", System.Data.OleDb.OleDbType.Single, 0, "Cholestrl"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Cholestrl_A", System.Data.OleDb.OleDbType.Boolean, 0, "Cholestrl_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Comment", System.Data.OleDb.OleDbType.VarWChar, 255, "Comment"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Cook_Time", System.Data.OleDb.OleDbType.VarWChar, 50, "Cook_Time"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Copper", System.Data.OleDb.OleDbType.Single, 0, "Copper"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Copper_A", System.Data.OleDb.OleDbType.Boolean, 0, "Copper_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Fat", System.Data.OleDb.OleDbType.Single, 0, "Energ_Fat"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Fat_A", System.Data.OleDb.OleDbType.Boolean, 0, "Energ_Fat_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Kcal", System.Data.OleDb.OleDbType.Single, 0, "Energ_Kcal"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Energ_Kcal_A", System.Data.OleDb.OleDbType.Boolean, 0, "Energ_Kcal_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Mono", System.Data.OleDb.OleDbType.Single, 0, "FA_Mono"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Mono_A", System.Data.OleDb.OleDbType.Boolean, 0, "FA_Mono_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Poly", System.Data.OleDb.OleDbType.Single, 0, "FA_Poly"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Poly_A", System.Data.OleDb.OleDbType.Boolean, 0, "FA_Poly_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Sat", System.Data.OleDb.OleDbType.Single, 0, "FA_Sat"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("FA_Sat_A", System.Data.OleDb.OleDbType.Boolean, 0, "FA_Sat_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Fiber_TD", System.Data.OleDb.OleDbType.Single, 0, "Fiber_TD"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Fiber_TD_A", System.Data.OleDb.OleDbType.Boolean, 0, "Fiber_TD_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Folate", System.Data.OleDb.OleDbType.Single, 0, "Folate"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Folate_A", System.Data.OleDb.OleDbType.Boolean, 0, "Folate_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Iron", System.Data.OleDb.OleDbType.Single, 0, "Iron"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Iron_A", System.Data.OleDb.OleDbType.Boolean, 0, "Iron_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Magnesium", System.Data.OleDb.OleDbType.Single, 0, "Magnesium"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Magnesium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Magnesium_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Manganese", System.Data.OleDb.OleDbType.Single, 0, "Manganese"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Manganese_A", System.Data.OleDb.OleDbType.Boolean, 0, "Manganese_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Niacin", System.Data.OleDb.OleDbType.Single, 0, "Niacin"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Niacin_A", System.Data.OleDb.OleDbType.Boolean, 0, "Niacin_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Panto_acid", System.Data.OleDb.OleDbType.Single, 0, "Panto_acid"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Panto_acid_A", System.Data.OleDb.OleDbType.Boolean, 0, "Panto_acid_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Phosphorus", System.Data.OleDb.OleDbType.Single, 0, "Phosphorus"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Phosphorus_A", System.Data.OleDb.OleDbType.Boolean, 0, "Phosphorus_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Potassium", System.Data.OleDb.OleDbType.Single, 0, "Potassium"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Potassium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Potassium_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Prep_Time", System.Data.OleDb.OleDbType.VarWChar, 50, "Prep_Time"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Preparat", System.Data.OleDb.OleDbType.LongVarWChar, 0, "Preparat"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Protein", System.Data.OleDb.OleDbType.Single, 0, "Protein"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Protein_A", System.Data.OleDb.OleDbType.Boolean, 0, "Protein_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe", System.Data.OleDb.OleDbType.VarWChar, 255, "Recipe"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Recipe_Cod"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Riboflavin", System.Data.OleDb.OleDbType.Single, 0, "Riboflavin"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Riboflavin_A", System.Data.OleDb.OleDbType.Boolean, 0, "Riboflavin_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Scaled", System.Data.OleDb.OleDbType.SmallInt, 0, "Scaled"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Selenium", System.Data.OleDb.OleDbType.Single, 0, "Selenium"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Selenium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Selenium_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Servings", System.Data.OleDb.OleDbType.SmallInt, 0, "Servings"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sodium", System.Data.OleDb.OleDbType.Single, 0, "Sodium"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sodium_A", System.Data.OleDb.OleDbType.Boolean, 0, "Sodium_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Source", System.Data.OleDb.OleDbType.VarWChar, 255, "Source"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sugar", System.Data.OleDb.OleDbType.Single, 0, "Sugar"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sugar_A", System.Data.OleDb.OleDbType.Boolean, 0, "Sugar_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Thiamin", System.Data.OleDb.OleDbType.Single, 0, "Thiamin"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Thiamin_A", System.Data.OleDb.OleDbType.Boolean, 0, "Thiamin_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Tot_Lipid", System.Data.OleDb.OleDbType.Single, 0, "Tot_Lipid"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Tot_Lipid_A", System.Data.OleDb.OleDbType.Boolean, 0, "Tot_Lipid_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_A", System.Data.OleDb.OleDbType.Single, 0, "Vit_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_A_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_A_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B12", System.Data.OleDb.OleDbType.Single, 0, "Vit_B12"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B12_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_B12_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B6", System.Data.OleDb.OleDbType.Single, 0, "Vit_B6"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_B6_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_B6_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_C", System.Data.OleDb.OleDbType.Single, 0, "Vit_C"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_C_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_C_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_E", System.Data.OleDb.OleDbType.Single, 0, "Vit_E"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Vit_E_A", System.Data.OleDb.OleDbType.Boolean, 0, "Vit_E_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Zinc", System.Data.OleDb.OleDbType.Single, 0, "Zinc"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Zinc_A", System.Data.OleDb.OleDbType.Boolean, 0, "Zinc_A"))
        Me.OleDbUpdateCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Cod", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand4
        '
        Me.OleDbDeleteCommand4.CommandText = "DELETE FROM Recipe WHERE (Recipe_Cod = ?)"
        Me.OleDbDeleteCommand4.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand4.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Cod", System.Data.DataRowVersion.Original, Nothing))
        '
        'daIngredient
        '
        Me.daIngredient.DeleteCommand = Me.OleDbDeleteCommand5
        Me.daIngredient.InsertCommand = Me.OleDbInsertCommand5
        Me.daIngredient.SelectCommand = Me.OleDbSelectCommand5
        Me.daIngredient.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Ingredient")})
        Me.daIngredient.UpdateCommand = Me.OleDbUpdateCommand5
        '
        'OleDbSelectCommand5
        '
        Me.OleDbSelectCommand5.CommandText = "SELECT * FROM Ingredient"
        Me.OleDbSelectCommand5.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand5
        '
        Me.OleDbInsertCommand5.CommandText = "INSERT INTO Ingredient (Recipe_Cod, Ingred_Cod, Ingred_Num, Food_Code, Sequence, Quantity, " & _
            "Food_Descr, Unit, Fraction) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"
        Me.OleDbInsertCommand5.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Recipe_Cod"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Ingred_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Ingred_Cod"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Ingred_Num", System.Data.OleDb.OleDbType.Integer, 0, "Ingred_Num"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Food_Code", System.Data.OleDb.OleDbType.Integer, 0, "Food_Code"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sequence", System.Data.OleDb.OleDbType.Integer, 0, "Sequence"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Quantity", System.Data.OleDb.OleDbType.Double, 0, "Quantity"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Food_Descr", System.Data.OleDb.OleDbType.VarWChar, 177, "Food_Descr"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Unit", System.Data.OleDb.OleDbType.VarWChar, 50, "Unit"))
        Me.OleDbInsertCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Fraction", System.Data.OleDb.OleDbType.VarWChar, 20, "Fraction"))
        '
        'OleDbUpdateCommand5
        '
        Me.OleDbUpdateCommand5.CommandText = "UPDATE Ingredient SET Recipe_Cod = ?, Ingred_Cod = ?, Ingred_Num = ?, Food_Code = ?, " & _
            "Sequence = ?, Quantity = ?, Food_Descr = ?, Unit = ?, " & _
            "Fraction = ? WHERE (Recipe_Cod = ? AND Ingred_Cod = ?)"
        Me.OleDbUpdateCommand5.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Recipe_Cod"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Ingred_Cod", System.Data.OleDb.OleDbType.Integer, 0, "Ingred_Cod"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Ingred_Num", System.Data.OleDb.OleDbType.Integer, 0, "Ingred_Num"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Food_Code", System.Data.OleDb.OleDbType.Integer, 0, "Food_Code"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Sequence", System.Data.OleDb.OleDbType.Integer, 0, "Sequence"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Quantity", System.Data.OleDb.OleDbType.Double, 0, "Quantity"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Food_Descr", System.Data.OleDb.OleDbType.VarWChar, 177, "Food_Descr"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Unit", System.Data.OleDb.OleDbType.VarWChar, 50, "Unit"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Fraction", System.Data.OleDb.OleDbType.VarWChar, 20, "Fraction"))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Cod", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Ingred_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Ingred_Cod", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand5
        '
        Me.OleDbDeleteCommand5.CommandText = "DELETE FROM Ingredient WHERE (Recipe_Cod = ? AND Ingred_Cod = ?)"
        Me.OleDbDeleteCommand5.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Recipe_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Recipe_Cod", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand5.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_Ingred_Cod", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "Ingred_Cod", System.Data.DataRowVersion.Original, Nothing))
        '
        'daIngredientFood
        '
        Me.daIngredientFood.SelectCommand = Me.OleDbSelectCommand6
        Me.daIngredientFood.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "IngredientFood")})
        '
        'OleDbSelectCommand6
        '
        Me.OleDbSelectCommand6.CommandText = "SELECT * FROM IngredientFood"
        Me.OleDbSelectCommand6.Connection = Me.OleDbConnection1
        '
        'daNutrient
        '
        Me.daNutrient.SelectCommand = Me.OleDbSelectCommand7
        Me.daNutrient.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Nutrient")})
        '
        'OleDbSelectCommand7
        '
        Me.OleDbSelectCommand7.CommandText = "SELECT * FROM Nutrient"
        Me.OleDbSelectCommand7.Connection = Me.OleDbConnection1
        '
        'daDaily_Values
        '
        Me.daDaily_Values.SelectCommand = Me.OleDbSelectCommand8
        Me.daDaily_Values.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Daily_Values")})
        '
        'OleDbSelectCommand8
        '
        Me.OleDbSelectCommand8.CommandText = "SELECT * FROM Daily_Values"
        Me.OleDbSelectCommand8.Connection = Me.OleDbConnection1
        '
        'daFood_Group
        '
        Me.daFood_Group.SelectCommand = Me.OleDbSelectCommand9
        Me.daFood_Group.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Food_Group")})
        '
        'OleDbSelectCommand9
        '
        Me.OleDbSelectCommand9.CommandText = "SELECT * FROM Food_Group"
        Me.OleDbSelectCommand9.Connection = Me.OleDbConnection1
        '
        'daFood
        '
        Me.daFood.SelectCommand = Me.OleDbSelectCommand10
        Me.daFood.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Food")})
        '
        'OleDbSelectCommand10
        '
        Me.OleDbSelectCommand10.CommandText = "SELECT * FROM Food"
        Me.OleDbSelectCommand10.Connection = Me.OleDbConnection1
        '
        'daWeight
        '
        Me.daWeight.SelectCommand = Me.OleDbSelectCommand11
        Me.daWeight.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Weight")})
        '
        'OleDbSelectCommand11
        '
        Me.OleDbSelectCommand11.CommandText = "SELECT * FROM Weight"
        Me.OleDbSelectCommand11.Connection = Me.OleDbConnection1
        '
        'daParam_General
        '
        Me.daParam_General.DeleteCommand = Me.OleDbDeleteCommand6
        Me.daParam_General.InsertCommand = Me.OleDbInsertCommand6
        Me.daParam_General.SelectCommand = Me.OleDbSelectCommand12
        Me.daParam_General.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Param_General")})
        Me.daParam_General.UpdateCommand = Me.OleDbUpdateCommand6
        '
        'OleDbSelectCommand12
        '
        Me.OleDbSelectCommand12.CommandText = "SELECT * FROM Param_General"
        Me.OleDbSelectCommand12.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand6
        '
        Me.OleDbInsertCommand6.CommandText = "INSERT INTO Param_General (SpellCheckOnSave, DBCompactOnClose, showToAddress) VALUES (?, ?, ?)"
        Me.OleDbInsertCommand6.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("SpellCheckOnSave", System.Data.OleDb.OleDbType.Boolean, 0, "SpellCheckOnSave"))
        Me.OleDbInsertCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("DBCompactOnClose", System.Data.OleDb.OleDbType.Boolean, 0, "DBCompactOnClose"))
        Me.OleDbInsertCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("showToAddress", System.Data.OleDb.OleDbType.SmallInt, 0, "showToAddress"))
        '
        'OleDbUpdateCommand6
        '
        Me.OleDbUpdateCommand6.CommandText = "UPDATE Param_General SET SpellCheckOnSave = ?, DBCompactOnClose = ?, " & _
            "showToAddress = ? WHERE (SpellCheckOnSave = ? AND DBCompactOnClose = ? AND showToAddress = ?)"
        Me.OleDbUpdateCommand6.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("SpellCheckOnSave", System.Data.OleDb.OleDbType.Boolean, 0, "SpellCheckOnSave"))
        Me.OleDbUpdateCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("DBCompactOnClose", System.Data.OleDb.OleDbType.Boolean, 0, "DBCompactOnClose"))
        Me.OleDbUpdateCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("showToAddress", System.Data.OleDb.OleDbType.SmallInt, 0, "showToAddress"))
        Me.OleDbUpdateCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_SpellCheckOnSave", System.Data.OleDb.OleDbType.Boolean, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "SpellCheckOnSave", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_DBCompactOnClose", System.Data.OleDb.OleDbType.Boolean, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DBCompactOnClose", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_showToAddress", System.Data.OleDb.OleDbType.SmallInt, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "showToAddress", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand6
        '
        Me.OleDbDeleteCommand6.CommandText = "DELETE FROM Param_General WHERE (SpellCheckOnSave = ? AND DBCompactOnClose = ? AND " & _
            "showToAddress = ?)"
        Me.OleDbDeleteCommand6.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_SpellCheckOnSave", System.Data.OleDb.OleDbType.Boolean, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "SpellCheckOnSave", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_DBCompactOnClose", System.Data.OleDb.OleDbType.Boolean, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "DBCompactOnClose", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand6.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_showToAddress", System.Data.OleDb.OleDbType.SmallInt, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "showToAddress", System.Data.DataRowVersion.Original, Nothing))
        '
        'daParam_Search
        '
        Me.daParam_Search.DeleteCommand = Me.OleDbDeleteCommand7
        Me.daParam_Search.InsertCommand = Me.OleDbInsertCommand7
        Me.daParam_Search.SelectCommand = Me.OleDbSelectCommand13
        Me.daParam_Search.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Param_Search")})
        Me.daParam_Search.UpdateCommand = Me.OleDbUpdateCommand7
        '
        'OleDbSelectCommand13
        '
        Me.OleDbSelectCommand13.CommandText = "SELECT * FROM Param_Search"
        Me.OleDbSelectCommand13.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand7
        '
        Me.OleDbInsertCommand7.CommandText = "INSERT INTO Param_Search (LastSearch, LookVal, MatchVal) VALUES (?, ?, ?)"
        Me.OleDbInsertCommand7.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("LastSearch", System.Data.OleDb.OleDbType.VarWChar, 255, "LastSearch"))
        Me.OleDbInsertCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("LookVal", System.Data.OleDb.OleDbType.VarWChar, 20, "LookVal"))
        Me.OleDbInsertCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("MatchVal", System.Data.OleDb.OleDbType.VarWChar, 20, "MatchVal"))
        '
        'OleDbUpdateCommand7
        '
        Me.OleDbUpdateCommand7.CommandText = "UPDATE Param_Search SET LastSearch = ?, LookVal = ?, " & _
            "MatchVal = ? WHERE (LastSearch = ? AND LookVal = ? AND MatchVal = ?)"
        Me.OleDbUpdateCommand7.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("LastSearch", System.Data.OleDb.OleDbType.VarWChar, 255, "LastSearch"))
        Me.OleDbUpdateCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("LookVal", System.Data.OleDb.OleDbType.VarWChar, 20, "LookVal"))
        Me.OleDbUpdateCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("MatchVal", System.Data.OleDb.OleDbType.VarWChar, 20, "MatchVal"))
        Me.OleDbUpdateCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_LastSearch", System.Data.OleDb.OleDbType.VarWChar, 255, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LastSearch", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_LookVal", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LookVal", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbUpdateCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_MatchVal", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MatchVal", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand7
        '
        Me.OleDbDeleteCommand7.CommandText = "DELETE FROM Param_Search WHERE (LastSearch = ? AND LookVal = ? AND MatchVal = ?)"
        Me.OleDbDeleteCommand7.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_LastSearch", System.Data.OleDb.OleDbType.VarWChar, 255, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LastSearch", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_LookVal", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LookVal", System.Data.DataRowVersion.Original, Nothing))
        Me.OleDbDeleteCommand7.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_MatchVal", System.Data.OleDb.OleDbType.VarWChar, 20, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "MatchVal", System.Data.DataRowVersion.Original, Nothing))
        '
        'daParam_MMUnit
        '
        Me.daParam_MMUnit.SelectCommand = Me.OleDbSelectCommand14
        Me.daParam_MMUnit.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Param_MMUnit")})
        '
        'OleDbSelectCommand14
        '
        Me.OleDbSelectCommand14.CommandText = "SELECT * FROM Param_MMUnit"
        Me.OleDbSelectCommand14.Connection = Me.OleDbConnection1
        '
        'daParam_Mail
        '
        Me.daParam_Mail.DeleteCommand = Me.OleDbDeleteCommand8
        Me.daParam_Mail.InsertCommand = Me.OleDbInsertCommand8
        Me.daParam_Mail.SelectCommand = Me.OleDbSelectCommand15
        Me.daParam_Mail.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "Param_Mail")})
        Me.daParam_Mail.UpdateCommand = Me.OleDbUpdateCommand8
        '
        'OleDbSelectCommand15
        '
        Me.OleDbSelectCommand15.CommandText = "SELECT * FROM Param_Mail"
        Me.OleDbSelectCommand15.Connection = Me.OleDbConnection1
        '
        'OleDbInsertCommand8
        '
        Me.OleDbInsertCommand8.CommandText = "INSERT INTO Param_Mail (LogNum, FromAddress, MailServer, ToAddress, ToLog) VALUES (?, ?, ?, ?, " & _
            "?)"
        Me.OleDbInsertCommand8.Connection = Me.OleDbConnection1
        Me.OleDbInsertCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("LogNum", System.Data.OleDb.OleDbType.Integer, 0, "LogNum"))
        Me.OleDbInsertCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("FromAddress", System.Data.OleDb.OleDbType.VarWChar, 255, "FromAddress"))
        Me.OleDbInsertCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("MailServer", System.Data.OleDb.OleDbType.VarWChar, 255, "MailServer"))
        Me.OleDbInsertCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("ToAddress", System.Data.OleDb.OleDbType.VarWChar, 255, "ToAddress"))
        Me.OleDbInsertCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("ToLog", System.Data.OleDb.OleDbType.VarWChar, 255, "ToLog"))
        '
        'OleDbUpdateCommand8
        '
        Me.OleDbUpdateCommand8.CommandText = "UPDATE Param_Mail SET LogNum = ?, FromAddress = ?, MailServer = ?, ToAddress = ?, " & _
            "ToLog = ? WHERE (LogNum = ?)"
        Me.OleDbUpdateCommand8.Connection = Me.OleDbConnection1
        Me.OleDbUpdateCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("LogNum", System.Data.OleDb.OleDbType.Integer, 0, "LogNum"))
        Me.OleDbUpdateCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("FromAddress", System.Data.OleDb.OleDbType.VarWChar, 255, "FromAddress"))
        Me.OleDbUpdateCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("MailServer", System.Data.OleDb.OleDbType.VarWChar, 255, "MailServer"))
        Me.OleDbUpdateCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("ToAddress", System.Data.OleDb.OleDbType.VarWChar, 255, "ToAddress"))
        Me.OleDbUpdateCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("ToLog", System.Data.OleDb.OleDbType.VarWChar, 255, "ToLog"))
        Me.OleDbUpdateCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_LogNum", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LogNum", System.Data.DataRowVersion.Original, Nothing))
        '
        'OleDbDeleteCommand8
        '
        Me.OleDbDeleteCommand8.CommandText = "DELETE FROM Param_Mail WHERE (LogNum = ?)"
        Me.OleDbDeleteCommand8.Connection = Me.OleDbConnection1
        Me.OleDbDeleteCommand8.Parameters.Add(New System.Data.OleDb.OleDbParameter("Original_LogNum", System.Data.OleDb.OleDbType.Integer, 0, System.Data.ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), "LogNum", System.Data.DataRowVersion.Original, Nothing))
        '
        'utmMainMenu
        '
        Me.utmMainMenu.DockWithinContainer = Me
        Me.utmMainMenu.LockToolbars = True
        UltraToolbar1.IsMainMenuBar = True
        UltraToolbar1.Text = "Main Menu"
        UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.PopupMenuTool("File"), New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Edit"), New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Search"), New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Tools"), New Infragistics.Win.UltraWinToolbars.PopupMenuTool("Help")})
        Me.utmMainMenu.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        PopupMenuTool1.SharedProps.Caption = "&File"
        ButtonTool27.IsFirstInGroup = True
        ButtonTool28.IsFirstInGroup = True
        ButtonTool29.IsFirstInGroup = True
        ButtonTool30.IsFirstInGroup = True
        PopupMenuTool1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("Import"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Export"), ButtonTool27, New Infragistics.Win.UltraWinToolbars.ButtonTool("Restore"), ButtonTool28, New Infragistics.Win.UltraWinToolbars.ButtonTool("Print Preview"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Print"), ButtonTool29, ButtonTool30})
        PopupMenuTool2.SharedProps.Caption = "&Edit"
        ButtonTool31.IsFirstInGroup = True
        PopupMenuTool2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("NewNode"), New Infragistics.Win.UltraWinToolbars.ButtonTool("EditNode"), New Infragistics.Win.UltraWinToolbars.ButtonTool("MoveNode"), New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteNode"), ButtonTool31, New Infragistics.Win.UltraWinToolbars.ButtonTool("CopyRecipe"), New Infragistics.Win.UltraWinToolbars.ButtonTool("EditRecipe2"), New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteRecipe")})
        PopupMenuTool3.SharedProps.Caption = "&Search"
        PopupMenuTool3.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("SearchWhat"), New Infragistics.Win.UltraWinToolbars.ButtonTool("SearchNext")})
        PopupMenuTool4.SharedProps.Caption = "&Tools"
        ButtonTool32.IsFirstInGroup = True
        PopupMenuTool4.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("Recalc"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Units"), New Infragistics.Win.UltraWinToolbars.ButtonTool("NutritionDetails"), ButtonTool32})
        PopupMenuTool5.SharedProps.Caption = "&Help"
        ButtonTool33.IsFirstInGroup = True
        ButtonTool34.IsFirstInGroup = True
        ButtonTool35.IsFirstInGroup = True
        PopupMenuTool5.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpContents"), ButtonTool33, New Infragistics.Win.UltraWinToolbars.ButtonTool("Technical Support on the Web"), ButtonTool34, New Infragistics.Win.UltraWinToolbars.ButtonTool("License Agreement"), ButtonTool35})
        ButtonTool1.SharedProps.Caption = "&Import..."
        ButtonTool2.SharedProps.Caption = "&Export..."
        ButtonTool3.SharedProps.Caption = "&Backup..."
        ButtonTool4.SharedProps.Caption = "&Restore..."
        ButtonTool5.SharedProps.Caption = "Page Set&up..."
        ButtonTool6.SharedProps.Caption = "Print Pre&view..."
        ButtonTool7.SharedProps.Caption = "&Print..."
        ButtonTool8.SharedProps.Caption = "&E-Mail..."
        ButtonTool9.SharedProps.Caption = "E&xit"
        ButtonTool10.SharedProps.Caption = "&New Group or Type"
        ButtonTool11.SharedProps.Caption = "Re&name Group or Type"
        ButtonTool12.SharedProps.Caption = "&Move Type..."
        ButtonTool13.SharedProps.Caption = "&Delete Group or Type..."
        ButtonTool14.SharedProps.Caption = "New &Recipe..."
        ButtonTool15.SharedProps.Caption = "&Copy Recipe..."
        ButtonTool16.SharedProps.Caption = "&Edit Recipe..."
        ButtonTool16.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlF7
        ButtonTool17.SharedProps.Caption = "De&lete Recipe"
        ButtonTool18.SharedProps.Caption = "&Search..."
        ButtonTool19.SharedProps.Caption = "Search &Next"
        ButtonTool20.SharedProps.Caption = "&Recalculate Nutrients"
        ButtonTool21.SharedProps.Caption = "&Units..."
        ButtonTool22.SharedProps.Caption = "Nutrition &Details..."
        ButtonTool23.SharedProps.Caption = "&Options..."
        ButtonTool24.SharedProps.Caption = "&Contents"
        ButtonTool25.SharedProps.Caption = "&Registration and Ordering..."
        ButtonTool26.SharedProps.Caption = "&About Recipe CyveBex"
        Me.utmMainMenu.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool1, PopupMenuTool2, PopupMenuTool3, PopupMenuTool4, PopupMenuTool5, ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, ButtonTool7, ButtonTool8, ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12, ButtonTool13, ButtonTool14, ButtonTool15, ButtonTool16, ButtonTool17, ButtonTool18, ButtonTool19, ButtonTool20, ButtonTool21, ButtonTool22, ButtonTool23, ButtonTool24, New Infragistics.Win.UltraWinToolbars.ButtonTool("Recipe CyveBex on the Web"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Technical Support on the Web"), ButtonTool25, New Infragistics.Win.UltraWinToolbars.ButtonTool("License Agreement"), ButtonTool26})
        '
        'utmRecipe
        '
        Me.utmRecipe.DockWithinContainer = Me.PanelRecipe
        Me.utmRecipe.LockToolbars = True
        ButtonTool36.IsFirstInGroup = True
        ButtonTool37.IsFirstInGroup = True
        ButtonTool38.IsFirstInGroup = True
        ButtonTool39.IsFirstInGroup = True
        UltraToolbar2.Text = "Recipe"
        UltraToolbar2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("New"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Edit"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete"), ButtonTool36, New Infragistics.Win.UltraWinToolbars.ButtonTool("Print"), New Infragistics.Win.UltraWinToolbars.ButtonTool("E-Mail"), ButtonTool37, New Infragistics.Win.UltraWinToolbars.ButtonTool("Search Next"), ButtonTool38, ButtonTool39})
        Me.utmRecipe.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar2})
        Me.utmRecipe.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("New"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Copy"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Edit"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Print Preview"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Print"), New Infragistics.Win.UltraWinToolbars.ButtonTool("E-Mail"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Search"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Search Next"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Units"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Help")})
        '
        'utmRecipeType
        '
        Me.utmRecipeType.DockWithinContainer = Me.PanelRecipeType
        Me.utmRecipeType.LockToolbars = True
        UltraToolbar3.Text = "Recipe Type"
        UltraToolbar3.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("New"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Edit"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Move"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")})
        Me.utmRecipeType.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar3})
        Me.utmRecipeType.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {New Infragistics.Win.UltraWinToolbars.ButtonTool("New"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Edit"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Move"), New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")})
        '
        'toolbar dock areas
        '
        Me._FormMain_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._FormMain_Toolbars_Dock_Area_Left.Name = "_FormMain_Toolbars_Dock_Area_Left"
        Me._FormMain_Toolbars_Dock_Area_Left.ToolbarsManager = Me.utmMainMenu
        Me._FormMain_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._FormMain_Toolbars_Dock_Area_Right.Name = "_FormMain_Toolbars_Dock_Area_Right"
        Me._FormMain_Toolbars_Dock_Area_Right.ToolbarsManager = Me.utmMainMenu
        Me._FormMain_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._FormMain_Toolbars_Dock_Area_Top.Name = "_FormMain_Toolbars_Dock_Area_Top"
        Me._FormMain_Toolbars_Dock_Area_Top.ToolbarsManager = Me.utmMainMenu
        Me._FormMain_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._FormMain_Toolbars_Dock_Area_Bottom.Name = "_FormMain_Toolbars_Dock_Area_Bottom"
        Me._FormMain_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.utmMainMenu
        Me._PanelRecipe_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._PanelRecipe_Toolbars_Dock_Area_Left.Name = "_PanelRecipe_Toolbars_Dock_Area_Left"
        Me._PanelRecipe_Toolbars_Dock_Area_Left.ToolbarsManager = Me.utmRecipe
        Me._PanelRecipe_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._PanelRecipe_Toolbars_Dock_Area_Right.Name = "_PanelRecipe_Toolbars_Dock_Area_Right"
        Me._PanelRecipe_Toolbars_Dock_Area_Right.ToolbarsManager = Me.utmRecipe
        Me._PanelRecipe_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._PanelRecipe_Toolbars_Dock_Area_Top.Name = "_PanelRecipe_Toolbars_Dock_Area_Top"
        Me._PanelRecipe_Toolbars_Dock_Area_Top.ToolbarsManager = Me.utmRecipe
        Me._PanelRecipe_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._PanelRecipe_Toolbars_Dock_Area_Bottom.Name = "_PanelRecipe_Toolbars_Dock_Area_Bottom"
        Me._PanelRecipe_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.utmRecipe
        Me._PanelRecipeType_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._PanelRecipeType_Toolbars_Dock_Area_Left.Name = "_PanelRecipeType_Toolbars_Dock_Area_Left"
        Me._PanelRecipeType_Toolbars_Dock_Area_Left.ToolbarsManager = Me.utmRecipeType
        Me._PanelRecipeType_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._PanelRecipeType_Toolbars_Dock_Area_Right.Name = "_PanelRecipeType_Toolbars_Dock_Area_Right"
        Me._PanelRecipeType_Toolbars_Dock_Area_Right.ToolbarsManager = Me.utmRecipeType
        Me._PanelRecipeType_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._PanelRecipeType_Toolbars_Dock_Area_Top.Name = "_PanelRecipeType_Toolbars_Dock_Area_Top"
        Me._PanelRecipeType_Toolbars_Dock_Area_Top.ToolbarsManager = Me.utmRecipeType
        Me._PanelRecipeType_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._PanelRecipeType_Toolbars_Dock_Area_Bottom.Name = "_PanelRecipeType_Toolbars_Dock_Area_Bottom"
        Me._PanelRecipeType_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.utmRecipeType
        '
        'UltraStatusBar1
        '
        UltraStatusPanel1.Key = "TextPanel"
        UltraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        Me.UltraStatusBar1.Name = "UltraStatusBar1"
        Me.UltraStatusBar1.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1})
        Me.UltraStatusBar1.Size = New System.Drawing.Size(750, 23)
        Me.UltraStatusBar1.TabIndex = 4
        '
        'PanelRecipeType
        '
        Me.PanelRecipeType.Controls.AddRange(New System.Windows.Forms.Control() {Me.TreeRecipeType, Me._PanelRecipeType_Toolbars_Dock_Area_Left, Me._PanelRecipeType_Toolbars_Dock_Area_Right, Me._PanelRecipeType_Toolbars_Dock_Area_Bottom, Me._PanelRecipeType_Toolbars_Dock_Area_Top})
        Me.PanelRecipeType.Name = "PanelRecipeType"
        Me.PanelRecipeType.Size = New System.Drawing.Size(196, 460)
        Me.PanelRecipeType.TabIndex = 0
        '
        'TreeRecipeType
        '
        Appearance1.BackColor = System.Drawing.Color.LemonChiffon
        Me.TreeRecipeType.AllowDrop = True
        Me.TreeRecipeType.Appearance = Appearance1
        Me.TreeRecipeType.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.TreeRecipeType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeRecipeType.HideSelection = False
        Me.TreeRecipeType.Name = "TreeRecipeType"
        Me.TreeRecipeType.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Solid
        Appearance2.BackColor = System.Drawing.Color.Khaki
        Appearance2.ForeColor = System.Drawing.SystemColors.ControlText
        Override1.ActiveNodeAppearance = Appearance2
        Override1.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Override1.TipStyleNode = Infragistics.Win.UltraWinTree.TipStyleNode.Hide
        Me.TreeRecipeType.Override = Override1
        Me.TreeRecipeType.TabIndex = 0
        '
        'PanelRecipe
        '
        Me.PanelRecipe.Controls.AddRange(New System.Windows.Forms.Control() {Me.gridRecipe, Me._PanelRecipe_Toolbars_Dock_Area_Left, Me._PanelRecipe_Toolbars_Dock_Area_Right, Me._PanelRecipe_Toolbars_Dock_Area_Bottom, Me._PanelRecipe_Toolbars_Dock_Area_Top})
        Me.PanelRecipe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRecipe.Name = "PanelRecipe"
        Me.PanelRecipe.TabIndex = 1
        '
        'gridRecipe
        '
        Me.gridRecipe.DataSource = Me.dvRecipe
        Appearance3.BackColor = System.Drawing.Color.LemonChiffon
        Appearance3.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridRecipe.DisplayLayout.Appearance = Appearance3
        Me.gridRecipe.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridRecipe.DisplayLayout.MaxColScrollRegions = 2
        Me.gridRecipe.DisplayLayout.MaxRowScrollRegions = 1
        Me.gridRecipe.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridRecipe.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridRecipe.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridRecipe.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridRecipe.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridRecipe.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridRecipe.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Appearance4.BackColor = System.Drawing.Color.Khaki
        Appearance4.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.gridRecipe.DisplayLayout.Override.HeaderAppearance = Appearance4
        Me.gridRecipe.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.gridRecipe.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance5.BackColor = System.Drawing.Color.DarkOrange
        Me.gridRecipe.DisplayLayout.Override.SelectedRowAppearance = Appearance5
        Me.gridRecipe.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridRecipe.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridRecipe.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        Me.gridRecipe.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridRecipe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridRecipe.Name = "gridRecipe"
        Me.gridRecipe.TabIndex = 0
        Me.gridRecipe.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnUpdate
        ' The General and Preparation panes show these columns of the active recipe.
        Me.gridRecipe.DisplayLayout.Bands(0).Columns("Recipe_Cod").Hidden = True
        Me.gridRecipe.DisplayLayout.Bands(0).Columns("Comment").Hidden = True
        Me.gridRecipe.DisplayLayout.Bands(0).Columns("Source").Hidden = True
        Me.gridRecipe.DisplayLayout.Bands(0).Columns("Prep_Time").Hidden = True
        Me.gridRecipe.DisplayLayout.Bands(0).Columns("Cook_Time").Hidden = True
        Me.gridRecipe.DisplayLayout.Bands(0).Columns("Preparat").Hidden = True
        '
        'PanelGeneral
        '
        Me.PanelGeneral.BackColor = System.Drawing.Color.PapayaWhip
        Me.PanelGeneral.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblGeneralRecipeTxt, Me.lblGeneralRecipeVal, Me.lblGeneralCommentTxt, Me.lblGeneralCommentVal, Me.lblGeneralSourceTxt, Me.lblGeneralSourceVal, Me.lblGeneralPrepTimeTxt, Me.lblGeneralPrepTimeVal, Me.lblGeneralCookTimeTxt, Me.lblGeneralCookTimeVal, Me.lblGeneralRecipeGrpTxt, Me.lblGeneralRecipeGrpVal, Me.lblGeneralRecipeTypTxt, Me.lblGeneralRecipeTypVal})
        Me.PanelGeneral.Name = "PanelGeneral"
        Me.PanelGeneral.Size = New System.Drawing.Size(294, 436)
        Me.PanelGeneral.TabIndex = 0
        Me.lblGeneralRecipeTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeneralRecipeTxt.Location = New System.Drawing.Point(6, 8)
        Me.lblGeneralRecipeTxt.Name = "lblGeneralRecipeTxt"
        Me.lblGeneralRecipeTxt.Size = New System.Drawing.Size(76, 16)
        Me.lblGeneralRecipeTxt.Text = "Recipe:"
        Me.lblGeneralRecipeVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeneralRecipeVal.Location = New System.Drawing.Point(82, 8)
        Me.lblGeneralRecipeVal.Name = "lblGeneralRecipeVal"
        Me.lblGeneralRecipeVal.Size = New System.Drawing.Size(190, 32)
        Me.lblGeneralCommentTxt.Location = New System.Drawing.Point(6, 44)
        Me.lblGeneralCommentTxt.Name = "lblGeneralCommentTxt"
        Me.lblGeneralCommentTxt.Size = New System.Drawing.Size(76, 16)
        Me.lblGeneralCommentTxt.Text = "Comment:"
        Me.lblGeneralCommentVal.Location = New System.Drawing.Point(82, 44)
        Me.lblGeneralCommentVal.Name = "lblGeneralCommentVal"
        Me.lblGeneralCommentVal.Size = New System.Drawing.Size(190, 64)
        Me.lblGeneralSourceTxt.Location = New System.Drawing.Point(6, 112)
        Me.lblGeneralSourceTxt.Name = "lblGeneralSourceTxt"
        Me.lblGeneralSourceTxt.Size = New System.Drawing.Size(76, 16)
        Me.lblGeneralSourceTxt.Text = "Source:"
        Me.lblGeneralSourceVal.Location = New System.Drawing.Point(82, 112)
        Me.lblGeneralSourceVal.Name = "lblGeneralSourceVal"
        Me.lblGeneralSourceVal.Size = New System.Drawing.Size(190, 32)
        Me.lblGeneralPrepTimeTxt.Location = New System.Drawing.Point(6, 148)
        Me.lblGeneralPrepTimeTxt.Name = "lblGeneralPrepTimeTxt"
        Me.lblGeneralPrepTimeTxt.Size = New System.Drawing.Size(76, 16)
        Me.lblGeneralPrepTimeTxt.Text = "Prep Time:"
        Me.lblGeneralPrepTimeVal.Location = New System.Drawing.Point(82, 148)
        Me.lblGeneralPrepTimeVal.Name = "lblGeneralPrepTimeVal"
        Me.lblGeneralPrepTimeVal.Size = New System.Drawing.Size(190, 16)
        Me.lblGeneralCookTimeTxt.Location = New System.Drawing.Point(6, 168)
        Me.lblGeneralCookTimeTxt.Name = "lblGeneralCookTimeTxt"
        Me.lblGeneralCookTimeTxt.Size = New System.Drawing.Size(76, 16)
        Me.lblGeneralCookTimeTxt.Text = "Cook Time:"
        Me.lblGeneralCookTimeVal.Location = New System.Drawing.Point(82, 168)
        Me.lblGeneralCookTimeVal.Name = "lblGeneralCookTimeVal"
        Me.lblGeneralCookTimeVal.Size = New System.Drawing.Size(190, 16)
        Me.lblGeneralRecipeGrpTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeneralRecipeGrpTxt.Location = New System.Drawing.Point(6, 196)
        Me.lblGeneralRecipeGrpTxt.Name = "lblGeneralRecipeGrpTxt"
        Me.lblGeneralRecipeGrpTxt.Size = New System.Drawing.Size(130, 16)
        Me.lblGeneralRecipeGrpTxt.Text = "Recipe Group"
        Me.lblGeneralRecipeGrpVal.Location = New System.Drawing.Point(6, 214)
        Me.lblGeneralRecipeGrpVal.Name = "lblGeneralRecipeGrpVal"
        Me.lblGeneralRecipeGrpVal.Size = New System.Drawing.Size(130, 208)
        Me.lblGeneralRecipeTypTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeneralRecipeTypTxt.Location = New System.Drawing.Point(140, 196)
        Me.lblGeneralRecipeTypTxt.Name = "lblGeneralRecipeTypTxt"
        Me.lblGeneralRecipeTypTxt.Size = New System.Drawing.Size(132, 16)
        Me.lblGeneralRecipeTypTxt.Text = "Recipe Type"
        Me.lblGeneralRecipeTypVal.Location = New System.Drawing.Point(140, 214)
        Me.lblGeneralRecipeTypVal.Name = "lblGeneralRecipeTypVal"
        Me.lblGeneralRecipeTypVal.Size = New System.Drawing.Size(132, 208)
        '
        'PanelIngredients
        '
        Me.PanelIngredients.BackColor = System.Drawing.Color.PapayaWhip
        Me.PanelIngredients.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelIngredientsDetail, Me.PanelIngredientsScaling})
        Me.PanelIngredients.Name = "PanelIngredients"
        Me.PanelIngredients.Size = New System.Drawing.Size(294, 436)
        Me.PanelIngredients.TabIndex = 0
        Me.PanelIngredientsScaling.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblIngredients1, Me.lblIngredients2, Me.UMEIngredientsScale, Me.lblIngredients3, Me.btnIngredientScaleNow})
        Me.PanelIngredientsScaling.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelIngredientsScaling.Name = "PanelIngredientsScaling"
        Me.PanelIngredientsScaling.Size = New System.Drawing.Size(294, 56)
        Me.PanelIngredientsScaling.TabIndex = 0
        Me.lblIngredients1.Location = New System.Drawing.Point(6, 8)
        Me.lblIngredients1.Name = "lblIngredients1"
        Me.lblIngredients1.Size = New System.Drawing.Size(266, 16)
        Me.lblIngredients2.Location = New System.Drawing.Point(6, 32)
        Me.lblIngredients2.Name = "lblIngredients2"
        Me.lblIngredients2.Size = New System.Drawing.Size(96, 16)
        Appearance6.BackColor = System.Drawing.Color.LemonChiffon
        Me.UMEIngredientsScale.Appearance = Appearance6
        Me.UMEIngredientsScale.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Integer
        Me.UMEIngredientsScale.InputMask = "nnn"
        Me.UMEIngredientsScale.Location = New System.Drawing.Point(102, 29)
        Me.UMEIngredientsScale.MaxValue = CType(999, Short)
        Me.UMEIngredientsScale.MinValue = CType(1, Short)
        Me.UMEIngredientsScale.Name = "UMEIngredientsScale"
        Me.UMEIngredientsScale.Nullable = False
        Me.UMEIngredientsScale.Size = New System.Drawing.Size(40, 20)
        Me.UMEIngredientsScale.TabIndex = 0
        Me.lblIngredients3.Location = New System.Drawing.Point(146, 32)
        Me.lblIngredients3.Name = "lblIngredients3"
        Me.lblIngredients3.Size = New System.Drawing.Size(56, 16)
        Me.btnIngredientScaleNow.BackColor = System.Drawing.SystemColors.Control
        Me.btnIngredientScaleNow.Location = New System.Drawing.Point(206, 28)
        Me.btnIngredientScaleNow.Name = "btnIngredientScaleNow"
        Me.btnIngredientScaleNow.Size = New System.Drawing.Size(66, 22)
        Me.btnIngredientScaleNow.TabIndex = 1
        Me.btnIngredientScaleNow.Text = "Scale"
        Me.ToolTip1.SetToolTip(Me.btnIngredientScaleNow, "Show the Ingredients for this many Servings")
        Me.PanelIngredientsDetail.Controls.Add(Me.UTEIngredients)
        Me.PanelIngredientsDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelIngredientsDetail.Name = "PanelIngredientsDetail"
        Me.PanelIngredientsDetail.TabIndex = 1
        Me.UTEIngredients.BackColor = System.Drawing.Color.LemonChiffon
        Me.UTEIngredients.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UTEIngredients.Multiline = True
        Me.UTEIngredients.Name = "UTEIngredients"
        Me.UTEIngredients.ReadOnly = True
        Me.UTEIngredients.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.UTEIngredients.TabIndex = 0
        '
        'PanelNutritionFacts
        '
        Me.PanelNutritionFacts.AutoScroll = True
        Me.PanelNutritionFacts.BackColor = System.Drawing.Color.White
        Me.PanelNutritionFacts.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnNFDetails, Me.lblNF7PRule1, Me.lblNFAmountPerServing1, Me.lblNF1PRule1, Me.lblNFCaloriesTxt, Me.lblNFCaloriesVal, Me.lblNFCaloriesFromFatTxt, Me.lblNFCaloriesFromFatVal, Me.lblNF3PRule1, Me.lblNFDailyValue1, Me.lblNF1PRule2, Me.lblNFTotalFatTxt, Me.lblNFTotalFatVal, Me.lblNFTotalFatDVal, Me.lblNF1PRule3, Me.lblNFSaturatedFatTxt, Me.lblNFSaturatedFatVal, Me.lblNFSaturatedFatDVal, Me.lblNF1PRule4, Me.lblNFCholesterolTxt, Me.lblNFCholesterolVal, Me.lblNFCholesterolDVal, Me.lblNF1PRule5, Me.lblNFSodiumTxt, Me.lblNFSodiumVal, Me.lblNFSodiumDVal, Me.lblNF1PRule6, Me.lblNFPotassiumTxt, Me.lblNFPotassiumVal, Me.lblNFPotassiumDVal, Me.lblNF1PRule7, Me.lblNFTotalCarbohydrateTxt, Me.lblNFTotalCarbohydrateVal, Me.lblNFTotalCarbohydrateDVal, Me.lblNF1PRule8, Me.lblNFDietaryFiberTxt, Me.lblNFDietaryFiberVal, Me.lblNFDietaryFiberDVal, Me.lblNF1PRule9, Me.lblNFSugarsTxt, Me.lblNFSugarsVal, Me.lblNFSugarsDVal, Me.lblNF1PRule10, Me.lblNFProteinTxt, Me.lblNFProteinVal, Me.lblNFProteinDVal, Me.lblNF7PRule2, Me.lblNFAmountPerServing2, Me.lblNFDailyValue2, Me.lblNFDailyValue3, Me.lblNF1PRule19, Me.lblNFVitaminATxt, Me.lblNFVitaminADVal, Me.lblNFBullet1, Me.lblNFVitaminCTxt, Me.lblNFVitaminCDVal, Me.lblNF1PRule11, Me.lblNFCalciumTxt, Me.lblNFCalciumDVal, Me.lblNFBullet2, Me.lblNFIronTxt, Me.lblNFIronDVal, Me.lblNF1PRule12, Me.lblNFVitaminETxt, Me.lblNFVitaminEDVal, Me.lblNFBullet3, Me.lblNFThiaminTxt, Me.lblNFThiaminDval, Me.lblNF1PRule13, Me.lblNFRiboflavinTxt, Me.lblNFRiboflavinDVal, Me.lblNFBullet4, Me.lblNFNiacinTxt, Me.lblNFNiacinDVal, Me.lblNF1PRule14, Me.lblNFVitaminB6Txt, Me.lblNFVitaminB6DVal, Me.lblNFBullet5, Me.lblNFFolateTxt, Me.lblNFFolateDVal, Me.lblNF1PRule15, Me.lblNFVitaminB12Txt, Me.lblNFVitaminB12DVal, Me.lblNFBullet6, Me.lblNFPantothenicAcidTxt, Me.lblNFPantothenicAcidDVal, Me.lblNF1PRule16, Me.lblNFPhosphorusTxt, Me.lblNFPhosphorusDVal, Me.lblNFBullet7, Me.lblNFMagnesiumTxt, Me.lblNFMagnesiumDVal, Me.lblNF1PRule17, Me.lblNFZincTxt, Me.lblNFZincDVal, Me.lblNFBullet8, Me.lblNFCopperTxt, Me.lblNFCopperDVal, Me.lblNF1PRule20, Me.lblNFFootnote1, Me.lblNF1PRule21, Me.lblNFFootnote2, Me.lblNF1PRule18})
        Me.PanelNutritionFacts.Name = "PanelNutritionFacts"
        Me.PanelNutritionFacts.Size = New System.Drawing.Size(294, 436)
        Me.PanelNutritionFacts.TabIndex = 0
        Me.btnNFDetails.BackColor = System.Drawing.SystemColors.Control
        Me.btnNFDetails.Location = New System.Drawing.Point(4, 462)
        Me.btnNFDetails.Name = "btnNFDetails"
        Me.btnNFDetails.Size = New System.Drawing.Size(88, 23)
        Me.btnNFDetails.TabIndex = 0
        Me.btnNFDetails.Text = "Details..."
        Me.ToolTip1.SetToolTip(Me.btnNFDetails, "Nutrients and Daily Values of each Ingredient")
        Me.lblNF7PRule1.BackColor = System.Drawing.Color.Black
        Me.lblNF7PRule1.Location = New System.Drawing.Point(4, 8)
        Me.lblNF7PRule1.Name = "lblNF7PRule1"
        Me.lblNF7PRule1.Size = New System.Drawing.Size(272, 7)
        Me.lblNFAmountPerServing1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFAmountPerServing1.Location = New System.Drawing.Point(4, 18)
        Me.lblNFAmountPerServing1.Name = "lblNFAmountPerServing1"
        Me.lblNFAmountPerServing1.Size = New System.Drawing.Size(272, 14)
        Me.lblNFAmountPerServing1.Text = "Amount Per Serving"
        Me.lblNF1PRule1.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule1.Location = New System.Drawing.Point(4, 33)
        Me.lblNF1PRule1.Name = "lblNF1PRule1"
        Me.lblNF1PRule1.Size = New System.Drawing.Size(272, 1)
        Me.lblNFCaloriesTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFCaloriesTxt.Location = New System.Drawing.Point(4, 36)
        Me.lblNFCaloriesTxt.Name = "lblNFCaloriesTxt"
        Me.lblNFCaloriesTxt.Size = New System.Drawing.Size(56, 14)
        Me.lblNFCaloriesTxt.Text = "Calories"
        Me.lblNFCaloriesVal.Location = New System.Drawing.Point(60, 36)
        Me.lblNFCaloriesVal.Name = "lblNFCaloriesVal"
        Me.lblNFCaloriesVal.Size = New System.Drawing.Size(52, 14)
        Me.lblNFCaloriesFromFatTxt.Location = New System.Drawing.Point(112, 36)
        Me.lblNFCaloriesFromFatTxt.Name = "lblNFCaloriesFromFatTxt"
        Me.lblNFCaloriesFromFatTxt.Size = New System.Drawing.Size(108, 14)
        Me.lblNFCaloriesFromFatTxt.Text = "Calories from Fat"
        Me.lblNFCaloriesFromFatTxt.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFCaloriesFromFatVal.Location = New System.Drawing.Point(220, 36)
        Me.lblNFCaloriesFromFatVal.Name = "lblNFCaloriesFromFatVal"
        Me.lblNFCaloriesFromFatVal.Size = New System.Drawing.Size(56, 14)
        Me.lblNFCaloriesFromFatVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF3PRule1.BackColor = System.Drawing.Color.Black
        Me.lblNF3PRule1.Location = New System.Drawing.Point(4, 52)
        Me.lblNF3PRule1.Name = "lblNF3PRule1"
        Me.lblNF3PRule1.Size = New System.Drawing.Size(272, 3)
        Me.lblNFDailyValue1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFDailyValue1.Location = New System.Drawing.Point(4, 57)
        Me.lblNFDailyValue1.Name = "lblNFDailyValue1"
        Me.lblNFDailyValue1.Size = New System.Drawing.Size(272, 14)
        Me.lblNFDailyValue1.Text = "% Daily Value*"
        Me.lblNFDailyValue1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule2.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule2.Location = New System.Drawing.Point(4, 72)
        Me.lblNF1PRule2.Name = "lblNF1PRule2"
        Me.lblNF1PRule2.Size = New System.Drawing.Size(272, 1)
        Me.lblNFTotalFatTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFTotalFatTxt.Location = New System.Drawing.Point(4, 75)
        Me.lblNFTotalFatTxt.Name = "lblNFTotalFatTxt"
        Me.lblNFTotalFatTxt.Size = New System.Drawing.Size(128, 14)
        Me.lblNFTotalFatTxt.Text = "Total Fat"
        Me.lblNFTotalFatVal.Location = New System.Drawing.Point(132, 75)
        Me.lblNFTotalFatVal.Name = "lblNFTotalFatVal"
        Me.lblNFTotalFatVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFTotalFatDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFTotalFatDVal.Location = New System.Drawing.Point(212, 75)
        Me.lblNFTotalFatDVal.Name = "lblNFTotalFatDVal"
        Me.lblNFTotalFatDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFTotalFatDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule3.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule3.Location = New System.Drawing.Point(4, 90)
        Me.lblNF1PRule3.Name = "lblNF1PRule3"
        Me.lblNF1PRule3.Size = New System.Drawing.Size(272, 1)
        Me.lblNFSaturatedFatTxt.Location = New System.Drawing.Point(16, 93)
        Me.lblNFSaturatedFatTxt.Name = "lblNFSaturatedFatTxt"
        Me.lblNFSaturatedFatTxt.Size = New System.Drawing.Size(116, 14)
        Me.lblNFSaturatedFatTxt.Text = "Saturated Fat"
        Me.lblNFSaturatedFatVal.Location = New System.Drawing.Point(132, 93)
        Me.lblNFSaturatedFatVal.Name = "lblNFSaturatedFatVal"
        Me.lblNFSaturatedFatVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFSaturatedFatDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFSaturatedFatDVal.Location = New System.Drawing.Point(212, 93)
        Me.lblNFSaturatedFatDVal.Name = "lblNFSaturatedFatDVal"
        Me.lblNFSaturatedFatDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFSaturatedFatDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule4.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule4.Location = New System.Drawing.Point(16, 108)
        Me.lblNF1PRule4.Name = "lblNF1PRule4"
        Me.lblNF1PRule4.Size = New System.Drawing.Size(260, 1)
        Me.lblNFCholesterolTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFCholesterolTxt.Location = New System.Drawing.Point(4, 111)
        Me.lblNFCholesterolTxt.Name = "lblNFCholesterolTxt"
        Me.lblNFCholesterolTxt.Size = New System.Drawing.Size(128, 14)
        Me.lblNFCholesterolTxt.Text = "Cholesterol"
        Me.lblNFCholesterolVal.Location = New System.Drawing.Point(132, 111)
        Me.lblNFCholesterolVal.Name = "lblNFCholesterolVal"
        Me.lblNFCholesterolVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFCholesterolDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFCholesterolDVal.Location = New System.Drawing.Point(212, 111)
        Me.lblNFCholesterolDVal.Name = "lblNFCholesterolDVal"
        Me.lblNFCholesterolDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFCholesterolDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule5.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule5.Location = New System.Drawing.Point(4, 126)
        Me.lblNF1PRule5.Name = "lblNF1PRule5"
        Me.lblNF1PRule5.Size = New System.Drawing.Size(272, 1)
        Me.lblNFSodiumTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFSodiumTxt.Location = New System.Drawing.Point(4, 129)
        Me.lblNFSodiumTxt.Name = "lblNFSodiumTxt"
        Me.lblNFSodiumTxt.Size = New System.Drawing.Size(128, 14)
        Me.lblNFSodiumTxt.Text = "Sodium"
        Me.lblNFSodiumVal.Location = New System.Drawing.Point(132, 129)
        Me.lblNFSodiumVal.Name = "lblNFSodiumVal"
        Me.lblNFSodiumVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFSodiumDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFSodiumDVal.Location = New System.Drawing.Point(212, 129)
        Me.lblNFSodiumDVal.Name = "lblNFSodiumDVal"
        Me.lblNFSodiumDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFSodiumDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule6.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule6.Location = New System.Drawing.Point(4, 144)
        Me.lblNF1PRule6.Name = "lblNF1PRule6"
        Me.lblNF1PRule6.Size = New System.Drawing.Size(272, 1)
        Me.lblNFPotassiumTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFPotassiumTxt.Location = New System.Drawing.Point(4, 147)
        Me.lblNFPotassiumTxt.Name = "lblNFPotassiumTxt"
        Me.lblNFPotassiumTxt.Size = New System.Drawing.Size(128, 14)
        Me.lblNFPotassiumTxt.Text = "Potassium"
        Me.lblNFPotassiumVal.Location = New System.Drawing.Point(132, 147)
        Me.lblNFPotassiumVal.Name = "lblNFPotassiumVal"
        Me.lblNFPotassiumVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFPotassiumDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFPotassiumDVal.Location = New System.Drawing.Point(212, 147)
        Me.lblNFPotassiumDVal.Name = "lblNFPotassiumDVal"
        Me.lblNFPotassiumDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFPotassiumDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule7.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule7.Location = New System.Drawing.Point(4, 162)
        Me.lblNF1PRule7.Name = "lblNF1PRule7"
        Me.lblNF1PRule7.Size = New System.Drawing.Size(272, 1)
        Me.lblNFTotalCarbohydrateTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFTotalCarbohydrateTxt.Location = New System.Drawing.Point(4, 165)
        Me.lblNFTotalCarbohydrateTxt.Name = "lblNFTotalCarbohydrateTxt"
        Me.lblNFTotalCarbohydrateTxt.Size = New System.Drawing.Size(128, 14)
        Me.lblNFTotalCarbohydrateTxt.Text = "Total Carbohydrate"
        Me.lblNFTotalCarbohydrateVal.Location = New System.Drawing.Point(132, 165)
        Me.lblNFTotalCarbohydrateVal.Name = "lblNFTotalCarbohydrateVal"
        Me.lblNFTotalCarbohydrateVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFTotalCarbohydrateDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFTotalCarbohydrateDVal.Location = New System.Drawing.Point(212, 165)
        Me.lblNFTotalCarbohydrateDVal.Name = "lblNFTotalCarbohydrateDVal"
        Me.lblNFTotalCarbohydrateDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFTotalCarbohydrateDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule8.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule8.Location = New System.Drawing.Point(4, 180)
        Me.lblNF1PRule8.Name = "lblNF1PRule8"
        Me.lblNF1PRule8.Size = New System.Drawing.Size(272, 1)
        Me.lblNFDietaryFiberTxt.Location = New System.Drawing.Point(16, 183)
        Me.lblNFDietaryFiberTxt.Name = "lblNFDietaryFiberTxt"
        Me.lblNFDietaryFiberTxt.Size = New System.Drawing.Size(116, 14)
        Me.lblNFDietaryFiberTxt.Text = "Dietary Fiber"
        Me.lblNFDietaryFiberVal.Location = New System.Drawing.Point(132, 183)
        Me.lblNFDietaryFiberVal.Name = "lblNFDietaryFiberVal"
        Me.lblNFDietaryFiberVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFDietaryFiberDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFDietaryFiberDVal.Location = New System.Drawing.Point(212, 183)
        Me.lblNFDietaryFiberDVal.Name = "lblNFDietaryFiberDVal"
        Me.lblNFDietaryFiberDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFDietaryFiberDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule9.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule9.Location = New System.Drawing.Point(16, 198)
        Me.lblNF1PRule9.Name = "lblNF1PRule9"
        Me.lblNF1PRule9.Size = New System.Drawing.Size(260, 1)
        Me.lblNFSugarsTxt.Location = New System.Drawing.Point(16, 201)
        Me.lblNFSugarsTxt.Name = "lblNFSugarsTxt"
        Me.lblNFSugarsTxt.Size = New System.Drawing.Size(116, 14)
        Me.lblNFSugarsTxt.Text = "Sugars"
        Me.lblNFSugarsVal.Location = New System.Drawing.Point(132, 201)
        Me.lblNFSugarsVal.Name = "lblNFSugarsVal"
        Me.lblNFSugarsVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFSugarsDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFSugarsDVal.Location = New System.Drawing.Point(212, 201)
        Me.lblNFSugarsDVal.Name = "lblNFSugarsDVal"
        Me.lblNFSugarsDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFSugarsDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule10.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule10.Location = New System.Drawing.Point(16, 216)
        Me.lblNF1PRule10.Name = "lblNF1PRule10"
        Me.lblNF1PRule10.Size = New System.Drawing.Size(260, 1)
        Me.lblNFProteinTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFProteinTxt.Location = New System.Drawing.Point(4, 219)
        Me.lblNFProteinTxt.Name = "lblNFProteinTxt"
        Me.lblNFProteinTxt.Size = New System.Drawing.Size(128, 14)
        Me.lblNFProteinTxt.Text = "Protein"
        Me.lblNFProteinVal.Location = New System.Drawing.Point(132, 219)
        Me.lblNFProteinVal.Name = "lblNFProteinVal"
        Me.lblNFProteinVal.Size = New System.Drawing.Size(80, 14)
        Me.lblNFProteinDVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFProteinDVal.Location = New System.Drawing.Point(212, 219)
        Me.lblNFProteinDVal.Name = "lblNFProteinDVal"
        Me.lblNFProteinDVal.Size = New System.Drawing.Size(64, 14)
        Me.lblNFProteinDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF7PRule2.BackColor = System.Drawing.Color.Black
        Me.lblNF7PRule2.Location = New System.Drawing.Point(4, 235)
        Me.lblNF7PRule2.Name = "lblNF7PRule2"
        Me.lblNF7PRule2.Size = New System.Drawing.Size(272, 7)
        Me.lblNFAmountPerServing2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFAmountPerServing2.Location = New System.Drawing.Point(4, 245)
        Me.lblNFAmountPerServing2.Name = "lblNFAmountPerServing2"
        Me.lblNFAmountPerServing2.Size = New System.Drawing.Size(80, 14)
        Me.lblNFAmountPerServing2.Text = "Vitamins"
        Me.lblNFDailyValue2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFDailyValue2.Location = New System.Drawing.Point(84, 245)
        Me.lblNFDailyValue2.Name = "lblNFDailyValue2"
        Me.lblNFDailyValue2.Size = New System.Drawing.Size(40, 14)
        Me.lblNFDailyValue2.Text = "%DV*"
        Me.lblNFDailyValue2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFDailyValue3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFDailyValue3.Location = New System.Drawing.Point(232, 245)
        Me.lblNFDailyValue3.Name = "lblNFDailyValue3"
        Me.lblNFDailyValue3.Size = New System.Drawing.Size(44, 14)
        Me.lblNFDailyValue3.Text = "%DV*"
        Me.lblNFDailyValue3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule19.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule19.Location = New System.Drawing.Point(4, 260)
        Me.lblNF1PRule19.Name = "lblNF1PRule19"
        Me.lblNF1PRule19.Size = New System.Drawing.Size(272, 1)
        Me.lblNFVitaminATxt.Location = New System.Drawing.Point(4, 263)
        Me.lblNFVitaminATxt.Name = "lblNFVitaminATxt"
        Me.lblNFVitaminATxt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFVitaminATxt.Text = "Vitamin A"
        Me.lblNFVitaminADVal.Location = New System.Drawing.Point(84, 263)
        Me.lblNFVitaminADVal.Name = "lblNFVitaminADVal"
        Me.lblNFVitaminADVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFVitaminADVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet1.Location = New System.Drawing.Point(124, 263)
        Me.lblNFBullet1.Name = "lblNFBullet1"
        Me.lblNFBullet1.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet1.Text = "•"
        Me.lblNFVitaminCTxt.Location = New System.Drawing.Point(136, 263)
        Me.lblNFVitaminCTxt.Name = "lblNFVitaminCTxt"
        Me.lblNFVitaminCTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFVitaminCTxt.Text = "Vitamin C"
        Me.lblNFVitaminCDVal.Location = New System.Drawing.Point(232, 263)
        Me.lblNFVitaminCDVal.Name = "lblNFVitaminCDVal"
        Me.lblNFVitaminCDVal.Size = New System.Drawing.Size(44, 14)
        Me.lblNFVitaminCDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule11.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule11.Location = New System.Drawing.Point(4, 278)
        Me.lblNF1PRule11.Name = "lblNF1PRule11"
        Me.lblNF1PRule11.Size = New System.Drawing.Size(272, 1)
        Me.lblNFCalciumTxt.Location = New System.Drawing.Point(4, 281)
        Me.lblNFCalciumTxt.Name = "lblNFCalciumTxt"
        Me.lblNFCalciumTxt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFCalciumTxt.Text = "Calcium"
        Me.lblNFCalciumDVal.Location = New System.Drawing.Point(84, 281)
        Me.lblNFCalciumDVal.Name = "lblNFCalciumDVal"
        Me.lblNFCalciumDVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFCalciumDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet2.Location = New System.Drawing.Point(124, 281)
        Me.lblNFBullet2.Name = "lblNFBullet2"
        Me.lblNFBullet2.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet2.Text = "•"
        Me.lblNFIronTxt.Location = New System.Drawing.Point(136, 281)
        Me.lblNFIronTxt.Name = "lblNFIronTxt"
        Me.lblNFIronTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFIronTxt.Text = "Iron"
        Me.lblNFIronDVal.Location = New System.Drawing.Point(232, 281)
        Me.lblNFIronDVal.Name = "lblNFIronDVal"
        Me.lblNFIronDVal.Size = New System.Drawing.Size(44, 14)
        Me.lblNFIronDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule12.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule12.Location = New System.Drawing.Point(4, 296)
        Me.lblNF1PRule12.Name = "lblNF1PRule12"
        Me.lblNF1PRule12.Size = New System.Drawing.Size(272, 1)
        Me.lblNFVitaminETxt.Location = New System.Drawing.Point(4, 299)
        Me.lblNFVitaminETxt.Name = "lblNFVitaminETxt"
        Me.lblNFVitaminETxt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFVitaminETxt.Text = "Vitamin E"
        Me.lblNFVitaminEDVal.Location = New System.Drawing.Point(84, 299)
        Me.lblNFVitaminEDVal.Name = "lblNFVitaminEDVal"
        Me.lblNFVitaminEDVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFVitaminEDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet3.Location = New System.Drawing.Point(124, 299)
        Me.lblNFBullet3.Name = "lblNFBullet3"
        Me.lblNFBullet3.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet3.Text = "•"
        Me.lblNFThiaminTxt.Location = New System.Drawing.Point(136, 299)
        Me.lblNFThiaminTxt.Name = "lblNFThiaminTxt"
        Me.lblNFThiaminTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFThiaminTxt.Text = "Thiamin"
        Me.lblNFThiaminDval.Location = New System.Drawing.Point(232, 299)
        Me.lblNFThiaminDval.Name = "lblNFThiaminDval"
        Me.lblNFThiaminDval.Size = New System.Drawing.Size(44, 14)
        Me.lblNFThiaminDval.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule13.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule13.Location = New System.Drawing.Point(4, 314)
        Me.lblNF1PRule13.Name = "lblNF1PRule13"
        Me.lblNF1PRule13.Size = New System.Drawing.Size(272, 1)
        Me.lblNFRiboflavinTxt.Location = New System.Drawing.Point(4, 317)
        Me.lblNFRiboflavinTxt.Name = "lblNFRiboflavinTxt"
        Me.lblNFRiboflavinTxt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFRiboflavinTxt.Text = "Riboflavin"
        Me.lblNFRiboflavinDVal.Location = New System.Drawing.Point(84, 317)
        Me.lblNFRiboflavinDVal.Name = "lblNFRiboflavinDVal"
        Me.lblNFRiboflavinDVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFRiboflavinDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet4.Location = New System.Drawing.Point(124, 317)
        Me.lblNFBullet4.Name = "lblNFBullet4"
        Me.lblNFBullet4.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet4.Text = "•"
        Me.lblNFNiacinTxt.Location = New System.Drawing.Point(136, 317)
        Me.lblNFNiacinTxt.Name = "lblNFNiacinTxt"
        Me.lblNFNiacinTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFNiacinTxt.Text = "Niacin"
        Me.lblNFNiacinDVal.Location = New System.Drawing.Point(232, 317)
        Me.lblNFNiacinDVal.Name = "lblNFNiacinDVal"
        Me.lblNFNiacinDVal.Size = New System.Drawing.Size(44, 14)
        Me.lblNFNiacinDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule14.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule14.Location = New System.Drawing.Point(4, 332)
        Me.lblNF1PRule14.Name = "lblNF1PRule14"
        Me.lblNF1PRule14.Size = New System.Drawing.Size(272, 1)
        Me.lblNFVitaminB6Txt.Location = New System.Drawing.Point(4, 335)
        Me.lblNFVitaminB6Txt.Name = "lblNFVitaminB6Txt"
        Me.lblNFVitaminB6Txt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFVitaminB6Txt.Text = "Vitamin B6"
        Me.lblNFVitaminB6DVal.Location = New System.Drawing.Point(84, 335)
        Me.lblNFVitaminB6DVal.Name = "lblNFVitaminB6DVal"
        Me.lblNFVitaminB6DVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFVitaminB6DVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet5.Location = New System.Drawing.Point(124, 335)
        Me.lblNFBullet5.Name = "lblNFBullet5"
        Me.lblNFBullet5.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet5.Text = "•"
        Me.lblNFFolateTxt.Location = New System.Drawing.Point(136, 335)
        Me.lblNFFolateTxt.Name = "lblNFFolateTxt"
        Me.lblNFFolateTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFFolateTxt.Text = "Folate"
        Me.lblNFFolateDVal.Location = New System.Drawing.Point(232, 335)
        Me.lblNFFolateDVal.Name = "lblNFFolateDVal"
        Me.lblNFFolateDVal.Size = New System.Drawing.Size(44, 14)
        Me.lblNFFolateDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule15.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule15.Location = New System.Drawing.Point(4, 350)
        Me.lblNF1PRule15.Name = "lblNF1PRule15"
        Me.lblNF1PRule15.Size = New System.Drawing.Size(272, 1)
        Me.lblNFVitaminB12Txt.Location = New System.Drawing.Point(4, 353)
        Me.lblNFVitaminB12Txt.Name = "lblNFVitaminB12Txt"
        Me.lblNFVitaminB12Txt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFVitaminB12Txt.Text = "Vitamin B12"
        Me.lblNFVitaminB12DVal.Location = New System.Drawing.Point(84, 353)
        Me.lblNFVitaminB12DVal.Name = "lblNFVitaminB12DVal"
        Me.lblNFVitaminB12DVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFVitaminB12DVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet6.Location = New System.Drawing.Point(124, 353)
        Me.lblNFBullet6.Name = "lblNFBullet6"
        Me.lblNFBullet6.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet6.Text = "•"
        Me.lblNFPantothenicAcidTxt.Location = New System.Drawing.Point(136, 353)
        Me.lblNFPantothenicAcidTxt.Name = "lblNFPantothenicAcidTxt"
        Me.lblNFPantothenicAcidTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFPantothenicAcidTxt.Text = "Pantothenic Acid"
        Me.lblNFPantothenicAcidDVal.Location = New System.Drawing.Point(232, 353)
        Me.lblNFPantothenicAcidDVal.Name = "lblNFPantothenicAcidDVal"
        Me.lblNFPantothenicAcidDVal.Size = New System.Drawing.Size(44, 14)
        Me.lblNFPantothenicAcidDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule16.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule16.Location = New System.Drawing.Point(4, 368)
        Me.lblNF1PRule16.Name = "lblNF1PRule16"
        Me.lblNF1PRule16.Size = New System.Drawing.Size(272, 1)
        Me.lblNFPhosphorusTxt.Location = New System.Drawing.Point(4, 371)
        Me.lblNFPhosphorusTxt.Name = "lblNFPhosphorusTxt"
        Me.lblNFPhosphorusTxt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFPhosphorusTxt.Text = "Phosphorus"
        Me.lblNFPhosphorusDVal.Location = New System.Drawing.Point(84, 371)
        Me.lblNFPhosphorusDVal.Name = "lblNFPhosphorusDVal"
        Me.lblNFPhosphorusDVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFPhosphorusDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet7.Location = New System.Drawing.Point(124, 371)
        Me.lblNFBullet7.Name = "lblNFBullet7"
        Me.lblNFBullet7.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet7.Text = "•"
        Me.lblNFMagnesiumTxt.Location = New System.Drawing.Point(136, 371)
        Me.lblNFMagnesiumTxt.Name = "lblNFMagnesiumTxt"
        Me.lblNFMagnesiumTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFMagnesiumTxt.Text = "Magnesium"
        Me.lblNFMagnesiumDVal.Location = New System.Drawing.Point(232, 371)
        Me.lblNFMagnesiumDVal.Name = "lblNFMagnesiumDVal"
        Me.lblNFMagnesiumDVal.Size = New System.Drawing.Size(44, 14)
        Me.lblNFMagnesiumDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule17.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule17.Location = New System.Drawing.Point(4, 386)
        Me.lblNF1PRule17.Name = "lblNF1PRule17"
        Me.lblNF1PRule17.Size = New System.Drawing.Size(272, 1)
        Me.lblNFZincTxt.Location = New System.Drawing.Point(4, 389)
        Me.lblNFZincTxt.Name = "lblNFZincTxt"
        Me.lblNFZincTxt.Size = New System.Drawing.Size(80, 14)
        Me.lblNFZincTxt.Text = "Zinc"
        Me.lblNFZincDVal.Location = New System.Drawing.Point(84, 389)
        Me.lblNFZincDVal.Name = "lblNFZincDVal"
        Me.lblNFZincDVal.Size = New System.Drawing.Size(40, 14)
        Me.lblNFZincDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNFBullet8.Location = New System.Drawing.Point(124, 389)
        Me.lblNFBullet8.Name = "lblNFBullet8"
        Me.lblNFBullet8.Size = New System.Drawing.Size(12, 14)
        Me.lblNFBullet8.Text = "•"
        Me.lblNFCopperTxt.Location = New System.Drawing.Point(136, 389)
        Me.lblNFCopperTxt.Name = "lblNFCopperTxt"
        Me.lblNFCopperTxt.Size = New System.Drawing.Size(96, 14)
        Me.lblNFCopperTxt.Text = "Copper"
        Me.lblNFCopperDVal.Location = New System.Drawing.Point(232, 389)
        Me.lblNFCopperDVal.Name = "lblNFCopperDVal"
        Me.lblNFCopperDVal.Size = New System.Drawing.Size(44, 14)
        Me.lblNFCopperDVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblNF1PRule20.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule20.Location = New System.Drawing.Point(4, 404)
        Me.lblNF1PRule20.Name = "lblNF1PRule20"
        Me.lblNF1PRule20.Size = New System.Drawing.Size(272, 1)
        Me.lblNFFootnote1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFFootnote1.Location = New System.Drawing.Point(4, 409)
        Me.lblNFFootnote1.Name = "lblNFFootnote1"
        Me.lblNFFootnote1.Size = New System.Drawing.Size(272, 16)
        Me.lblNFFootnote1.Text = "* Percent Daily Values are based on a 2,000 calorie diet."
        Me.lblNF1PRule21.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule21.Location = New System.Drawing.Point(4, 425)
        Me.lblNF1PRule21.Name = "lblNF1PRule21"
        Me.lblNF1PRule21.Size = New System.Drawing.Size(272, 1)
        Me.lblNFFootnote2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNFFootnote2.Location = New System.Drawing.Point(4, 428)
        Me.lblNFFootnote2.Name = "lblNFFootnote2"
        Me.lblNFFootnote2.Size = New System.Drawing.Size(272, 24)
        Me.lblNFFootnote2.Text = "** Not every ingredient is linked to the nutrient database, so the value is too low."
        Me.lblNF1PRule18.BackColor = System.Drawing.Color.Black
        Me.lblNF1PRule18.Location = New System.Drawing.Point(4, 454)
        Me.lblNF1PRule18.Name = "lblNF1PRule18"
        Me.lblNF1PRule18.Size = New System.Drawing.Size(272, 1)
        '
        'PanelPreparation
        '
        Me.PanelPreparation.Controls.Add(Me.UTEPreparation)
        Me.PanelPreparation.Name = "PanelPreparation"
        Me.PanelPreparation.Size = New System.Drawing.Size(294, 436)
        Me.PanelPreparation.TabIndex = 0
        Me.UTEPreparation.BackColor = System.Drawing.Color.LemonChiffon
        Me.UTEPreparation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UTEPreparation.Multiline = True
        Me.UTEPreparation.Name = "UTEPreparation"
        Me.UTEPreparation.ReadOnly = True
        Me.UTEPreparation.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.UTEPreparation.TabIndex = 0
        '
        'UltraDockManager1
        '
        Appearance7.BackColor = System.Drawing.Color.PapayaWhip
        Me.UltraDockManager1.DefaultGroupSettings.TabAreaAppearance = Appearance7
        Me.UltraDockManager1.DefaultGroupSettings.TabLocation = Infragistics.Win.UltraWinDock.Location.Bottom
        Me.UltraDockManager1.DefaultGroupSettings.TabStyle = Infragistics.Win.UltraWinTabs.TabStyle.Office2003
        Appearance8.BackColor = System.Drawing.Color.DarkOrange
        Me.UltraDockManager1.DefaultPaneSettings.ActiveTabAppearance = Appearance8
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
        Appearance9.BackColor = System.Drawing.Color.PapayaWhip
        Me.UltraDockManager1.DefaultPaneSettings.Appearance = Appearance9
        Me.UltraDockManager1.DefaultPaneSettings.BorderStylePane = Infragistics.Win.UIElementBorderStyle.OfficeStyle
        Me.UltraDockManager1.DefaultPaneSettings.DoubleClickAction = Infragistics.Win.UltraWinDock.PaneDoubleClickAction.None
        Appearance10.BackColor = System.Drawing.Color.DarkOrange
        Me.UltraDockManager1.DefaultPaneSettings.HotTrackingTabAppearance = Appearance10
        Me.UltraDockManager1.DefaultPaneSettings.ShowCaption = Infragistics.Win.DefaultableBoolean.[False]
        Appearance11.BackColor = System.Drawing.Color.Moccasin
        Me.UltraDockManager1.DefaultPaneSettings.TabAppearance = Appearance11
        DockableControlPane1.Control = Me.PanelRecipeType
        DockableControlPane1.Size = New System.Drawing.Size(196, 460)
        DockableControlPane1.Text = "Recipe Groups and Types"
        DockAreaPane1.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1})
        DockAreaPane1.Size = New System.Drawing.Size(196, 460)
        DockAreaPane2.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockableControlPane2.Control = Me.PanelGeneral
        DockableControlPane2.Size = New System.Drawing.Size(294, 436)
        DockableControlPane2.Text = "General"
        DockableControlPane3.Control = Me.PanelIngredients
        DockableControlPane3.Size = New System.Drawing.Size(294, 436)
        DockableControlPane3.Text = "Ingredients"
        DockableControlPane4.Control = Me.PanelNutritionFacts
        DockableControlPane4.Size = New System.Drawing.Size(294, 436)
        DockableControlPane4.Text = "Nutrition Facts"
        DockableControlPane5.Control = Me.PanelPreparation
        DockableControlPane5.Size = New System.Drawing.Size(294, 436)
        DockableControlPane5.Text = "Preparation"
        DockAreaPane2.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane2, DockableControlPane3, DockableControlPane4, DockableControlPane5})
        DockAreaPane2.Size = New System.Drawing.Size(296, 460)
        Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane1, DockAreaPane2})
        Me.UltraDockManager1.HostControl = Me
        '
        'docking controls
        '
        Me._FormMainUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._FormMainUnpinnedTabAreaLeft.Name = "_FormMainUnpinnedTabAreaLeft"
        Me._FormMainUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
        Me._FormMainUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._FormMainUnpinnedTabAreaRight.Name = "_FormMainUnpinnedTabAreaRight"
        Me._FormMainUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
        Me._FormMainUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._FormMainUnpinnedTabAreaTop.Name = "_FormMainUnpinnedTabAreaTop"
        Me._FormMainUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
        Me._FormMainUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._FormMainUnpinnedTabAreaBottom.Name = "_FormMainUnpinnedTabAreaBottom"
        Me._FormMainUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
        Me._FormMainAutoHideControl.Name = "_FormMainAutoHideControl"
        Me._FormMainAutoHideControl.Owner = Me.UltraDockManager1
        Me.WindowDockingArea1.Controls.Add(Me.DockableWindow1)
        Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Left
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me.WindowDockingArea1.Owner = Me.UltraDockManager1
        Me.WindowDockingArea1.Size = New System.Drawing.Size(200, 460)
        Me.DockableWindow1.Controls.Add(Me.PanelRecipeType)
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Owner = Me.UltraDockManager1
        Me.WindowDockingArea2.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockableWindow3, Me.DockableWindow5, Me.DockableWindow6, Me.DockableWindow7})
        Me.WindowDockingArea2.Dock = System.Windows.Forms.DockStyle.Right
        Me.WindowDockingArea2.Name = "WindowDockingArea2"
        Me.WindowDockingArea2.Owner = Me.UltraDockManager1
        Me.WindowDockingArea2.Size = New System.Drawing.Size(300, 460)
        Me.DockableWindow3.Controls.Add(Me.PanelGeneral)
        Me.DockableWindow3.Name = "DockableWindow3"
        Me.DockableWindow3.Owner = Me.UltraDockManager1
        Me.DockableWindow5.Controls.Add(Me.PanelIngredients)
        Me.DockableWindow5.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow5.Name = "DockableWindow5"
        Me.DockableWindow5.Owner = Me.UltraDockManager1
        Me.DockableWindow6.Controls.Add(Me.PanelNutritionFacts)
        Me.DockableWindow6.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow6.Name = "DockableWindow6"
        Me.DockableWindow6.Owner = Me.UltraDockManager1
        Me.DockableWindow7.Controls.Add(Me.PanelPreparation)
        Me.DockableWindow7.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow7.Name = "DockableWindow7"
        Me.DockableWindow7.Owner = Me.UltraDockManager1
        '
        'FormMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(742, 535)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelRecipe, Me._FormMainAutoHideControl, Me.WindowDockingArea1, Me.WindowDockingArea2, Me._FormMainUnpinnedTabAreaTop, Me._FormMainUnpinnedTabAreaBottom, Me._FormMainUnpinnedTabAreaLeft, Me._FormMainUnpinnedTabAreaRight, Me.UltraStatusBar1, Me._FormMain_Toolbars_Dock_Area_Left, Me._FormMain_Toolbars_Dock_Area_Right, Me._FormMain_Toolbars_Dock_Area_Bottom, Me._FormMain_Toolbars_Dock_Area_Top})
        Me.Name = "FormMain"
        Me.Text = "Recipe CyveBex"
        Me.PanelRecipeType.ResumeLayout(False)
        CType(Me.TreeRecipeType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRecipe.ResumeLayout(False)
        CType(Me.gridRecipe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelGeneral.ResumeLayout(False)
        Me.PanelIngredients.ResumeLayout(False)
        Me.PanelIngredientsScaling.ResumeLayout(False)
        Me.PanelIngredientsDetail.ResumeLayout(False)
        Me.PanelNutritionFacts.ResumeLayout(False)
        Me.PanelPreparation.ResumeLayout(False)
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WindowDockingArea1.ResumeLayout(False)
        Me.DockableWindow1.ResumeLayout(False)
        Me.WindowDockingArea2.ResumeLayout(False)
        Me.DockableWindow3.ResumeLayout(False)
        Me.DockableWindow5.ResumeLayout(False)
        Me.DockableWindow6.ResumeLayout(False)
        Me.DockableWindow7.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
