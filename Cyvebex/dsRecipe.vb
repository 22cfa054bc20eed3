Partial Public Class dsRecipe
    Inherits DataSet

    Partial Public Class RecipeDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Defines the layout of an in-memory table of recipes, one row per recipe keyed by an
        ''' integer code, and gives typed access to each row's cells. InitClass builds the columns,
        ''' mostly pairs of a Single value and a Boolean column with the same name plus _A, then
        ''' makes Recipe_Cod a required, unique primary key. Rows come only through NewRecipeRow and
        ''' NewRowFromBuilder, so every row is a RecipeRow that keeps a reference to its table and
        ''' reads and writes cells through that table's column properties. The row-event overrides
        ''' pass each change or delete notice on as a typed event carrying the RecipeRow and its
        ''' action.
        ''' </summary>
        Private Sub InitClass()
            ' Every column field is assigned here, so this must run before any RecipeRow property
            ' is used; the properties reach their cells through these columns. The order of the
            ' Add calls fixes each column's ordinal: Calcium is 0 and Calcium_A is 1, and
            ' inserting a column anywhere shifts every ordinal after it. Code that reads cells by
            ' index depends on that order. A null expression makes the column plain stored data.
            ' MappingType.Element makes it a child element when the DataSet is written as XML.
            Me.columnCalcium = New DataColumn("Calcium", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCalcium)
            ' The _A columns pair each value with a Boolean flag. No default is set, so a new row
            ' holds DBNull here until a value is stored. Reading the flag before then throws
            ' rather than returning False.
            Me.columnCalcium_A = New DataColumn("Calcium_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCalcium_A)
            Me.columnCarbohydrt = New DataColumn("Carbohydrt", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCarbohydrt)
            Me.columnCarbohydrt_A = New DataColumn("Carbohydrt_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCarbohydrt_A)
            Me.columnCholestrl = New DataColumn("Cholestrl", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCholestrl)
            Me.columnCholestrl_A = New DataColumn("Cholestrl_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCholestrl_A)
            ' Comment, Cook_Time, Prep_Time and Preparat are free text. Times are therefore kept
            ' as strings, so nothing in this table can add, compare or sort them as durations.
            Me.columnComment = New DataColumn("Comment", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnComment)
            Me.columnCook_Time = New DataColumn("Cook_Time", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCook_Time)
            Me.columnCopper = New DataColumn("Copper", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCopper)
            Me.columnCopper_A = New DataColumn("Copper_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCopper_A)
            Me.columnEnerg_Fat = New DataColumn("Energ_Fat", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEnerg_Fat)
            Me.columnEnerg_Fat_A = New DataColumn("Energ_Fat_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEnerg_Fat_A)
            Me.columnEnerg_Kcal = New DataColumn("Energ_Kcal", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEnerg_Kcal)
            Me.columnEnerg_Kcal_A = New DataColumn("Energ_Kcal_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEnerg_Kcal_A)
            Me.columnFA_Mono = New DataColumn("FA_Mono", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFA_Mono)
            Me.columnFA_Mono_A = New DataColumn("FA_Mono_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFA_Mono_A)
            Me.columnFA_Poly = New DataColumn("FA_Poly", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFA_Poly)
            Me.columnFA_Poly_A = New DataColumn("FA_Poly_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFA_Poly_A)
            Me.columnFA_Sat = New DataColumn("FA_Sat", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFA_Sat)
            Me.columnFA_Sat_A = New DataColumn("FA_Sat_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFA_Sat_A)
            Me.columnFiber_TD = New DataColumn("Fiber_TD", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFiber_TD)
            Me.columnFiber_TD_A = New DataColumn("Fiber_TD_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFiber_TD_A)
            Me.columnFolate = New DataColumn("Folate", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFolate)
            Me.columnFolate_A = New DataColumn("Folate_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFolate_A)
            Me.columnIron = New DataColumn("Iron", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIron)
            Me.columnIron_A = New DataColumn("Iron_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIron_A)
            Me.columnMagnesium = New DataColumn("Magnesium", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMagnesium)
            Me.columnMagnesium_A = New DataColumn("Magnesium_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMagnesium_A)
            Me.columnManganese = New DataColumn("Manganese", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnManganese)
            Me.columnManganese_A = New DataColumn("Manganese_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnManganese_A)
            Me.columnNiacin = New DataColumn("Niacin", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNiacin)
            Me.columnNiacin_A = New DataColumn("Niacin_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNiacin_A)
            Me.columnPanto_acid = New DataColumn("Panto_acid", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPanto_acid)
            Me.columnPanto_acid_A = New DataColumn("Panto_acid_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPanto_acid_A)
            Me.columnPhosphorus = New DataColumn("Phosphorus", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPhosphorus)
            Me.columnPhosphorus_A = New DataColumn("Phosphorus_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPhosphorus_A)
            Me.columnPotassium = New DataColumn("Potassium", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPotassium)
            Me.columnPotassium_A = New DataColumn("Potassium_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPotassium_A)
            Me.columnPrep_Time = New DataColumn("Prep_Time", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPrep_Time)
            Me.columnPreparat = New DataColumn("Preparat", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPreparat)
            Me.columnProtein = New DataColumn("Protein", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProtein)
            Me.columnProtein_A = New DataColumn("Protein_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProtein_A)
            ' Recipe holds the recipe's text name. Uniqueness is enforced only on the code column
            ' below, so two rows may share the same Recipe text.
            Me.columnRecipe = New DataColumn("Recipe", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRecipe)
            ' Recipe_Cod is Int32, so codes run from -2147483648 to 2147483647. No auto-increment
            ' is set, so the caller must choose each code itself.
            Me.columnRecipe_Cod = New DataColumn("Recipe_Cod", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRecipe_Cod)
            Me.columnRiboflavin = New DataColumn("Riboflavin", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRiboflavin)
            Me.columnRiboflavin_A = New DataColumn("Riboflavin_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRiboflavin_A)
            ' Scaled and Servings are Int16, so they accept -32768 to 32767. Storing 40000 in
            ' either fails when the value is converted for the column, instead of being cut down
            ' to fit.
            Me.columnScaled = New DataColumn("Scaled", GetType(System.Int16), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnScaled)
            Me.columnSelenium = New DataColumn("Selenium", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSelenium)
            Me.columnSelenium_A = New DataColumn("Selenium_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSelenium_A)
            Me.columnServings = New DataColumn("Servings", GetType(System.Int16), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnServings)
            Me.columnSodium = New DataColumn("Sodium", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSodium)
            Me.columnSodium_A = New DataColumn("Sodium_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSodium_A)
            Me.columnSource = New DataColumn("Source", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSource)
            Me.columnSugar = New DataColumn("Sugar", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSugar)
            Me.columnSugar_A = New DataColumn("Sugar_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSugar_A)
            Me.columnThiamin = New DataColumn("Thiamin", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThiamin)
            Me.columnThiamin_A = New DataColumn("Thiamin_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThiamin_A)
            Me.columnTot_Lipid = New DataColumn("Tot_Lipid", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTot_Lipid)
            Me.columnTot_Lipid_A = New DataColumn("Tot_Lipid_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTot_Lipid_A)
            Me.columnVit_A = New DataColumn("Vit_A", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_A)
            Me.columnVit_A_A = New DataColumn("Vit_A_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_A_A)
            Me.columnVit_B12 = New DataColumn("Vit_B12", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_B12)
            Me.columnVit_B12_A = New DataColumn("Vit_B12_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_B12_A)
            Me.columnVit_B6 = New DataColumn("Vit_B6", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_B6)
            Me.columnVit_B6_A = New DataColumn("Vit_B6_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_B6_A)
            Me.columnVit_C = New DataColumn("Vit_C", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_C)
            Me.columnVit_C_A = New DataColumn("Vit_C_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_C_A)
            Me.columnVit_E = New DataColumn("Vit_E", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_E)
            Me.columnVit_E_A = New DataColumn("Vit_E_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVit_E_A)
            Me.columnZinc = New DataColumn("Zinc", GetType(System.Single), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnZinc)
            Me.columnZinc_A = New DataColumn("Zinc_A", GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnZinc_A)
            ' The True argument makes this constraint the table's primary key, so Rows.Find can
            ' look a recipe up by its code. It also means adding a second row with an existing
            ' code, for example two rows with code 12, throws a ConstraintException.
            Me.Constraints.Add(New System.Data.UniqueConstraint("Constraint1", New DataColumn() {Me.columnRecipe_Cod}, True))
            ' With nulls disallowed, a row from NewRecipeRow must get a Recipe_Cod before it is
            ' added to Rows, or the add fails. Setting Unique on the column matches the constraint
            ' added just above.
            Me.columnRecipe_Cod.AllowDBNull = False
            Me.columnRecipe_Cod.Unique = True
        End Sub

        ''' <summary>
        ''' NewRow calls back into NewRowFromBuilder, so the cast to RecipeRow always succeeds. The
        ''' row comes back detached: it is not in Rows until the caller adds it, and every cell,
        ''' Recipe_Cod included, starts as DBNull.
        ''' </summary>
        Public Function NewRecipeRow() As RecipeRow
            Return CType(Me.NewRow, RecipeRow)
        End Function

        ''' <summary>
        ''' This override is the single place rows are built, so every row the table creates is a
        ''' RecipeRow, whether it comes from NewRecipeRow or from the base class loading or
        ''' importing data.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New RecipeRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base DataTable which row class to use when it builds arrays of rows, so those
        ''' arrays hold RecipeRow elements.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(RecipeRow)
        End Function

        ''' <summary>
        ''' The base call comes first, so the untyped RowChanged handlers run before
        ''' RecipeRowChanged. The cast cannot fail because NewRowFromBuilder only creates RecipeRow
        ''' objects. e.Action tells a listener whether the row was added, changed, committed or
        ''' rolled back.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent RecipeRowChanged(Me, New RecipeRowChangeEvent(CType(e.Row, RecipeRow), e.Action))
        End Sub

        ''' <summary>
        ''' This fires before the new values are committed. An exception thrown by any handler,
        ''' untyped or typed, stops the change from being applied, so listeners can use it to reject
        ''' values.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent RecipeRowChanging(Me, New RecipeRowChangeEvent(CType(e.Row, RecipeRow), e.Action))
        End Sub

        ''' <summary>
        ''' By the time this runs, the row is already marked Deleted. Reading its current values,
        ''' including through the typed properties, throws, so listeners must ask for the original
        ''' version to see what was removed.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent RecipeRowDeleted(Me, New RecipeRowChangeEvent(CType(e.Row, RecipeRow), e.Action))
        End Sub

        ''' <summary>
        ''' This fires while the row still holds its data, so listeners that need the removed
        ''' recipe's values should read them here rather than in RecipeRowDeleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent RecipeRowDeleting(Me, New RecipeRowChangeEvent(CType(e.Row, RecipeRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove acts like Delete followed by AcceptChanges, so the row leaves the table at
        ''' once and no Deleted row is left behind for later saving. It throws ArgumentException if
        ''' the row is not in this table.
        ''' </summary>
        Public Sub RemoveRecipeRow(ByVal row As RecipeRow)
            Me.Rows.Remove(row)
        End Sub

    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Partial Public Class RecipeRow
        Inherits DataRow

        ''' <summary>
        ''' Being Friend, this is reached only through the table's NewRowFromBuilder. The base
        ''' constructor attaches the row to its table from the builder, which is why Me.Table can be
        ''' cast right after it.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableRecipe = CType(Me.Table, RecipeDataTable)
        End Sub

        ''' <summary>
        ''' Every typed property follows this pattern. The indexer returns DBNull.Value for an unset
        ''' cell, CType then throws InvalidCastException, and the getter rethrows it as
        ''' StrongTypingException with the original as inner exception. For example, a fresh row
        ''' from NewRecipeRow throws on Calcium until a value is stored. Setting a value on a row
        ''' that is in the table raises the changing and changed events through the overrides above.
        ''' </summary>
        Public Property Calcium() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.CalciumColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.CalciumColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' An unset flag throws instead of reading as False. A recipe whose Calcium is not
        ''' available must therefore have False stored here explicitly, or later reads fail.
        ''' </summary>
        Public Property Calcium_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Calcium_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Calcium_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Calcium. Single keeps about seven significant digits, so a stored
        ''' 123.45678 reads back as roughly 123.4568.
        ''' </summary>
        Public Property Carbohydrt() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.CarbohydrtColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.CarbohydrtColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Calcium_A: this reads the flag stored with Carbohydrt and throws while
        ''' the cell is still DBNull.
        ''' </summary>
        Public Property Carbohydrt_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Carbohydrt_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Carbohydrt_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the Cholestrl cell. An unset cell throws StrongTypingException
        ''' instead of returning 0.
        ''' </summary>
        Public Property Cholestrl() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.CholestrlColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.CholestrlColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with Cholestrl. The value and its flag are
        ''' separate cells, so setting one never fills in the other.
        ''' </summary>
        Public Property Cholestrl_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Cholestrl_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Cholestrl_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Converting DBNull to String in Visual Basic throws, so an empty Comment cell raises
        ''' StrongTypingException rather than returning an empty string. Callers that show the
        ''' comment must check for DBNull first.
        ''' </summary>
        Public Property Comment() As String
            Get
                Try
                    Return CType(Me(Me.tableRecipe.CommentColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableRecipe.CommentColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Cook_Time is whatever text was stored. This property neither parses nor checks it, so
        ''' any format passes through unchanged.
        ''' </summary>
        Public Property Cook_Time() As String
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Cook_TimeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableRecipe.Cook_TimeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the Copper cell with the same DBNull rule as the other Single
        ''' properties.
        ''' </summary>
        Public Property Copper() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.CopperColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.CopperColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with Copper. It throws until a Boolean has been
        ''' stored.
        ''' </summary>
        Public Property Copper_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Copper_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Copper_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Energ_Fat is a Single cell of its own. This property only stores and returns it; no
        ''' other column is used to compute it.
        ''' </summary>
        Public Property Energ_Fat() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Energ_FatColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.Energ_FatColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with Energ_Fat. An unset value throws instead of
        ''' reading as False.
        ''' </summary>
        Public Property Energ_Fat_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Energ_Fat_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Energ_Fat_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Energ_Kcal is stored as given, just like the other nutrient values. This property does
        ''' not convert or check the number.
        ''' </summary>
        Public Property Energ_Kcal() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Energ_KcalColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.Energ_KcalColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with Energ_Kcal, following the same DBNull rule.
        ''' </summary>
        Public Property Energ_Kcal_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Energ_Kcal_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Energ_Kcal_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' FA_Mono, FA_Poly and FA_Sat are separate cells. This property does not check them
        ''' against Tot_Lipid or each other.
        ''' </summary>
        Public Property FA_Mono() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.FA_MonoColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.FA_MonoColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with FA_Mono. It throws while unset.
        ''' </summary>
        Public Property FA_Mono_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.FA_Mono_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.FA_Mono_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes FA_Poly as a Single, with the same DBNull rule as the other value
        ''' properties.
        ''' </summary>
        Public Property FA_Poly() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.FA_PolyColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.FA_PolyColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with FA_Poly. An unset value throws instead of
        ''' reading as False.
        ''' </summary>
        Public Property FA_Poly_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.FA_Poly_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.FA_Poly_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes FA_Sat, the third fat column in this row.
        ''' </summary>
        Public Property FA_Sat() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.FA_SatColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.FA_SatColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with FA_Sat. Storing the value does not set the
        ''' flag.
        ''' </summary>
        Public Property FA_Sat_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.FA_Sat_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.FA_Sat_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes Fiber_TD with the same DBNull rule as the other Single properties.
        ''' </summary>
        Public Property Fiber_TD() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Fiber_TDColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.Fiber_TDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with Fiber_TD. It throws until set.
        ''' </summary>
        Public Property Fiber_TD_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Fiber_TD_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Fiber_TD_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the Folate cell. Negative or very large numbers pass unchecked
        ''' because the column has no range constraint.
        ''' </summary>
        Public Property Folate() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.FolateColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.FolateColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with Folate, following the same DBNull rule.
        ''' </summary>
        Public Property Folate_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Folate_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Folate_AColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the Iron cell. Like every value property here, it is a single
        ''' stored number with no per-serving calculation.
        ''' </summary>
        Public Property Iron() As Single
            Get
                Try
                    Return CType(Me(Me.tableRecipe.IronColumn), Single)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Single)
                Me(Me.tableRecipe.IronColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This reads and writes the flag paired with Iron. An unset flag throws
        ''' StrongTypingException, so store False explicitly when the value is not available.
        ''' </summary>
        Public Property Iron_A() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableRecipe.Iron_AColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableRecipe.Iron_AColumn) = value
            End Set
        End Property

    End Class

End Class
