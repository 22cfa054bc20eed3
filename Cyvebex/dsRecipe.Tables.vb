Option Strict Off
Option Explicit On

''' <summary>
''' The recipes, their ingredients and the read-only join of each ingredient with its food, weight
''' and food group. Deleting a recipe row deletes its ingredient rows through "RecipeIngredient".
''' </summary>
Partial Public Class dsRecipe
    Inherits System.Data.DataSet

    Private tableRecipe As RecipeDataTable

    Private tableIngredient As IngredientDataTable

    Private tableIngredientFood As IngredientFoodDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsRecipe"
        Me.tableRecipe = New RecipeDataTable
        MyBase.Tables.Add(Me.tableRecipe)
        Me.tableIngredient = New IngredientDataTable
        MyBase.Tables.Add(Me.tableIngredient)
        Me.tableIngredientFood = New IngredientFoodDataTable
        MyBase.Tables.Add(Me.tableIngredientFood)
        ' The relation's foreign key constraint cascades deletes (and code changes) to the
        ' ingredients in memory; DatabaseUpdate then writes the recipe before its ingredients.
        Me.Relations.Add(New DataRelation("RecipeIngredient", Me.tableRecipe.Recipe_CodColumn, Me.tableIngredient.Recipe_CodColumn))
    End Sub

    Public ReadOnly Property Recipe() As RecipeDataTable
        Get
            Return Me.tableRecipe
        End Get
    End Property

    Public ReadOnly Property Ingredient() As IngredientDataTable
        Get
            Return Me.tableIngredient
        End Get
    End Property

    Public ReadOnly Property IngredientFood() As IngredientFoodDataTable
        Get
            Return Me.tableIngredientFood
        End Get
    End Property

    Partial Public Class RecipeDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        Private columnCalcium As DataColumn
        Private columnCalcium_A As DataColumn
        Private columnCarbohydrt As DataColumn
        Private columnCarbohydrt_A As DataColumn
        Private columnCholestrl As DataColumn
        Private columnCholestrl_A As DataColumn
        Private columnComment As DataColumn
        Private columnCook_Time As DataColumn
        Private columnCopper As DataColumn
        Private columnCopper_A As DataColumn
        Private columnEnerg_Fat As DataColumn
        Private columnEnerg_Fat_A As DataColumn
        Private columnEnerg_Kcal As DataColumn
        Private columnEnerg_Kcal_A As DataColumn
        Private columnFA_Mono As DataColumn
        Private columnFA_Mono_A As DataColumn
        Private columnFA_Poly As DataColumn
        Private columnFA_Poly_A As DataColumn
        Private columnFA_Sat As DataColumn
        Private columnFA_Sat_A As DataColumn
        Private columnFiber_TD As DataColumn
        Private columnFiber_TD_A As DataColumn
        Private columnFolate As DataColumn
        Private columnFolate_A As DataColumn
        Private columnIron As DataColumn
        Private columnIron_A As DataColumn
        Private columnMagnesium As DataColumn
        Private columnMagnesium_A As DataColumn
        Private columnManganese As DataColumn
        Private columnManganese_A As DataColumn
        Private columnNiacin As DataColumn
        Private columnNiacin_A As DataColumn
        Private columnPanto_acid As DataColumn
        Private columnPanto_acid_A As DataColumn
        Private columnPhosphorus As DataColumn
        Private columnPhosphorus_A As DataColumn
        Private columnPotassium As DataColumn
        Private columnPotassium_A As DataColumn
        Private columnPrep_Time As DataColumn
        Private columnPreparat As DataColumn
        Private columnProtein As DataColumn
        Private columnProtein_A As DataColumn
        Private columnRecipe As DataColumn
        Private columnRecipe_Cod As DataColumn
        Private columnRiboflavin As DataColumn
        Private columnRiboflavin_A As DataColumn
        Private columnScaled As DataColumn
        Private columnSelenium As DataColumn
        Private columnSelenium_A As DataColumn
        Private columnServings As DataColumn
        Private columnSodium As DataColumn
        Private columnSodium_A As DataColumn
        Private columnSource As DataColumn
        Private columnSugar As DataColumn
        Private columnSugar_A As DataColumn
        Private columnThiamin As DataColumn
        Private columnThiamin_A As DataColumn
        Private columnTot_Lipid As DataColumn
        Private columnTot_Lipid_A As DataColumn
        Private columnVit_A As DataColumn
        Private columnVit_A_A As DataColumn
        Private columnVit_B12 As DataColumn
        Private columnVit_B12_A As DataColumn
        Private columnVit_B6 As DataColumn
        Private columnVit_B6_A As DataColumn
        Private columnVit_C As DataColumn
        Private columnVit_C_A As DataColumn
        Private columnVit_E As DataColumn
        Private columnVit_E_A As DataColumn
        Private columnZinc As DataColumn
        Private columnZinc_A As DataColumn

        Public Event RecipeRowChanging As RecipeRowChangeEventHandler

        Public Event RecipeRowChanged As RecipeRowChangeEventHandler

        Public Event RecipeRowDeleting As RecipeRowChangeEventHandler

        Public Event RecipeRowDeleted As RecipeRowChangeEventHandler

        Friend Sub New()
            MyBase.New("Recipe")
            Me.InitClass()
        End Sub

        Public ReadOnly Property CalciumColumn() As DataColumn
            Get
                Return Me.columnCalcium
            End Get
        End Property

        Public ReadOnly Property Calcium_AColumn() As DataColumn
            Get
                Return Me.columnCalcium_A
            End Get
        End Property

        Public ReadOnly Property CarbohydrtColumn() As DataColumn
            Get
                Return Me.columnCarbohydrt
            End Get
        End Property

        Public ReadOnly Property Carbohydrt_AColumn() As DataColumn
            Get
                Return Me.columnCarbohydrt_A
            End Get
        End Property

        Public ReadOnly Property CholestrlColumn() As DataColumn
            Get
                Return Me.columnCholestrl
            End Get
        End Property

        Public ReadOnly Property Cholestrl_AColumn() As DataColumn
            Get
                Return Me.columnCholestrl_A
            End Get
        End Property

        Public ReadOnly Property CommentColumn() As DataColumn
            Get
                Return Me.columnComment
            End Get
        End Property

        Public ReadOnly Property Cook_TimeColumn() As DataColumn
            Get
                Return Me.columnCook_Time
            End Get
        End Property

        Public ReadOnly Property CopperColumn() As DataColumn
            Get
                Return Me.columnCopper
            End Get
        End Property

        Public ReadOnly Property Copper_AColumn() As DataColumn
            Get
                Return Me.columnCopper_A
            End Get
        End Property

        Public ReadOnly Property Energ_FatColumn() As DataColumn
            Get
                Return Me.columnEnerg_Fat
            End Get
        End Property

        Public ReadOnly Property Energ_Fat_AColumn() As DataColumn
            Get
                Return Me.columnEnerg_Fat_A
            End Get
        End Property

        Public ReadOnly Property Energ_KcalColumn() As DataColumn
            Get
                Return Me.columnEnerg_Kcal
            End Get
        End Property

        Public ReadOnly Property Energ_Kcal_AColumn() As DataColumn
            Get
                Return Me.columnEnerg_Kcal_A
            End Get
        End Property

        Public ReadOnly Property FA_MonoColumn() As DataColumn
            Get
                Return Me.columnFA_Mono
            End Get
        End Property

        Public ReadOnly Property FA_Mono_AColumn() As DataColumn
            Get
                Return Me.columnFA_Mono_A
            End Get
        End Property

        Public ReadOnly Property FA_PolyColumn() As DataColumn
            Get
                Return Me.columnFA_Poly
            End Get
        End Property

        Public ReadOnly Property FA_Poly_AColumn() As DataColumn
            Get
                Return Me.columnFA_Poly_A
            End Get
        End Property

        Public ReadOnly Property FA_SatColumn() As DataColumn
            Get
                Return Me.columnFA_Sat
            End Get
        End Property

        Public ReadOnly Property FA_Sat_AColumn() As DataColumn
            Get
                Return Me.columnFA_Sat_A
            End Get
        End Property

        Public ReadOnly Property Fiber_TDColumn() As DataColumn
            Get
                Return Me.columnFiber_TD
            End Get
        End Property

        Public ReadOnly Property Fiber_TD_AColumn() As DataColumn
            Get
                Return Me.columnFiber_TD_A
            End Get
        End Property

        Public ReadOnly Property FolateColumn() As DataColumn
            Get
                Return Me.columnFolate
            End Get
        End Property

        Public ReadOnly Property Folate_AColumn() As DataColumn
            Get
                Return Me.columnFolate_A
            End Get
        End Property

        Public ReadOnly Property IronColumn() As DataColumn
            Get
                Return Me.columnIron
            End Get
        End Property

        Public ReadOnly Property Iron_AColumn() As DataColumn
            Get
                Return Me.columnIron_A
            End Get
        End Property

        Public ReadOnly Property MagnesiumColumn() As DataColumn
            Get
                Return Me.columnMagnesium
            End Get
        End Property

        Public ReadOnly Property Magnesium_AColumn() As DataColumn
            Get
                Return Me.columnMagnesium_A
            End Get
        End Property

        Public ReadOnly Property ManganeseColumn() As DataColumn
            Get
                Return Me.columnManganese
            End Get
        End Property

        Public ReadOnly Property Manganese_AColumn() As DataColumn
            Get
                Return Me.columnManganese_A
            End Get
        End Property

        Public ReadOnly Property NiacinColumn() As DataColumn
            Get
                Return Me.columnNiacin
            End Get
        End Property

        Public ReadOnly Property Niacin_AColumn() As DataColumn
            Get
                Return Me.columnNiacin_A
            End Get
        End Property

        Public ReadOnly Property Panto_acidColumn() As DataColumn
            Get
                Return Me.columnPanto_acid
            End Get
        End Property

        Public ReadOnly Property Panto_acid_AColumn() As DataColumn
            Get
                Return Me.columnPanto_acid_A
            End Get
        End Property

        Public ReadOnly Property PhosphorusColumn() As DataColumn
            Get
                Return Me.columnPhosphorus
            End Get
        End Property

        Public ReadOnly Property Phosphorus_AColumn() As DataColumn
            Get
                Return Me.columnPhosphorus_A
            End Get
        End Property

        Public ReadOnly Property PotassiumColumn() As DataColumn
            Get
                Return Me.columnPotassium
            End Get
        End Property

        Public ReadOnly Property Potassium_AColumn() As DataColumn
            Get
                Return Me.columnPotassium_A
            End Get
        End Property

        Public ReadOnly Property Prep_TimeColumn() As DataColumn
            Get
                Return Me.columnPrep_Time
            End Get
        End Property

        Public ReadOnly Property PreparatColumn() As DataColumn
            Get
                Return Me.columnPreparat
            End Get
        End Property

        Public ReadOnly Property ProteinColumn() As DataColumn
            Get
                Return Me.columnProtein
            End Get
        End Property

        Public ReadOnly Property Protein_AColumn() As DataColumn
            Get
                Return Me.columnProtein_A
            End Get
        End Property

        Public ReadOnly Property RecipeColumn() As DataColumn
            Get
                Return Me.columnRecipe
            End Get
        End Property

        Public ReadOnly Property Recipe_CodColumn() As DataColumn
            Get
                Return Me.columnRecipe_Cod
            End Get
        End Property

        Public ReadOnly Property RiboflavinColumn() As DataColumn
            Get
                Return Me.columnRiboflavin
            End Get
        End Property

        Public ReadOnly Property Riboflavin_AColumn() As DataColumn
            Get
                Return Me.columnRiboflavin_A
            End Get
        End Property

        Public ReadOnly Property ScaledColumn() As DataColumn
            Get
                Return Me.columnScaled
            End Get
        End Property

        Public ReadOnly Property SeleniumColumn() As DataColumn
            Get
                Return Me.columnSelenium
            End Get
        End Property

        Public ReadOnly Property Selenium_AColumn() As DataColumn
            Get
                Return Me.columnSelenium_A
            End Get
        End Property

        Public ReadOnly Property ServingsColumn() As DataColumn
            Get
                Return Me.columnServings
            End Get
        End Property

        Public ReadOnly Property SodiumColumn() As DataColumn
            Get
                Return Me.columnSodium
            End Get
        End Property

        Public ReadOnly Property Sodium_AColumn() As DataColumn
            Get
                Return Me.columnSodium_A
            End Get
        End Property

        Public ReadOnly Property SourceColumn() As DataColumn
            Get
                Return Me.columnSource
            End Get
        End Property

        Public ReadOnly Property SugarColumn() As DataColumn
            Get
                Return Me.columnSugar
            End Get
        End Property

        Public ReadOnly Property Sugar_AColumn() As DataColumn
            Get
                Return Me.columnSugar_A
            End Get
        End Property

        Public ReadOnly Property ThiaminColumn() As DataColumn
            Get
                Return Me.columnThiamin
            End Get
        End Property

        Public ReadOnly Property Thiamin_AColumn() As DataColumn
            Get
                Return Me.columnThiamin_A
            End Get
        End Property

        Public ReadOnly Property Tot_LipidColumn() As DataColumn
            Get
                Return Me.columnTot_Lipid
            End Get
        End Property

        Public ReadOnly Property Tot_Lipid_AColumn() As DataColumn
            Get
                Return Me.columnTot_Lipid_A
            End Get
        End Property

        Public ReadOnly Property Vit_AColumn() As DataColumn
            Get
                Return Me.columnVit_A
            End Get
        End Property

        Public ReadOnly Property Vit_A_AColumn() As DataColumn
            Get
                Return Me.columnVit_A_A
            End Get
        End Property

        Public ReadOnly Property Vit_B12Column() As DataColumn
            Get
                Return Me.columnVit_B12
            End Get
        End Property

        Public ReadOnly Property Vit_B12_AColumn() As DataColumn
            Get
                Return Me.columnVit_B12_A
            End Get
        End Property

        Public ReadOnly Property Vit_B6Column() As DataColumn
            Get
                Return Me.columnVit_B6
            End Get
        End Property

        Public ReadOnly Property Vit_B6_AColumn() As DataColumn
            Get
                Return Me.columnVit_B6_A
            End Get
        End Property

        Public ReadOnly Property Vit_CColumn() As DataColumn
            Get
                Return Me.columnVit_C
            End Get
        End Property

        Public ReadOnly Property Vit_C_AColumn() As DataColumn
            Get
                Return Me.columnVit_C_A
            End Get
        End Property

        Public ReadOnly Property Vit_EColumn() As DataColumn
            Get
                Return Me.columnVit_E
            End Get
        End Property

        Public ReadOnly Property Vit_E_AColumn() As DataColumn
            Get
                Return Me.columnVit_E_A
            End Get
        End Property

        Public ReadOnly Property ZincColumn() As DataColumn
            Get
                Return Me.columnZinc
            End Get
        End Property

        Public ReadOnly Property Zinc_AColumn() As DataColumn
            Get
                Return Me.columnZinc_A
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

    End Class

    Public Class IngredientDataTable
        Inherits DataTable

        Private columnRecipe_Cod As DataColumn

        Friend Sub New()
            MyBase.New("Ingredient")
            Me.columnRecipe_Cod = Me.Columns.Add("Recipe_Cod", GetType(System.Int32))
            Me.Columns.Add("Ingred_Cod", GetType(System.Int32))
            Me.Columns.Add("Ingred_Num", GetType(System.Int32))
            Me.Columns.Add("Food_Code", GetType(System.Int32))
            Me.Columns.Add("Sequence", GetType(System.Int32))
            Me.Columns.Add("Quantity", GetType(System.Double))
            Me.Columns.Add("Food_Descr", GetType(System.String))
            Me.Columns.Add("Unit", GetType(System.String))
            Me.Columns.Add("Fraction", GetType(System.String))
            ' dvIngredient.Find takes the pair (recipe code, ingredient code).
            Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columnRecipe_Cod, Me.Columns("Ingred_Cod")}, True))
        End Sub

        Public ReadOnly Property Recipe_CodColumn() As DataColumn
            Get
                Return Me.columnRecipe_Cod
            End Get
        End Property

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New IngredientRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(IngredientRow)
        End Function

    End Class

    Public Class IngredientRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

    End Class

    Public Class IngredientFoodDataTable
        Inherits DataTable

        Private columnCalcium As DataColumn
        Private columnCarbohydrt As DataColumn
        Private columnCholestrl As DataColumn
        Private columnCopper As DataColumn
        Private columnDescript As DataColumn
        Private columnEnerg_Fat As DataColumn
        Private columnEnerg_Kcal As DataColumn
        Private columnFA_Mono As DataColumn
        Private columnFA_Poly As DataColumn
        Private columnFA_Sat As DataColumn
        Private columnFiber_TD As DataColumn
        Private columnFolate As DataColumn
        Private columnFood As DataColumn
        Private columnFood_Code As DataColumn
        Private columnFood_Descr As DataColumn
        Private columnFood_Group As DataColumn
        Private columnFraction As DataColumn
        Private columnGm_Weight As DataColumn
        Private columnIngred_Cod As DataColumn
        Private columnIngred_Num As DataColumn
        Private columnIron As DataColumn
        Private columnMagnesium As DataColumn
        Private columnManganese As DataColumn
        Private columnNiacin As DataColumn
        Private columnPanto_acid As DataColumn
        Private columnPhosphorus As DataColumn
        Private columnPotassium As DataColumn
        Private columnProtein As DataColumn
        Private columnQuantity As DataColumn
        Private columnRecipe_Cod As DataColumn
        Private columnRiboflavin As DataColumn
        Private columnSelenium As DataColumn
        Private columnSequence As DataColumn
        Private columnSodium As DataColumn
        Private columnSugar As DataColumn
        Private columnThiamin As DataColumn
        Private columnTot_Lipid As DataColumn
        Private columnUnit As DataColumn
        Private columnVit_A As DataColumn
        Private columnVit_B12 As DataColumn
        Private columnVit_B6 As DataColumn
        Private columnVit_C As DataColumn
        Private columnVit_E As DataColumn
        Private columnZinc As DataColumn

        Friend Sub New()
            MyBase.New("IngredientFood")
            Me.columnCalcium = Me.Columns.Add("Calcium", GetType(System.Single))
            Me.columnCarbohydrt = Me.Columns.Add("Carbohydrt", GetType(System.Single))
            Me.columnCholestrl = Me.Columns.Add("Cholestrl", GetType(System.Single))
            Me.columnCopper = Me.Columns.Add("Copper", GetType(System.Single))
            Me.columnDescript = Me.Columns.Add("Descript", GetType(System.String))
            Me.columnEnerg_Fat = Me.Columns.Add("Energ_Fat", GetType(System.Single))
            Me.columnEnerg_Kcal = Me.Columns.Add("Energ_Kcal", GetType(System.Single))
            Me.columnFA_Mono = Me.Columns.Add("FA_Mono", GetType(System.Single))
            Me.columnFA_Poly = Me.Columns.Add("FA_Poly", GetType(System.Single))
            Me.columnFA_Sat = Me.Columns.Add("FA_Sat", GetType(System.Single))
            Me.columnFiber_TD = Me.Columns.Add("Fiber_TD", GetType(System.Single))
            Me.columnFolate = Me.Columns.Add("Folate", GetType(System.Single))
            Me.columnFood = Me.Columns.Add("Food", GetType(System.String))
            Me.columnFood_Code = Me.Columns.Add("Food_Code", GetType(System.Int32))
            Me.columnFood_Descr = Me.Columns.Add("Food_Descr", GetType(System.String))
            Me.columnFood_Group = Me.Columns.Add("Food_Group", GetType(System.String))
            Me.columnFraction = Me.Columns.Add("Fraction", GetType(System.String))
            Me.columnGm_Weight = Me.Columns.Add("Gm_Weight", GetType(System.Single))
            Me.columnIngred_Cod = Me.Columns.Add("Ingred_Cod", GetType(System.Int32))
            Me.columnIngred_Num = Me.Columns.Add("Ingred_Num", GetType(System.Int32))
            Me.columnIron = Me.Columns.Add("Iron", GetType(System.Single))
            Me.columnMagnesium = Me.Columns.Add("Magnesium", GetType(System.Single))
            Me.columnManganese = Me.Columns.Add("Manganese", GetType(System.Single))
            Me.columnNiacin = Me.Columns.Add("Niacin", GetType(System.Single))
            Me.columnPanto_acid = Me.Columns.Add("Panto_acid", GetType(System.Single))
            Me.columnPhosphorus = Me.Columns.Add("Phosphorus", GetType(System.Single))
            Me.columnPotassium = Me.Columns.Add("Potassium", GetType(System.Single))
            Me.columnProtein = Me.Columns.Add("Protein", GetType(System.Single))
            Me.columnQuantity = Me.Columns.Add("Quantity", GetType(System.Double))
            Me.columnRecipe_Cod = Me.Columns.Add("Recipe_Cod", GetType(System.Int32))
            Me.columnRiboflavin = Me.Columns.Add("Riboflavin", GetType(System.Single))
            Me.columnSelenium = Me.Columns.Add("Selenium", GetType(System.Single))
            Me.columnSequence = Me.Columns.Add("Sequence", GetType(System.Int32))
            Me.columnSodium = Me.Columns.Add("Sodium", GetType(System.Single))
            Me.columnSugar = Me.Columns.Add("Sugar", GetType(System.Single))
            Me.columnThiamin = Me.Columns.Add("Thiamin", GetType(System.Single))
            Me.columnTot_Lipid = Me.Columns.Add("Tot_Lipid", GetType(System.Single))
            Me.columnUnit = Me.Columns.Add("Unit", GetType(System.String))
            Me.columnVit_A = Me.Columns.Add("Vit_A", GetType(System.Single))
            Me.columnVit_B12 = Me.Columns.Add("Vit_B12", GetType(System.Single))
            Me.columnVit_B6 = Me.Columns.Add("Vit_B6", GetType(System.Single))
            Me.columnVit_C = Me.Columns.Add("Vit_C", GetType(System.Single))
            Me.columnVit_E = Me.Columns.Add("Vit_E", GetType(System.Single))
            Me.columnZinc = Me.Columns.Add("Zinc", GetType(System.Single))
        End Sub

        Public ReadOnly Property CalciumColumn() As DataColumn
            Get
                Return Me.columnCalcium
            End Get
        End Property

        Public ReadOnly Property CarbohydrtColumn() As DataColumn
            Get
                Return Me.columnCarbohydrt
            End Get
        End Property

        Public ReadOnly Property CholestrlColumn() As DataColumn
            Get
                Return Me.columnCholestrl
            End Get
        End Property

        Public ReadOnly Property CopperColumn() As DataColumn
            Get
                Return Me.columnCopper
            End Get
        End Property

        Public ReadOnly Property DescriptColumn() As DataColumn
            Get
                Return Me.columnDescript
            End Get
        End Property

        Public ReadOnly Property Energ_FatColumn() As DataColumn
            Get
                Return Me.columnEnerg_Fat
            End Get
        End Property

        Public ReadOnly Property Energ_KcalColumn() As DataColumn
            Get
                Return Me.columnEnerg_Kcal
            End Get
        End Property

        Public ReadOnly Property FA_MonoColumn() As DataColumn
            Get
                Return Me.columnFA_Mono
            End Get
        End Property

        Public ReadOnly Property FA_PolyColumn() As DataColumn
            Get
                Return Me.columnFA_Poly
            End Get
        End Property

        Public ReadOnly Property FA_SatColumn() As DataColumn
            Get
                Return Me.columnFA_Sat
            End Get
        End Property

        Public ReadOnly Property Fiber_TDColumn() As DataColumn
            Get
                Return Me.columnFiber_TD
            End Get
        End Property

        Public ReadOnly Property FolateColumn() As DataColumn
            Get
                Return Me.columnFolate
            End Get
        End Property

        Public ReadOnly Property FoodColumn() As DataColumn
            Get
                Return Me.columnFood
            End Get
        End Property

        Public ReadOnly Property Food_CodeColumn() As DataColumn
            Get
                Return Me.columnFood_Code
            End Get
        End Property

        Public ReadOnly Property Food_DescrColumn() As DataColumn
            Get
                Return Me.columnFood_Descr
            End Get
        End Property

        Public ReadOnly Property Food_GroupColumn() As DataColumn
            Get
                Return Me.columnFood_Group
            End Get
        End Property

        Public ReadOnly Property FractionColumn() As DataColumn
            Get
                Return Me.columnFraction
            End Get
        End Property

        Public ReadOnly Property Gm_WeightColumn() As DataColumn
            Get
                Return Me.columnGm_Weight
            End Get
        End Property

        Public ReadOnly Property Ingred_CodColumn() As DataColumn
            Get
                Return Me.columnIngred_Cod
            End Get
        End Property

        Public ReadOnly Property Ingred_NumColumn() As DataColumn
            Get
                Return Me.columnIngred_Num
            End Get
        End Property

        Public ReadOnly Property IronColumn() As DataColumn
            Get
                Return Me.columnIron
            End Get
        End Property

        Public ReadOnly Property MagnesiumColumn() As DataColumn
            Get
                Return Me.columnMagnesium
            End Get
        End Property

        Public ReadOnly Property ManganeseColumn() As DataColumn
            Get
                Return Me.columnManganese
            End Get
        End Property

        Public ReadOnly Property NiacinColumn() As DataColumn
            Get
                Return Me.columnNiacin
            End Get
        End Property

        Public ReadOnly Property Panto_acidColumn() As DataColumn
            Get
                Return Me.columnPanto_acid
            End Get
        End Property

        Public ReadOnly Property PhosphorusColumn() As DataColumn
            Get
                Return Me.columnPhosphorus
            End Get
        End Property

        Public ReadOnly Property PotassiumColumn() As DataColumn
            Get
                Return Me.columnPotassium
            End Get
        End Property

        Public ReadOnly Property ProteinColumn() As DataColumn
            Get
                Return Me.columnProtein
            End Get
        End Property

        Public ReadOnly Property QuantityColumn() As DataColumn
            Get
                Return Me.columnQuantity
            End Get
        End Property

        Public ReadOnly Property Recipe_CodColumn() As DataColumn
            Get
                Return Me.columnRecipe_Cod
            End Get
        End Property

        Public ReadOnly Property RiboflavinColumn() As DataColumn
            Get
                Return Me.columnRiboflavin
            End Get
        End Property

        Public ReadOnly Property SeleniumColumn() As DataColumn
            Get
                Return Me.columnSelenium
            End Get
        End Property

        Public ReadOnly Property SequenceColumn() As DataColumn
            Get
                Return Me.columnSequence
            End Get
        End Property

        Public ReadOnly Property SodiumColumn() As DataColumn
            Get
                Return Me.columnSodium
            End Get
        End Property

        Public ReadOnly Property SugarColumn() As DataColumn
            Get
                Return Me.columnSugar
            End Get
        End Property

        Public ReadOnly Property ThiaminColumn() As DataColumn
            Get
                Return Me.columnThiamin
            End Get
        End Property

        Public ReadOnly Property Tot_LipidColumn() As DataColumn
            Get
                Return Me.columnTot_Lipid
            End Get
        End Property

        Public ReadOnly Property UnitColumn() As DataColumn
            Get
                Return Me.columnUnit
            End Get
        End Property

        Public ReadOnly Property Vit_AColumn() As DataColumn
            Get
                Return Me.columnVit_A
            End Get
        End Property

        Public ReadOnly Property Vit_B12Column() As DataColumn
            Get
                Return Me.columnVit_B12
            End Get
        End Property

        Public ReadOnly Property Vit_B6Column() As DataColumn
            Get
                Return Me.columnVit_B6
            End Get
        End Property

        Public ReadOnly Property Vit_CColumn() As DataColumn
            Get
                Return Me.columnVit_C
            End Get
        End Property

        Public ReadOnly Property Vit_EColumn() As DataColumn
            Get
                Return Me.columnVit_E
            End Get
        End Property

        Public ReadOnly Property ZincColumn() As DataColumn
            Get
                Return Me.columnZinc
            End Get
        End Property

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New IngredientFoodRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(IngredientFoodRow)
        End Function

    End Class

    Partial Public Class IngredientFoodRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableIngredientFood = CType(Me.Table, IngredientFoodDataTable)
        End Sub

    End Class

    ' The two handler delegates in dsRecipe.RecipeRowNullsAndEvents.Designer.vb name these; no table raises them.
    Public Class IngredientRowChangeEvent
        Inherits EventArgs
    End Class

    Public Class IngredientFoodRowChangeEvent
        Inherits EventArgs
    End Class

End Class
