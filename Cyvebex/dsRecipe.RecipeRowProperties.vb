Option Strict Off
Option Explicit On

Partial Public Class dsRecipe
    Inherits System.Data.DataSet
    
    Partial Public Class RecipeRow
        Inherits System.Data.DataRow
        
        ''' <summary>
        ''' The amount is stored as a Single in the Magnesium cell of this row. The getter and
        ''' setter both address that one cell, so a value written here is what the next read returns
        ''' until something else changes the cell.
        ''' </summary>
        Public Property Magnesium() As Single
            Get
                Try 
                    ' With Option Strict Off, CType on the Object cell goes through the Visual
                    ' Basic runtime conversion. A stored 12.5 comes back as 12.5F. A DBNull cell
                    ' cannot convert and raises InvalidCastException, which the catch below
                    ' handles.
                    Return CType(Me(Me.tableRecipe.MagnesiumColumn),Single)
                Catch e As System.InvalidCastException
                    ' The wrapper keeps the InvalidCastException as its inner exception, so a
                    ' caller catching StrongTypingException can still see the failed conversion.
                    ' Testing the matching IsNull helper before reading avoids this path.
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing through the DataRow indexer fires the table's ColumnChanging and
                ' ColumnChanged events. The value becomes the row's current version, or its
                ' proposed version inside a BeginEdit/EndEdit pair.
                Me(Me.tableRecipe.MagnesiumColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' This Boolean flag lives in its own column beside Magnesium and is read and written on
        ''' its own. The amount and the flag can each be DBNull or set independently, and nothing
        ''' here keeps them in step.
        ''' </summary>
        Public Property Magnesium_A() As Boolean
            Get
                Try 
                    ' A DBNull flag does not read as False. The Boolean conversion fails and the
                    ' caller receives a StrongTypingException, so an unset flag must be detected
                    ' with its IsNull helper rather than by reading it.
                    Return CType(Me(Me.tableRecipe.Magnesium_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                ' Because value is a Boolean, this setter always stores True or False and never
                ' puts DBNull back into the flag cell.
                Me(Me.tableRecipe.Magnesium_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Zero and missing differ here. A stored 0 reads back as 0.0F, while a DBNull cell throws,
        ''' so a zero Manganese is a real recorded amount and not an absent one.
        ''' </summary>
        Public Property Manganese() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.ManganeseColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                ' The setter stores any Single it is given, including negative numbers or NaN. No
                ' range check is made in this property.
                Me(Me.tableRecipe.ManganeseColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The flag for Manganese follows the same pairing rule as the other amounts: the property
        ''' name is the amount name plus _A, and its column accessor adds Column. A new nutrient
        ''' pair therefore needs two properties addressing two separate columns.
        ''' </summary>
        Public Property Manganese_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Manganese_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Manganese_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' If the cell held another numeric type, such as Double, the runtime conversion under
        ''' Option Strict Off would turn it into a Single, possibly losing precision, rather than
        ''' reject it. Only DBNull, or a value that cannot convert, reaches the catch.
        ''' </summary>
        Public Property Niacin() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.NiacinColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.NiacinColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reading Niacin_A never consults Niacin. A row can report the flag as True while Niacin
        ''' itself is DBNull and throws on read.
        ''' </summary>
        Public Property Niacin_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Niacin_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Niacin_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Panto_acid follows the same Single pattern. A caller summing several nutrients must
        ''' either check each amount's null helper or catch StrongTypingException per property,
        ''' because one missing amount aborts the read of that property only.
        ''' </summary>
        Public Property Panto_acid() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Panto_acidColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Panto_acidColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like every flag getter here, this converts the cell to Boolean. Any cell that cannot
        ''' convert, not only DBNull, surfaces as the same StrongTypingException with the DBNull
        ''' message.
        ''' </summary>
        Public Property Panto_acid_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Panto_acid_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Panto_acid_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The Phosphorus amount is kept as a Single. A value set with more precision, for example
        ''' from a Double variable, is narrowed when passed to this setter, so a read returns the
        ''' narrowed Single.
        ''' </summary>
        Public Property Phosphorus() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.PhosphorusColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.PhosphorusColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting Phosphorus_A to False stores an explicit False that reads back without error.
        ''' This is different from a DBNull flag, which throws on read.
        ''' </summary>
        Public Property Phosphorus_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Phosphorus_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Phosphorus_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Potassium uses the same get/convert/wrap sequence. The catch covers only
        ''' InvalidCastException, so any other exception from the row indexer passes to the caller
        ''' unwrapped.
        ''' </summary>
        Public Property Potassium() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.PotassiumColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.PotassiumColumn) = value
            End Set
        End Property
        
        Public Property Potassium_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Potassium_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Potassium_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The preparation time is held as text and returned exactly as stored, with no parsing, so
        ''' "30 min" reads back as "30 min". An empty string is a stored value, not DBNull, and
        ''' reads as "" without throwing.
        ''' </summary>
        Public Property Prep_Time() As String
            Get
                Try 
                    ' Conversion of a DBNull cell to String fails just as the numeric ones do. A
                    ' missing Prep_Time therefore throws StrongTypingException instead of
                    ' returning Nothing or an empty string.
                    Return CType(Me(Me.tableRecipe.Prep_TimeColumn),String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Prep_TimeColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Preparat holds free text read and written whole. Callers that want an empty display for
        ''' a missing value must test the cell for DBNull first, because this getter never
        ''' substitutes a default.
        ''' </summary>
        Public Property Preparat() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.PreparatColumn),String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.PreparatColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Protein follows the Single pattern. Its read order matters only in that the row's
        ''' current value is returned, so inside an uncommitted edit the getter sees the value most
        ''' recently assigned.
        ''' </summary>
        Public Property Protein() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.ProteinColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.ProteinColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The Protein_A flag is stored apart from Protein. Clearing one never clears the other.
        ''' </summary>
        Public Property Protein_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Protein_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Protein_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The recipe's name text is read and written like the other strings. A DBNull name raises
        ''' StrongTypingException on read, so a newly added row without a name must be given one
        ''' before code reads this property.
        ''' </summary>
        Public Property Recipe() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.RecipeColumn),String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.RecipeColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike every other getter here, this one has no Try block. A DBNull Recipe_Cod cell
        ''' therefore surfaces as a plain InvalidCastException, which a caller catching only
        ''' StrongTypingException will not intercept.
        ''' </summary>
        Public Property Recipe_Cod() As Integer
            Get
                Return CType(Me(Me.tableRecipe.Recipe_CodColumn),Integer)
            End Get
            Set
                ' The setter writes the Integer through the row indexer like the others. Assigning
                ' a value that another row already holds is not checked by this property.
                Me(Me.tableRecipe.Recipe_CodColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Riboflavin is read as a Single through the runtime conversion. A DBNull cell is reported
        ''' with the shared message, whatever the column.
        ''' </summary>
        Public Property Riboflavin() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.RiboflavinColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.RiboflavinColumn) = value
            End Set
        End Property
        
        Public Property Riboflavin_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Riboflavin_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Riboflavin_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Scaled is typed as Short, so the setter can only receive values from -32768 to 32767.
        ''' The getter converts the stored cell back to Short, and DBNull throws as elsewhere.
        ''' </summary>
        Public Property Scaled() As Short
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.ScaledColumn),Short)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.ScaledColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Selenium follows the amount pattern. Reading it right after assigning 0.5F returns 0.5F,
        ''' because the getter converts the same boxed Single the setter stored.
        ''' </summary>
        Public Property Selenium() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.SeleniumColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.SeleniumColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Selenium_A pairs with Selenium by name only. No shared storage links the two properties.
        ''' </summary>
        Public Property Selenium_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Selenium_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Selenium_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Servings is a Short count. Zero and negative values pass through both accessors
        ''' unchanged, so any division by Servings must guard against 0 where it happens.
        ''' </summary>
        Public Property Servings() As Short
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.ServingsColumn),Short)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.ServingsColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sodium follows the same conversion. A missing amount and an amount the caller never set
        ''' look the same here, since both read as DBNull and throw.
        ''' </summary>
        Public Property Sodium() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.SodiumColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.SodiumColumn) = value
            End Set
        End Property
        
        Public Property Sodium_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Sodium_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Sodium_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Source is stored as text. Like the other string properties, it distinguishes a stored
        ''' empty string, which reads as "", from DBNull, which throws.
        ''' </summary>
        Public Property Source() As String
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.SourceColumn),String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.SourceColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sugar is read and written as a Single. Its flag is the separate Sugar_A property below.
        ''' </summary>
        Public Property Sugar() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.SugarColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.SugarColumn) = value
            End Set
        End Property
        
        Public Property Sugar_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Sugar_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Sugar_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Thiamin uses the same guarded read. Only the InvalidCastException from conversion is
        ''' rewrapped, so the exception type a caller sees tells a missing value apart from other
        ''' failures.
        ''' </summary>
        Public Property Thiamin() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.ThiaminColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.ThiaminColumn) = value
            End Set
        End Property
        
        Public Property Thiamin_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Thiamin_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Thiamin_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Tot_Lipid keeps the underscore naming of its column accessor, Tot_LipidColumn. Renaming
        ''' the property would not affect which column it addresses.
        ''' </summary>
        Public Property Tot_Lipid() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Tot_LipidColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Tot_LipidColumn) = value
            End Set
        End Property
        
        Public Property Tot_Lipid_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Tot_Lipid_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Tot_Lipid_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Vit_A is an amount, and Vit_A_A below is its flag. The trailing _A marks the flag here
        ''' too, even though the amount's own name already ends in _A.
        ''' </summary>
        Public Property Vit_A() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_AColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_AColumn) = value
            End Set
        End Property
        
        Public Property Vit_A_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_A_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_A_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Vit_B12 follows the Single pattern. The getter converts on every call and does not
        ''' cache, so it always reflects the cell's present value.
        ''' </summary>
        Public Property Vit_B12() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_B12Column),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_B12Column) = value
            End Set
        End Property
        
        Public Property Vit_B12_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_B12_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_B12_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Vit_B6 behaves like Vit_B12. A row may hold either without the other, since each reads
        ''' its own column.
        ''' </summary>
        Public Property Vit_B6() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_B6Column),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_B6Column) = value
            End Set
        End Property
        
        Public Property Vit_B6_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_B6_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_B6_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Vit_C reads and writes a Single. Assigning Single.NaN is stored as given and reads back
        ''' as NaN, not as DBNull.
        ''' </summary>
        Public Property Vit_C() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_CColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_CColumn) = value
            End Set
        End Property
        
        Public Property Vit_C_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_C_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_C_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Vit_E follows the same read, convert and wrap sequence as the other amounts.
        ''' </summary>
        Public Property Vit_E() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_EColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_EColumn) = value
            End Set
        End Property
        
        Public Property Vit_E_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Vit_E_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Vit_E_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Zinc is the last amount accessor in this class. Like the rest, it throws on DBNull
        ''' rather than returning a default.
        ''' </summary>
        Public Property Zinc() As Single
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.ZincColumn),Single)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.ZincColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Zinc_A is read as a Boolean. It must be set explicitly or tested for DBNull before
        ''' reading.
        ''' </summary>
        Public Property Zinc_A() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableRecipe.Zinc_AColumn),Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableRecipe.Zinc_AColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataRow.IsNull returns True only when the Calcium cell holds DBNull. A stored 0 returns
        ''' False, so this is the test to run before reading the amount.
        ''' </summary>
        Public Function IsCalciumNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.CalciumColumn)
        End Function
        
        Public Sub SetCalciumNull()
            ' Convert.DBNull is DBNull.Value. After this call IsCalciumNull returns True. If the
            ' column does not allow DBNull, the row raises NoNullAllowedException instead of
            ' storing it.
            Me(Me.tableRecipe.CalciumColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This checks only the Calcium_A flag cell. After SetCalciumNull, this still returns
        ''' whatever it returned before, because each helper touches a single column.
        ''' </summary>
        Public Function IsCalcium_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Calcium_AColumn)
        End Function
        
        Public Sub SetCalcium_ANull()
            ' Clearing the flag leaves the Calcium amount untouched. Making both missing takes two
            ' calls, SetCalciumNull and SetCalcium_ANull.
            Me(Me.tableRecipe.Calcium_AColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' The test is on the Carbohydrt column exactly as named. It returns False for any stored
        ''' number, including 0.
        ''' </summary>
        Public Function IsCarbohydrtNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.CarbohydrtColumn)
        End Function
        
        Public Sub SetCarbohydrtNull()
            ' The Carbohydrt cell is returned to DBNull. Any later read of that amount through a
            ' typed getter would then throw until a value is assigned again.
            Me(Me.tableRecipe.CarbohydrtColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This checks the Carbohydrt_A flag cell independently of the amount.
        ''' </summary>
        Public Function IsCarbohydrt_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Carbohydrt_AColumn)
        End Function
        
        Public Sub SetCarbohydrt_ANull()
            Me(Me.tableRecipe.Carbohydrt_AColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This returns True only for DBNull in the Cholestrl column.
        ''' </summary>
        Public Function IsCholestrlNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.CholestrlColumn)
        End Function
        
        Public Sub SetCholestrlNull()
            ' Writing DBNull here goes through the same indexer as the typed setters, so the
            ' table's column change events fire for the clear just as for an ordinary assignment.
            Me(Me.tableRecipe.CholestrlColumn) = System.Convert.DBNull
        End Sub
        
        Public Function IsCholestrl_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Cholestrl_AColumn)
        End Function
        
        Public Sub SetCholestrl_ANull()
            Me(Me.tableRecipe.Cholestrl_AColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This tells a missing comment, which returns True, apart from an empty comment string "",
        ''' which returns False.
        ''' </summary>
        Public Function IsCommentNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.CommentColumn)
        End Function
        
        Public Sub SetCommentNull()
            ' The comment becomes DBNull rather than empty text. IsCommentNull then returns True.
            Me(Me.tableRecipe.CommentColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' A blank time stored as "" makes this return False. Only DBNull counts as missing.
        ''' </summary>
        Public Function IsCook_TimeNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Cook_TimeColumn)
        End Function
        
        Public Sub SetCook_TimeNull()
            ' This clears the cooking time cell to DBNull. Setting the text to "" would not make
            ' IsCook_TimeNull return True.
            Me(Me.tableRecipe.Cook_TimeColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This tests the Copper amount cell only. Its flag has the separate check IsCopper_ANull
        ''' below.
        ''' </summary>
        Public Function IsCopperNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.CopperColumn)
        End Function
        
        Public Sub SetCopperNull()
            Me(Me.tableRecipe.CopperColumn) = System.Convert.DBNull
        End Sub
        
        Public Function IsCopper_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Copper_AColumn)
        End Function
        
        Public Sub SetCopper_ANull()
            Me(Me.tableRecipe.Copper_AColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This tests the Energ_Fat column as named, returning True only for DBNull.
        ''' </summary>
        Public Function IsEnerg_FatNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Energ_FatColumn)
        End Function
        
        Public Sub SetEnerg_FatNull()
            ' Energ_Fat becomes DBNull, while its Energ_Fat_A flag keeps its value.
            Me(Me.tableRecipe.Energ_FatColumn) = System.Convert.DBNull
        End Sub
        
        Public Function IsEnerg_Fat_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Energ_Fat_AColumn)
        End Function
        
        Public Sub SetEnerg_Fat_ANull()
            Me(Me.tableRecipe.Energ_Fat_AColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This tests the Energ_Kcal cell. A stored 0 returns False, so zero energy still counts as
        ''' a recorded value.
        ''' </summary>
        Public Function IsEnerg_KcalNull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Energ_KcalColumn)
        End Function
        
        Public Sub SetEnerg_KcalNull()
            ' This returns the Energ_Kcal cell to DBNull.
            Me(Me.tableRecipe.Energ_KcalColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' This tests only the Energ_Kcal_A flag column. The Energ_Kcal amount is checked
        ''' separately by IsEnerg_KcalNull.
        ''' </summary>
        Public Function IsEnerg_Kcal_ANull() As Boolean
            Return Me.IsNull(Me.tableRecipe.Energ_Kcal_AColumn)
        End Function
        
    End Class
    
End Class
