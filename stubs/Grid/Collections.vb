' Stands in for the grid's columns and rows collections: band columns by key or index, the sorted
' columns, and the rows kept in step with the bound list (order, sorting, hiding, visible indexes).
Imports System.ComponentModel

Public Class ColumnsCollection
    Inherits KeyedSubObjectsCollectionBase

    Private _band As UltraGridBand

    Friend Sub New(ByVal band As UltraGridBand)
        Me._band = band
    End Sub

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._band
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
        Get
            Return CType(Me.List(index), UltraGridColumn)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal key As String) As UltraGridColumn
        Get
            Return CType(Me.GetItem(key), UltraGridColumn)
        End Get
    End Property

    ' Adds an unbound column.
    Public Overridable Function Add(ByVal key As String) As UltraGridColumn
        Dim column As New UltraGridColumn(Me._band, key)
        Me.InternalAdd(column)
        Me._band.OnColumnsChanged()
        Return column
    End Function

    Friend Function AddBound(ByVal descriptor As PropertyDescriptor) As UltraGridColumn
        Dim column As New UltraGridColumn(Me._band, descriptor.Name)
        column.SetPropertyDescriptor(descriptor)
        Me.InternalAdd(column)
        Me._band.OnColumnsChanged()
        Return column
    End Function

    Public Overridable Sub Remove(ByVal column As UltraGridColumn)
        If Not Me.List.Contains(column) Then Return
        Me.InternalRemove(column)
        Me._band.OnColumnsChanged()
    End Sub

    Friend Function ToArray() As UltraGridColumn()
        Return CType(Me.List.ToArray(GetType(UltraGridColumn)), UltraGridColumn())
    End Function
End Class

' The columns the band's rows are sorted by, in sort order; the columns stay in the band's collection.
Public Class SortedColumnsCollection
    Inherits ColumnsCollection

    Friend Sub New(ByVal band As UltraGridBand)
        MyBase.New(band)
    End Sub

    Public Overrides ReadOnly Property AllowDuplicateKeys() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overloads Sub Add(ByVal column As UltraGridColumn)
        If Not Me.List.Contains(column) Then Me.List.Add(column)
    End Sub

    Public Overrides Sub Remove(ByVal column As UltraGridColumn)
        Me.List.Remove(column)
    End Sub
End Class

Public Class RowsCollection
    Inherits KeyedSubObjectsCollectionBase
    Implements IEnumerable

    Private _band As UltraGridBand
    Private _parentRow As UltraGridRow
    Private _dirty As Boolean = True
    Private _needsSort As Boolean = True
    Private _visibleRows As ArrayList
    Private _summaryValues As SummaryValuesCollection

    Friend Sub New(ByVal band As UltraGridBand, ByVal parentRow As UltraGridRow)
        Me._band = band
        Me._parentRow = parentRow
    End Sub

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._band
        End Get
    End Property

    Public ReadOnly Property ParentRow() As UltraGridRow
        Get
            Return Me._parentRow
        End Get
    End Property

    Public Overrides ReadOnly Property AllowDuplicateKeys() As Boolean
        Get
            Return True
        End Get
    End Property

#Region "Synchronising with the list"
    Friend Sub InitializeRows()
        Me._dirty = True
        Me._needsSort = True
    End Sub

    ' Re-reads the rows from the list; a reload also re-sorts them.
    Friend Sub Refresh(ByVal refreshAction As RefreshRow, ByVal remapUnBindHandler As Boolean)
        Me._dirty = True
        If refreshAction = RefreshRow.ReloadData Then Me._needsSort = True
        If refreshAction = RefreshRow.FireInitializeRow OrElse refreshAction = RefreshRow.ReloadData Then Me.EnsureSynced()
    End Sub

    Friend Sub OnListChanged(ByVal e As ListChangedEventArgs)
        Select Case e.ListChangedType
            Case ListChangedType.ItemChanged
                Return
            Case ListChangedType.Reset
                Me._needsSort = True
                ' A reset list (AcceptChanges) gives the grid new rows: none stays selected or active.
                Dim grid As UltraGrid = TryCast(Me._band.Layout.Grid, UltraGrid)
                If grid IsNot Nothing AndAlso Me._parentRow Is Nothing Then
                    grid.TryClearRowSelection()
                    If grid.ActiveRow IsNot Nothing AndAlso grid.ActiveRow.Band Is Me._band Then grid.SetActiveRow(Nothing, False)
                End If
        End Select
        Me._dirty = True
    End Sub

    Friend Sub DirtyAllRows()
        Me._dirty = True
    End Sub

    Friend Sub DirtyVisibleRows()
        Me._visibleRows = Nothing
    End Sub

    ' The key a list item keeps while the list changes: a view's row is known by its data row.
    Private Shared Function KeyOf(ByVal item As Object) As Object
        Dim view As System.Data.DataRowView = TryCast(item, System.Data.DataRowView)
        Return If(view Is Nothing, item, CObj(view.Row))
    End Function

    ' Matches the rows to the list items: existing rows keep their objects (and their state),
    ' new items get rows at the end, rows whose item went are dropped.
    Friend Sub EnsureSynced()
        If Not Me._dirty Then Return
        Me._dirty = False
        Dim list As IList = If(Me._parentRow Is Nothing, Me._band.List, Nothing)
        Dim existing As New Hashtable()
        For Each row As UltraGridRow In Me.List
            If row.ListObject IsNot Nothing AndAlso Not existing.ContainsKey(KeyOf(row.ListObject)) Then existing(KeyOf(row.ListObject)) = row
        Next
        Dim listOrder As New ArrayList()
        Dim added As New ArrayList()
        If list IsNot Nothing Then
            For i As Integer = 0 To list.Count - 1
                Dim item As Object = list(i)
                Dim key As Object = KeyOf(item)
                Dim row As UltraGridRow = CType(existing(key), UltraGridRow)
                If row Is Nothing Then
                    row = New UltraGridRow(Me._band, i, Me)
                    added.Add(row)
                Else
                    existing.Remove(key)
                End If
                row.SetListObject(item, i)
                listOrder.Add(row)
            Next
        End If
        For Each removed As UltraGridRow In existing.Values
            removed.OnRemoved()
        Next
        Dim order As New ArrayList()
        If Me._needsSort OrElse Me._band.SortedColumns.Count = 0 Then
            order = listOrder
        Else
            For Each row As UltraGridRow In Me.List
                If listOrder.Contains(row) Then order.Add(row)
            Next
            order.AddRange(added)
        End If
        Me.List.Clear()
        Me.List.AddRange(order)
        If Me._needsSort Then Me.SortCore()
        Me._needsSort = False
        Me.Renumber()
        For Each row As UltraGridRow In added
            Me._band.Layout.Grid.FireInitializeRow(New InitializeRowEventArgs(row, False))
        Next
    End Sub

    Private Sub Renumber()
        For i As Integer = 0 To Me.List.Count - 1
            CType(Me.List(i), UltraGridRow).SetIndex(i)
        Next
        Me._visibleRows = Nothing
    End Sub

    ' Sorts the rows by the band's sorted columns; rows that compare equal keep the list order.
    Friend Sub Sort()
        Me.EnsureSynced()
        Me.SortCore()
        Me.Renumber()
    End Sub

    Private Sub SortCore()
        Dim sorted As UltraGridColumn() = Me._band.SortedColumns.ToArray()
        Dim rows As UltraGridRow() = CType(Me.List.ToArray(GetType(UltraGridRow)), UltraGridRow())
        If sorted.Length = 0 Then
            Array.Sort(rows, Function(a, b) a.ListIndex.CompareTo(b.ListIndex))
        Else
            Dim ordered As List(Of UltraGridRow) = New List(Of UltraGridRow)(rows)
            ordered.Sort(Function(a, b) CompareRows(a, b, sorted))
            rows = ordered.ToArray()
        End If
        Me.List.Clear()
        Me.List.AddRange(rows)
    End Sub

    Private Shared Function CompareRows(ByVal a As UltraGridRow, ByVal b As UltraGridRow, ByVal sorted As UltraGridColumn()) As Integer
        For Each column As UltraGridColumn In sorted
            Dim result As Integer
            If column.SortComparer IsNot Nothing Then
                result = column.SortComparer.Compare(a.Cells(column), b.Cells(column))
            Else
                result = CompareValues(a.Cells(column).Value, b.Cells(column).Value)
            End If
            If column.SortIndicator = SortIndicator.Descending Then result = -result
            If result <> 0 Then Return result
        Next
        Return a.ListIndex.CompareTo(b.ListIndex)
    End Function

    ' Orders two cell values: nulls first, then by value (strings ignoring case).
    Friend Shared Function CompareValues(ByVal x As Object, ByVal y As Object) As Integer
        Dim xNull As Boolean = x Is Nothing OrElse TypeOf x Is DBNull
        Dim yNull As Boolean = y Is Nothing OrElse TypeOf y Is DBNull
        If xNull OrElse yNull Then Return If(xNull, 0, 1) - If(yNull, 0, 1)
        If TypeOf x Is String AndAlso TypeOf y Is String Then Return String.Compare(CStr(x), CStr(y), StringComparison.CurrentCultureIgnoreCase)
        If x.GetType() IsNot y.GetType() AndAlso TypeOf x Is IConvertible AndAlso TypeOf y Is IConvertible Then
            Try
                Return Convert.ToDecimal(x).CompareTo(Convert.ToDecimal(y))
            Catch ex As Exception
            End Try
        End If
        If TypeOf x Is IComparable Then Return CType(x, IComparable).CompareTo(y)
        Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCulture)
    End Function

    ' Moves the row to its place in the current sort order.
    Friend Sub RefreshSortPosition(ByVal row As UltraGridRow)
        Me.EnsureSynced()
        Dim sorted As UltraGridColumn() = Me._band.SortedColumns.ToArray()
        Me.List.Remove(row)
        Dim index As Integer = 0
        While index < Me.List.Count AndAlso CompareRows(CType(Me.List(index), UltraGridRow), row, sorted) <= 0
            index += 1
        End While
        Me.List.Insert(index, row)
        Me.Renumber()
    End Sub

    ' Commits the pending edits of every row to the list.
    Friend Sub UpdateAll()
        For Each row As UltraGridRow In Me.List.ToArray()
            If row.IsStillValid Then row.Update()
        Next
    End Sub
#End Region

#Region "Access"
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Me.EnsureSynced()
            Return MyBase.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
        Get
            Me.EnsureSynced()
            Return CType(Me.List(index), UltraGridRow)
        End Get
    End Property

    Public Overrides Function GetItem(ByVal index As Integer) As Object
        Return Me.Item(index)
    End Function

    Public Shadows Function GetEnumerator() As RowEnumerator
        Me.EnsureSynced()
        Return New RowEnumerator(Me)
    End Function

    Private Function GetListEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.GetEnumerator()
    End Function

    Friend Function IndexOfRow(ByVal row As UltraGridRow) As Integer
        Me.EnsureSynced()
        Return Me.List.IndexOf(row)
    End Function

    Private ReadOnly Property VisibleRows() As ArrayList
        Get
            Me.EnsureSynced()
            If Me._visibleRows Is Nothing Then
                Me._visibleRows = New ArrayList()
                For Each row As UltraGridRow In Me.List
                    row.SetVisibleIndex(If(row.HiddenResolved, -1, Me._visibleRows.Count))
                    If Not row.HiddenResolved Then Me._visibleRows.Add(row)
                Next
            End If
            Return Me._visibleRows
        End Get
    End Property

    Public ReadOnly Property VisibleRowCount() As Integer
        Get
            Return Me.VisibleRows.Count
        End Get
    End Property

    Public Function GetRowAtVisibleIndex(ByVal visibleIndex As Integer) As UltraGridRow
        Dim rows As ArrayList = Me.VisibleRows
        If visibleIndex < 0 OrElse visibleIndex >= rows.Count Then Return Nothing
        Return CType(rows(visibleIndex), UltraGridRow)
    End Function

    Friend Function GetVisibleIndex(ByVal row As UltraGridRow) As Integer
        If Me.VisibleRows Is Nothing Then Return -1
        Return row.CachedVisibleIndex
    End Function

    Public Function GetRowWithListIndex(ByVal listIndex As Integer) As UltraGridRow
        Me.EnsureSynced()
        For Each row As UltraGridRow In Me.List
            If row.ListIndex = listIndex Then Return row
        Next
        Return Nothing
    End Function

    Friend Function GetFirstVisibleRow() As UltraGridRow
        Return Me.GetRowAtVisibleIndex(0)
    End Function

    Friend ReadOnly Property IsGroupByRows() As Boolean
        Get
            Return Me.Count > 0 AndAlso TypeOf Me(0) Is UltraGridGroupByRow
        End Get
    End Property

    Public ReadOnly Property SummaryValues() As SummaryValuesCollection
        Get
            If Me._summaryValues Is Nothing Then Me._summaryValues = New SummaryValuesCollection()
            Return Me._summaryValues
        End Get
    End Property

    Friend ReadOnly Property HasSummaryValues() As Boolean
        Get
            Return Me._summaryValues IsNot Nothing AndAlso Me._summaryValues.Count > 0
        End Get
    End Property

    ' Card view shows the rows as cards; scrolling one into view scrolls its row into view.
    Friend Sub ScrollCardIntoView(ByVal row As UltraGridRow, ByVal rsr As RowScrollRegion)
        rsr.EnsureRowVisible(row, False)
    End Sub

    Friend Sub ScrollCardIntoView(ByVal row As UltraGridRow, ByVal csr As ColScrollRegion)
        row.Layout.ActiveRowScrollRegion.EnsureRowVisible(row, False)
    End Sub
#End Region
End Class
