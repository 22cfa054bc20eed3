Partial Public Class dsRecipe
    Inherits Global.System.Data.DataSet
    
    Public Delegate Sub RecipeRowChangeEventHandler(ByVal sender As Object, ByVal e As RecipeRowChangeEvent)
    
    Public Delegate Sub IngredientRowChangeEventHandler(ByVal sender As Object, ByVal e As IngredientRowChangeEvent)
    
    Public Delegate Sub IngredientFoodRowChangeEventHandler(ByVal sender As Object, ByVal e As IngredientFoodRowChangeEvent)
    
    Partial Public Class RecipeRow
        Inherits Global.System.Data.DataRow
        
        Private tableRecipe As RecipeDataTable
        
        Public Sub SetEnerg_Kcal_ANull()
            Me(Me.tableRecipe.Energ_Kcal_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFA_MonoNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.FA_MonoColumn)
        End Function
        
        Public Sub SetFA_MonoNull()
            Me(Me.tableRecipe.FA_MonoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFA_Mono_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.FA_Mono_AColumn)
        End Function
        
        Public Sub SetFA_Mono_ANull()
            Me(Me.tableRecipe.FA_Mono_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFA_PolyNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.FA_PolyColumn)
        End Function
        
        Public Sub SetFA_PolyNull()
            Me(Me.tableRecipe.FA_PolyColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFA_Poly_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.FA_Poly_AColumn)
        End Function
        
        Public Sub SetFA_Poly_ANull()
            Me(Me.tableRecipe.FA_Poly_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFA_SatNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.FA_SatColumn)
        End Function
        
        Public Sub SetFA_SatNull()
            Me(Me.tableRecipe.FA_SatColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFA_Sat_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.FA_Sat_AColumn)
        End Function
        
        Public Sub SetFA_Sat_ANull()
            Me(Me.tableRecipe.FA_Sat_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFiber_TDNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Fiber_TDColumn)
        End Function
        
        Public Sub SetFiber_TDNull()
            Me(Me.tableRecipe.Fiber_TDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFiber_TD_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Fiber_TD_AColumn)
        End Function
        
        Public Sub SetFiber_TD_ANull()
            Me(Me.tableRecipe.Fiber_TD_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFolateNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.FolateColumn)
        End Function
        
        Public Sub SetFolateNull()
            Me(Me.tableRecipe.FolateColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsFolate_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Folate_AColumn)
        End Function
        
        Public Sub SetFolate_ANull()
            Me(Me.tableRecipe.Folate_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsIronNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.IronColumn)
        End Function
        
        Public Sub SetIronNull()
            Me(Me.tableRecipe.IronColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsIron_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Iron_AColumn)
        End Function
        
        Public Sub SetIron_ANull()
            Me(Me.tableRecipe.Iron_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsMagnesiumNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.MagnesiumColumn)
        End Function
        
        Public Sub SetMagnesiumNull()
            Me(Me.tableRecipe.MagnesiumColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsMagnesium_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Magnesium_AColumn)
        End Function
        
        Public Sub SetMagnesium_ANull()
            Me(Me.tableRecipe.Magnesium_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsManganeseNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.ManganeseColumn)
        End Function
        
        Public Sub SetManganeseNull()
            Me(Me.tableRecipe.ManganeseColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsManganese_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Manganese_AColumn)
        End Function
        
        Public Sub SetManganese_ANull()
            Me(Me.tableRecipe.Manganese_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsNiacinNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.NiacinColumn)
        End Function
        
        Public Sub SetNiacinNull()
            Me(Me.tableRecipe.NiacinColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsNiacin_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Niacin_AColumn)
        End Function
        
        Public Sub SetNiacin_ANull()
            Me(Me.tableRecipe.Niacin_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPanto_acidNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Panto_acidColumn)
        End Function
        
        Public Sub SetPanto_acidNull()
            Me(Me.tableRecipe.Panto_acidColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPanto_acid_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Panto_acid_AColumn)
        End Function
        
        Public Sub SetPanto_acid_ANull()
            Me(Me.tableRecipe.Panto_acid_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPhosphorusNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.PhosphorusColumn)
        End Function
        
        Public Sub SetPhosphorusNull()
            Me(Me.tableRecipe.PhosphorusColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPhosphorus_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Phosphorus_AColumn)
        End Function
        
        Public Sub SetPhosphorus_ANull()
            Me(Me.tableRecipe.Phosphorus_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPotassiumNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.PotassiumColumn)
        End Function
        
        Public Sub SetPotassiumNull()
            Me(Me.tableRecipe.PotassiumColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPotassium_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Potassium_AColumn)
        End Function
        
        Public Sub SetPotassium_ANull()
            Me(Me.tableRecipe.Potassium_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPrep_TimeNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Prep_TimeColumn)
        End Function
        
        Public Sub SetPrep_TimeNull()
            Me(Me.tableRecipe.Prep_TimeColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsPreparatNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.PreparatColumn)
        End Function
        
        Public Sub SetPreparatNull()
            Me(Me.tableRecipe.PreparatColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsProteinNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.ProteinColumn)
        End Function
        
        Public Sub SetProteinNull()
            Me(Me.tableRecipe.ProteinColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsProtein_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Protein_AColumn)
        End Function
        
        Public Sub SetProtein_ANull()
            Me(Me.tableRecipe.Protein_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsRecipeNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.RecipeColumn)
        End Function
        
        Public Sub SetRecipeNull()
            Me(Me.tableRecipe.RecipeColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsRiboflavinNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.RiboflavinColumn)
        End Function
        
        Public Sub SetRiboflavinNull()
            Me(Me.tableRecipe.RiboflavinColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsRiboflavin_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Riboflavin_AColumn)
        End Function
        
        Public Sub SetRiboflavin_ANull()
            Me(Me.tableRecipe.Riboflavin_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsScaledNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.ScaledColumn)
        End Function
        
        Public Sub SetScaledNull()
            Me(Me.tableRecipe.ScaledColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSeleniumNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.SeleniumColumn)
        End Function
        
        Public Sub SetSeleniumNull()
            Me(Me.tableRecipe.SeleniumColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSelenium_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Selenium_AColumn)
        End Function
        
        Public Sub SetSelenium_ANull()
            Me(Me.tableRecipe.Selenium_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsServingsNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.ServingsColumn)
        End Function
        
        Public Sub SetServingsNull()
            Me(Me.tableRecipe.ServingsColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSodiumNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.SodiumColumn)
        End Function
        
        Public Sub SetSodiumNull()
            Me(Me.tableRecipe.SodiumColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSodium_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Sodium_AColumn)
        End Function
        
        Public Sub SetSodium_ANull()
            Me(Me.tableRecipe.Sodium_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSourceNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.SourceColumn)
        End Function
        
        Public Sub SetSourceNull()
            Me(Me.tableRecipe.SourceColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSugarNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.SugarColumn)
        End Function
        
        Public Sub SetSugarNull()
            Me(Me.tableRecipe.SugarColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSugar_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Sugar_AColumn)
        End Function
        
        Public Sub SetSugar_ANull()
            Me(Me.tableRecipe.Sugar_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsThiaminNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.ThiaminColumn)
        End Function
        
        Public Sub SetThiaminNull()
            Me(Me.tableRecipe.ThiaminColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsThiamin_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Thiamin_AColumn)
        End Function
        
        Public Sub SetThiamin_ANull()
            Me(Me.tableRecipe.Thiamin_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsTot_LipidNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Tot_LipidColumn)
        End Function
        
        Public Sub SetTot_LipidNull()
            Me(Me.tableRecipe.Tot_LipidColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsTot_Lipid_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Tot_Lipid_AColumn)
        End Function
        
        Public Sub SetTot_Lipid_ANull()
            Me(Me.tableRecipe.Tot_Lipid_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_AColumn)
        End Function
        
        Public Sub SetVit_ANull()
            Me(Me.tableRecipe.Vit_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_A_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_A_AColumn)
        End Function
        
        Public Sub SetVit_A_ANull()
            Me(Me.tableRecipe.Vit_A_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_B12Null() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_B12Column)
        End Function
        
        Public Sub SetVit_B12Null()
            Me(Me.tableRecipe.Vit_B12Column) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_B12_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_B12_AColumn)
        End Function
        
        Public Sub SetVit_B12_ANull()
            Me(Me.tableRecipe.Vit_B12_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_B6Null() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_B6Column)
        End Function
        
        Public Sub SetVit_B6Null()
            Me(Me.tableRecipe.Vit_B6Column) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_B6_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_B6_AColumn)
        End Function
        
        Public Sub SetVit_B6_ANull()
            Me(Me.tableRecipe.Vit_B6_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_CNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_CColumn)
        End Function
        
        Public Sub SetVit_CNull()
            Me(Me.tableRecipe.Vit_CColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_C_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_C_AColumn)
        End Function
        
        Public Sub SetVit_C_ANull()
            Me(Me.tableRecipe.Vit_C_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_ENull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_EColumn)
        End Function
        
        Public Sub SetVit_ENull()
            Me(Me.tableRecipe.Vit_EColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsVit_E_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Vit_E_AColumn)
        End Function
        
        Public Sub SetVit_E_ANull()
            Me(Me.tableRecipe.Vit_E_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsZincNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.ZincColumn)
        End Function
        
        Public Sub SetZincNull()
            Me(Me.tableRecipe.ZincColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsZinc_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Zinc_AColumn)
        End Function
        
        Public Sub SetZinc_ANull()
            Me(Me.tableRecipe.Zinc_AColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function GetIngredientRows() As IngredientRow()
            Return CType(Me.GetChildRows(Me.Table.ChildRelations("RecipeIngredient")),IngredientRow())
        End Function
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()>  _
    Public Class RecipeRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As RecipeRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As RecipeRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As RecipeRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
