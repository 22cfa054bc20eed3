Option Strict Off
Option Explicit On

Partial Public Class dsRecipe
    Inherits Global.System.Data.DataSet

    Partial Public Class IngredientFoodRow
        Inherits Global.System.Data.DataRow

        Private tableIngredientFood As IngredientFoodDataTable

        Public Property Food_Descr() As String
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Food_DescrColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Food_DescrColumn) = value
            End Set
        End Property

        Public Property Food_Group() As String
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Food_GroupColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Food_GroupColumn) = value
            End Set
        End Property

        Public Property Fraction() As String
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.FractionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.FractionColumn) = value
            End Set
        End Property

        Public Property Gm_Weight() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Gm_WeightColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Gm_WeightColumn) = value
            End Set
        End Property

        Public Property Ingred_Cod() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Ingred_CodColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Ingred_CodColumn) = value
            End Set
        End Property

        Public Property Ingred_Num() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Ingred_NumColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Ingred_NumColumn) = value
            End Set
        End Property

        Public Property Iron() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.IronColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.IronColumn) = value
            End Set
        End Property

        Public Property Magnesium() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.MagnesiumColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.MagnesiumColumn) = value
            End Set
        End Property

        Public Property Manganese() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.ManganeseColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.ManganeseColumn) = value
            End Set
        End Property

        Public Property Niacin() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.NiacinColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.NiacinColumn) = value
            End Set
        End Property

        Public Property Panto_acid() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Panto_acidColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Panto_acidColumn) = value
            End Set
        End Property

        Public Property Phosphorus() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.PhosphorusColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.PhosphorusColumn) = value
            End Set
        End Property

        Public Property Potassium() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.PotassiumColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.PotassiumColumn) = value
            End Set
        End Property

        Public Property Protein() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.ProteinColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.ProteinColumn) = value
            End Set
        End Property

        Public Property Quantity() As Double
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.QuantityColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.QuantityColumn) = value
            End Set
        End Property

        Public Property Recipe_Cod() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Recipe_CodColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Recipe_CodColumn) = value
            End Set
        End Property

        Public Property Riboflavin() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.RiboflavinColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.RiboflavinColumn) = value
            End Set
        End Property

        Public Property Selenium() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.SeleniumColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.SeleniumColumn) = value
            End Set
        End Property

        Public Property Sequence() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.SequenceColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.SequenceColumn) = value
            End Set
        End Property

        Public Property Sodium() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.SodiumColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.SodiumColumn) = value
            End Set
        End Property

        Public Property Sugar() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.SugarColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.SugarColumn) = value
            End Set
        End Property

        Public Property Thiamin() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.ThiaminColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.ThiaminColumn) = value
            End Set
        End Property

        Public Property Tot_Lipid() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Tot_LipidColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Tot_LipidColumn) = value
            End Set
        End Property

        Public Property Unit() As String
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.UnitColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.UnitColumn) = value
            End Set
        End Property

        Public Property Vit_A() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Vit_AColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Vit_AColumn) = value
            End Set
        End Property

        Public Property Vit_B12() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Vit_B12Column),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Vit_B12Column) = value
            End Set
        End Property

        Public Property Vit_B6() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Vit_B6Column),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Vit_B6Column) = value
            End Set
        End Property

        Public Property Vit_C() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Vit_CColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Vit_CColumn) = value
            End Set
        End Property

        Public Property Vit_E() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.Vit_EColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.Vit_EColumn) = value
            End Set
        End Property

        Public Property Zinc() As Single
            Get
                Try 
                    Return CType(Me(Me.tableIngredientFood.ZincColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableIngredientFood.ZincColumn) = value
            End Set
        End Property

        Public Function IsCalciumNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.CalciumColumn)
        End Function

        Public Sub SetCalciumNull()
            Me(Me.tableIngredientFood.CalciumColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsCarbohydrtNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.CarbohydrtColumn)
        End Function

        Public Sub SetCarbohydrtNull()
            Me(Me.tableIngredientFood.CarbohydrtColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsCholestrlNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.CholestrlColumn)
        End Function

        Public Sub SetCholestrlNull()
            Me(Me.tableIngredientFood.CholestrlColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsCopperNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.CopperColumn)
        End Function

        Public Sub SetCopperNull()
            Me(Me.tableIngredientFood.CopperColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsDescriptNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.DescriptColumn)
        End Function

        Public Sub SetDescriptNull()
            Me(Me.tableIngredientFood.DescriptColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsEnerg_FatNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Energ_FatColumn)
        End Function

        Public Sub SetEnerg_FatNull()
            Me(Me.tableIngredientFood.Energ_FatColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsEnerg_KcalNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Energ_KcalColumn)
        End Function

        Public Sub SetEnerg_KcalNull()
            Me(Me.tableIngredientFood.Energ_KcalColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFA_MonoNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.FA_MonoColumn)
        End Function

        Public Sub SetFA_MonoNull()
            Me(Me.tableIngredientFood.FA_MonoColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFA_PolyNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.FA_PolyColumn)
        End Function

        Public Sub SetFA_PolyNull()
            Me(Me.tableIngredientFood.FA_PolyColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFA_SatNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.FA_SatColumn)
        End Function

        Public Sub SetFA_SatNull()
            Me(Me.tableIngredientFood.FA_SatColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFiber_TDNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Fiber_TDColumn)
        End Function

        Public Sub SetFiber_TDNull()
            Me(Me.tableIngredientFood.Fiber_TDColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFolateNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.FolateColumn)
        End Function

        Public Sub SetFolateNull()
            Me(Me.tableIngredientFood.FolateColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFoodNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.FoodColumn)
        End Function

        Public Sub SetFoodNull()
            Me(Me.tableIngredientFood.FoodColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFood_CodeNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Food_CodeColumn)
        End Function

        Public Sub SetFood_CodeNull()
            Me(Me.tableIngredientFood.Food_CodeColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFood_DescrNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Food_DescrColumn)
        End Function

        Public Sub SetFood_DescrNull()
            Me(Me.tableIngredientFood.Food_DescrColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFood_GroupNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Food_GroupColumn)
        End Function

        Public Sub SetFood_GroupNull()
            Me(Me.tableIngredientFood.Food_GroupColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsFractionNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.FractionColumn)
        End Function

        Public Sub SetFractionNull()
            Me(Me.tableIngredientFood.FractionColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsGm_WeightNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Gm_WeightColumn)
        End Function

        Public Sub SetGm_WeightNull()
            Me(Me.tableIngredientFood.Gm_WeightColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsIngred_CodNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Ingred_CodColumn)
        End Function

        Public Sub SetIngred_CodNull()
            Me(Me.tableIngredientFood.Ingred_CodColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsIngred_NumNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Ingred_NumColumn)
        End Function

        Public Sub SetIngred_NumNull()
            Me(Me.tableIngredientFood.Ingred_NumColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsIronNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.IronColumn)
        End Function

        Public Sub SetIronNull()
            Me(Me.tableIngredientFood.IronColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsMagnesiumNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.MagnesiumColumn)
        End Function

        Public Sub SetMagnesiumNull()
            Me(Me.tableIngredientFood.MagnesiumColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsManganeseNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.ManganeseColumn)
        End Function

        Public Sub SetManganeseNull()
            Me(Me.tableIngredientFood.ManganeseColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsNiacinNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.NiacinColumn)
        End Function

        Public Sub SetNiacinNull()
            Me(Me.tableIngredientFood.NiacinColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsPanto_acidNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Panto_acidColumn)
        End Function

        Public Sub SetPanto_acidNull()
            Me(Me.tableIngredientFood.Panto_acidColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsPhosphorusNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.PhosphorusColumn)
        End Function

        Public Sub SetPhosphorusNull()
            Me(Me.tableIngredientFood.PhosphorusColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsPotassiumNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.PotassiumColumn)
        End Function

        Public Sub SetPotassiumNull()
            Me(Me.tableIngredientFood.PotassiumColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsProteinNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.ProteinColumn)
        End Function

        Public Sub SetProteinNull()
            Me(Me.tableIngredientFood.ProteinColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsQuantityNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.QuantityColumn)
        End Function

        Public Sub SetQuantityNull()
            Me(Me.tableIngredientFood.QuantityColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsRecipe_CodNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Recipe_CodColumn)
        End Function

        Public Sub SetRecipe_CodNull()
            Me(Me.tableIngredientFood.Recipe_CodColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsRiboflavinNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.RiboflavinColumn)
        End Function

        Public Sub SetRiboflavinNull()
            Me(Me.tableIngredientFood.RiboflavinColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsSeleniumNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.SeleniumColumn)
        End Function

        Public Sub SetSeleniumNull()
            Me(Me.tableIngredientFood.SeleniumColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsSequenceNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.SequenceColumn)
        End Function

        Public Sub SetSequenceNull()
            Me(Me.tableIngredientFood.SequenceColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsSodiumNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.SodiumColumn)
        End Function

        Public Sub SetSodiumNull()
            Me(Me.tableIngredientFood.SodiumColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsSugarNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.SugarColumn)
        End Function

        Public Sub SetSugarNull()
            Me(Me.tableIngredientFood.SugarColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsThiaminNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.ThiaminColumn)
        End Function

        Public Sub SetThiaminNull()
            Me(Me.tableIngredientFood.ThiaminColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsTot_LipidNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Tot_LipidColumn)
        End Function

        Public Sub SetTot_LipidNull()
            Me(Me.tableIngredientFood.Tot_LipidColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsUnitNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.UnitColumn)
        End Function

        Public Sub SetUnitNull()
            Me(Me.tableIngredientFood.UnitColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVit_ANull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Vit_AColumn)
        End Function

        Public Sub SetVit_ANull()
            Me(Me.tableIngredientFood.Vit_AColumn) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVit_B12Null() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Vit_B12Column)
        End Function

        Public Sub SetVit_B12Null()
            Me(Me.tableIngredientFood.Vit_B12Column) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVit_B6Null() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Vit_B6Column)
        End Function

        Public Sub SetVit_B6Null()
            Me(Me.tableIngredientFood.Vit_B6Column) = Global.System.Convert.DBNull
        End Sub

        Public Function IsVit_CNull() As Boolean
            Return Me.IsNull(Me.tableIngredientFood.Vit_CColumn)
        End Function

        Public Sub SetVit_CNull()
            Me(Me.tableIngredientFood.Vit_CColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

End Class
