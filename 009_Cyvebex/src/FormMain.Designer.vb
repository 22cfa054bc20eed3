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
        ' The visual part goes here, written with the control suite: create the toolbars, tree, grid,
        ' panels and labels, docking, status bar, ToolTip1 and ImageListRec. ReSize1 stays unset.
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
        ' The visual part goes on here: set up those controls and the form itself.

    End Sub

End Class
