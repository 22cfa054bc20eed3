Imports System.ComponentModel

Imports System
Imports Infragistics.Shared

''' <summary>
'''    Collection of cells for a given <see cref="UltraGridRow"/>.
''' </summary>
''' <remarks>
'''    <p class="body">The cells collection contains one element for every column in the band and is unique to a given row. This collection is accessed through the <seealso cref="UltraGridRow.Cells"></seealso> property of the <seealso cref="UltraGridRow"></seealso> object.</p>
''' </remarks>
Public Class CellsCollection
    Inherits KeyedSubObjectsCollectionBase
    ''' <summary>
    ''' The row whose cells these are. The band, its columns and the column version are all
    ''' reached through this row.
    ''' </summary>
    Private owningRow As UltraGridRow
    ''' <summary>
    ''' Holds the band's ColumnsVersion as of the last sync. CheckStructure compares it with the
    ''' current value to decide whether the list must be rebuilt.
    ''' </summary>
    Private columnsVersion As Integer

    ''' <summary>
    '''    Constructor
    ''' </summary>
    '''
    ''' <param name="row">The row that this collection belongs to.</param>
    Public Sub New(ByVal row As UltraGridRow)
        Me.owningRow = row
        ' The version is taken now, but the list starts empty. The first CheckStructure
        ' therefore still resizes it, because the counts differ unless the band has no
        ' columns.
        Me.columnsVersion = row.Band.ColumnsVersion
    End Sub

    ''' <summary>
    ''' The contents of the cell collections cannot be directly changed by the user.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            ' Callers cannot add or remove cells. Slots are managed only by CheckStructure,
            ' and cells are created only by GetItem.
            Return True
        End Get
    End Property


    Friend ReadOnly Property Row() As UltraGridRow
        Get
            Return Me.owningRow
        End Get
    End Property

    ''' <summary>
    '''    Gets a <seealso cref="UltraGridCell"></seealso> via an index.
    ''' </summary>
    ''' <param name="index">The index in the collection to locate the object.</param>
    ''' <returns>Returns the <seealso cref="UltraGridCell"></seealso> for the given parameter.</returns>
    Public Default Overloads ReadOnly Property Item(ByVal index As Integer) As UltraGridCell

        Get
            ' Make sure the keys are generated and the list is in sync
            '
            Me.CheckStructure()

            ' GetItem creates the cell on first access, so an in-range index never returns
            ' Nothing.
            Return DirectCast(Me.GetItem(index), UltraGridCell)
        End Get


    End Property

    ''' <summary>
    '''    Gets a <seealso cref="UltraGridCell"></seealso> via a key value.
    ''' </summary>
    ''' <param name="key">The value of the <seealso cref="UltraGridCell.Key"></seealso> property of the <seealso cref="UltraGridCell"></seealso> to be returned.</param>
    ''' <returns>Returns the <seealso cref="UltraGridCell"></seealso> for the given parameter.</returns>
    Public Default Overloads ReadOnly Property Item(ByVal key As String) As UltraGridCell
        Get
            ' The sync runs again inside GetItem(key) through the column indexer, but that
            ' second call exits early because nothing has changed.
            Me.CheckStructure()

            ' The string goes to GetItem(key), which resolves the column in the band and then
            ' reads the cell by column.
            Return DirectCast(Me.GetItem(key), UltraGridCell)
        End Get
    End Property

    Friend Sub RefreshCells()
        Dim i As Integer
        ' This walks the raw list without calling CheckStructure, so it covers the slots as of
        ' the last sync.
        Dim count As Integer = Me.List.Count

        For i = 0 To count - 1

            Dim cell As UltraGridCell = DirectCast(Me.List(i), UltraGridCell)

            ' Only cells that were already created get their original value cleared. Empty
            ' slots are skipped, and no new cells are created.
            If Not (cell Is Nothing) Then
                cell.ClearOriginalValue()
            End If
        Next
    End Sub

    ''' <summary>
    '''    Column based indexer for the <seealso cref="CellsCollection"></seealso>.
    ''' </summary>
    ''' <remarks>
    '''    <p class="body">Returns the cell that belongs to the specified <seealso cref="UltraGridColumn"></seealso>.</p>
    ''' </remarks>
    ''' <param name="column">The <seealso cref="UltraGridColumn"></seealso> of the one to return.</param>
    ''' <returns>Returns the <seealso cref="UltraGridCell"></seealso> object specified.</returns>
    Public Default Overloads ReadOnly Property Item(ByVal column As UltraGridColumn) As UltraGridCell

        Get

            ' Make sure the keys are generated and the list is in sync
            '
            Me.CheckStructure()

            ' The cell's slot is the column's Index in the band's Columns collection, which
            ' CheckStructure keeps aligned with this list.
            Return DirectCast(Me.GetItem(column.Index), UltraGridCell)
        End Get

    End Property

    ''' <summary>
    '''    Determines if there is a cell vlue associated with the specified column.
    ''' </summary>
    ''' <param name="index">The index in the collection of the specifed column.</param>
    ''' <returns>Returns true if there is a cell value associated with the specified column, otherwise returns false.</returns>
    Public Function HasCell(ByVal index As Integer) As Boolean
        Me.CheckStructure()

        ' Returns True only when the cell object has already been created. Unlike Item, this
        ' never creates one.
        Return Not (Nothing Is Me.List.Item(index))

    End Function  'HasCell

    ''' <summary>
    '''    Determines if there is a cell value associated with the specified column.
    ''' </summary>
    ''' <param name="key">This key is that of the <seealso cref="UltraGridColumn"></seealso> in question.</param>
    ''' <returns>Returns true if there is a cell value associated with the specified column, otherwise returns false.</returns>
    Public Function HasCell(ByVal key As String) As Boolean
        ' The key is mapped to a position through the band's columns, which share positions
        ' with this list.
        Return Me.HasCell(Me.Row.Band.Columns.IndexOf(key))
    End Function  'HasCell

    ''' <summary>
    '''    Determines if there is a cell value associated with the specified column.
    ''' </summary>
    ''' <param name="column">This <seealso cref="UltraGridColumn"></seealso> is that in question.</param>
    ''' <returns>Returns true if there is a cell value associated with the specified column, otherwise returns false.</returns>
    Public Function HasCell(ByVal column As UltraGridColumn) As Boolean
        ' The column is looked up as an IKeyedSubObject in the band's Columns collection to
        ' find its position.
        Dim index As Integer = Me.Row.Band.Columns.IndexOf(CType(column, IKeyedSubObject))
        Return Me.HasCell(index)
    End Function  'HasCell


    ''' <summary>
    '''    Returns the index associated with a given string.
    ''' </summary>
    ''' <param name="key">The string to locate in the collection.</param>
    ''' <returns>Returns the index of the object with the key specified.</returns>
    Public Overrides Function IndexOf(ByVal key As String) As Integer
        ' Keys are column keys, so the positions are those of the band's Columns collection,
        ' and no cell needs to exist.
        Return Me.Row.Band.Columns.IndexOf(key)
    End Function  'IndexOf

    ''' <summary>
    '''    Returns the object associated with a given string.
    ''' </summary>
    ''' <param name="key">The key of the object to return.</param>
    ''' <returns>Returns the object associated with the key specified.</returns>
    Protected Overrides Function GetItem(ByVal key As String) As IKeyedSubObject
        ' Resolution goes through the column, so cell keys and column keys are the same.
        Dim column As UltraGridColumn = Me.Row.Band.Columns(key)

        Return DirectCast(Me.Item(column), IKeyedSubObject)
    End Function  'GetItem

    ''' <summary>
    '''    Returns the object associated with a given index.
    ''' </summary>
    ''' <param name="index">The index of the object to return.</param>
    ''' <returns>Returns the object associated with the index specified.</returns>
    Public Overrides Function GetItem(ByVal index As Integer) As Object
        ' This method does not call CheckStructure. The indexers, Count, All and GetEnumerator
        ' sync the list before slots are read.
        Dim cell As UltraGridCell = CType(Me.List(index), UltraGridCell)

        ' default is to create the cell on the fly
        '
        If cell Is Nothing Then
            ' An empty slot means the cell has not been needed yet, so it is built for the
            ' column at the same position.
            cell = New UltraGridCell(Me, Me.Row.Band.Columns(index))

            ' add a sub object property change notifications listener
            AddHandler cell.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler

            ' The new cell is stored so that later reads return the same instance.
            Me.List(index) = cell
        End If

        Return cell
    End Function 'GetItem

    ''' <summary>
    ''' Keeps one slot per band column, in column order, keeping cells that were already created
    ''' and padding the rest with Nothing.
    ''' </summary>
    Private Sub CheckStructure()
        ' Make sure the cell list is in sync with the Columns collection
        Dim columns As ColumnsCollection = Me.Row.Band.Columns
        Dim newCount As Integer = columns.Count
        Dim listCount As Integer = Me.List.Count

        ' If the counts and key versions equal, just exit
        If newCount = listCount AndAlso Me.columnsVersion = Me.Row.Band.ColumnsVersion Then
            ' Nothing has changed since the last sync: the column count and the column version
            ' are both the same.
            Return
        End If

        ' If the new count is zero just clear the list
        If newCount = 0 Then
            ' When the band has no columns, every cell is dropped.
            Me.InternalClear()
            Return
        End If

        ' we need to account for keys being out of sequence with regards
        ' to the indexes.
        Me.List.Capacity = Me.List.Count


        ' The loop moves each created cell to the slot given by its column's current Index,
        ' checking a slot again after any change. Empty slots are left alone.
        Dim j As Integer = 0


        While j < Me.List.Count

            If Not (Me.List(j) Is Nothing) Then
                ' If the cell's column is out of position, move it.
                Dim k As Integer = DirectCast(Me.List(j), UltraGridCell).Column.Index

                If k < 0 Then
                    ' A negative Index marks a cell whose column is no longer in the band. The
                    ' cell is dropped, and j steps back so the slot that moves in is checked
                    ' next.
                    Me.InternalRemove(j)
                    j = j - 1
                ElseIf k < j Then
                    ' The cell sits after its column's position, so the slot before it is
                    ' removed to shift it left. j is then set so the same cell is checked
                    ' again at its new position.
                    Me.InternalRemove(j - 1)
                    j = j - 2
                ElseIf k > j Then
                    ' The cell sits before its column's position, so Nothing is inserted ahead
                    ' of it. For example, with cells for columns 0 and 2 in [A, B] after a
                    ' column is inserted at 1, at j=1 B has Index 2, the list becomes [A,
                    ' Nothing, B], and B is in place when checked at j=2.
                    Me.List.Insert(j, Nothing)
                End If
            End If

            j = j + 1
        End While

        ' make the cell list equal the columns collection
        ' (i.e. increase it or decrease it to be in sync with columns collection)
        '---------------------------------------------------------------------------
        If newCount < Me.List.Count Then
            ' Trailing slots beyond the column count are dropped, together with any cells in
            ' them.
            Me.List.RemoveRange(newCount, Me.List.Count - newCount)
        Else


            Do While newCount > Me.List.Count
                ' Missing slots are padded with Nothing, and their cells are created on first
                ' access.
                Me.List.Add(Nothing)
            Loop
        End If

        ' Save off the column versions so we know when to call this
        ' again.
        '
        Me.columnsVersion = Me.owningRow.Band.ColumnsVersion
    End Sub  'CheckStructure


    ' keep in sync with the band keys collection
    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get
            ' The initial list size matches the band's column count.
            Return Me.Row.Band.Columns.Count
        End Get
    End Property

    ''' <summary>
    '''    Returns the objects in the collection.
    ''' </summary>
    ''' <value>Sets or gets all the objects in the collection.</value>
    Public Overrides Property All() As Object()
        Get
            Me.CheckStructure()

            ' Count syncs again, but it returns early right after the sync above.
            Dim array() As Object = New Object(Me.Count - 1) {}

            For i As Integer = 0 To Me.Count - 1
                ' GetItem creates every missing cell, so reading All materializes a cell for
                ' each column.
                array(i) = Me.GetItem(i)
            Next i

            Return array
        End Get

        Set(ByVal Value As Object())
            ' Replacing the contents is not allowed, which matches IsReadOnly.
            Throw New NotSupportedException
        End Set

    End Property

    ''' <summary>
    '''    Notification that a property of an object in the collection has been changed.
    ''' </summary>
    ''' <param name="propChange">Structure containing the property change information.</param>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        ' notify listeners of this collection that a property changed
        ' 
        MyBase.NotifyPropChange(PropertyIds.Cell, propChange)

    End Sub 'OnSubObjectPropChanged

    ''' <summary>
    '''    Returns an enumerator
    ''' </summary>
    ''' <returns>Returns a <seealso cref="CellEnumerator"></seealso>.</returns>
    Public Function GetEnumerator() As CellEnumerator

        ' Syncing first means the enumerator starts from a list that matches the band's
        ' columns.
        Me.CheckStructure()

        Return New CellEnumerator(Me)

    End Function

    ''' <summary>
    '''    Returns the number of cells in this collection.
    ''' </summary>
    ''' <value>Returns the number of cells in this collection.</value>
    '''<remarks>This property can be used to loop through cells in the collection using a For Next or For Each loop</remarks>
    Public Overrides ReadOnly Property Count() As Integer
        Get

            ' Syncing first makes Count equal to the band's column count.
            Me.CheckStructure()

            Return MyBase.Count
        End Get
    End Property

End Class  'CellsCollection
