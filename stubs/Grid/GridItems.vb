' Stands in for the grid's selectable items (GridItemBase, ActivateableGridItemBase), the
' selection strategies and the Selected collections.
Imports System.Drawing

Public MustInherit Class GridItemBase
    Inherits KeyedSubObjectBase
    Implements ISelectableItem

    Protected selectedValue As Boolean

    Public MustOverride ReadOnly Property Band() As UltraGridBand
    Friend MustOverride ReadOnly Property SelectChangeType() As SelectChangeCategory
    Friend MustOverride ReadOnly Property PivotOnRowScrollRegion() As Boolean
    Friend MustOverride ReadOnly Property PivotOnColScrollRegion() As Boolean
    Friend MustOverride ReadOnly Property ActivationResolved() As Activation
    Friend MustOverride ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
    Friend MustOverride Function GetOwningRow() As UltraGridRow

    Public Overridable Property Selected() As Boolean
        Get
            Return Me.selectedValue
        End Get
        Set(ByVal value As Boolean)
            Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
            If grid Is Nothing OrElse value = Me.selectedValue Then Return
            grid.ChangeItemSelection(Me, False, value)
        End Set
    End Property

    Friend Overridable Sub SetSelectedState(ByVal isSelected As Boolean)
        If Me.selectedValue <> isSelected Then
            Me.selectedValue = isSelected
            Me.NotifyPropChange(PropertyIds.Selected, Nothing)
        End If
    End Sub

    Friend MustOverride Sub AddToSelection(ByVal selection As Selected)
    Friend MustOverride Sub RemoveFromSelection(ByVal selection As Selected)

    Friend Overridable Function GetOwningColumn() As UltraGridColumn
        Return Nothing
    End Function

    Friend Overridable ReadOnly Property IsDisabled() As Boolean
        Get
            Return Me.ActivationResolved = Activation.Disabled
        End Get
    End Property

    Public Overridable ReadOnly Property IsTabStop() As Boolean Implements ISelectableItem.IsTabStop
        Get
            Return True
        End Get
    End Property

    Private ReadOnly Property IsSelected() As Boolean Implements ISelectableItem.IsSelected
        Get
            Return Me.Selected
        End Get
    End Property

    Friend Overridable Function TryActivate() As Boolean
        Return Me.IsDisabled
    End Function
End Class

Public MustInherit Class ActivateableGridItemBase
    Inherits GridItemBase

    Public MustOverride Function GetUIElement(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal verifyElements As Boolean) As UIElement

    Public Function GetUIElement() As UIElement
        Dim grid As UltraGridBase = Me.Band.Layout.Grid
        Return Me.GetUIElement(grid.ActiveRowScrollRegion, grid.ActiveColScrollRegion, True)
    End Function

    Public Function GetUIElement(ByVal verifyElements As Boolean) As UIElement
        Dim grid As UltraGridBase = Me.Band.Layout.Grid
        Return Me.GetUIElement(grid.ActiveRowScrollRegion, grid.ActiveColScrollRegion, verifyElements)
    End Function

    Public MustOverride Property Activated() As Boolean
    Friend MustOverride Function TryActivateWith(ByVal byMouse As Boolean) As Boolean
    Friend MustOverride Function TryActivateEdit(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean) As Boolean
    Friend MustOverride Function ActivateCore(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean, ByVal dropDown As Boolean) As Boolean

    Friend MustOverride Sub CopySelection(ByVal source As Selected, ByVal target As Selected)
    Friend MustOverride Sub ExtendSelection(ByRef selection As Selected, ByVal clearPrevious As Boolean, ByVal spanBands As Boolean, ByVal initialSelection As Selected)

    ' Repaints the item in every scroll region where it shows.
    Friend Sub InvalidateItem(ByVal recalc As Boolean)
        For Each rsr As RowScrollRegion In Me.Band.Layout.RowScrollRegions
            Me.InvalidateItem(rsr)
        Next
    End Sub

    Friend Sub InvalidateItem(ByVal rsr As RowScrollRegion)
        Dim layout As UltraGridLayout = Me.Band.Layout
        If Not layout.IsDisplayLayout OrElse layout.Grid Is Nothing OrElse rsr.Hidden Then Return
        Dim visRow As VisibleRow = rsr.FindVisibleRow(Me.GetOwningRow())
        If visRow Is Nothing Then Return
        Dim rect As New Rectangle(layout.DataArea.X, rsr.Origin + visRow.GetOrigin(), layout.DataArea.Width, visRow.Row.TotalHeight)
        Dim element As UIElement = Me.GetUIElement(rsr, Nothing, False)
        If element IsNot Nothing Then
            element.DirtyChildElements()
            rect = Rectangle.Union(rect, element.Rect)
        End If
        rsr.InvalidateRect(rect)
    End Sub

    Friend Sub RefreshCell()
        Me.InvalidateItem(True)
    End Sub

    Friend Sub RefreshDisplay()
        Me.InvalidateItem(True)
        Dim grid As UltraGridBase = Me.Band.Layout.Grid
        If grid IsNot Nothing AndAlso grid.Created Then grid.Update()
    End Sub

    ' Scrolls the item's row (and column) into view in the given regions.
    Friend Sub EnsureVisibleInRegions(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal exitEditMode As Boolean)
        Dim row As UltraGridRow = Me.GetOwningRow()
        If rsr IsNot Nothing AndAlso row IsNot Nothing Then rsr.ScrollRowIntoViewCore(row, exitEditMode)
        Dim column As UltraGridColumn = Me.GetOwningColumn()
        If csr IsNot Nothing AndAlso column IsNot Nothing Then csr.ScrollColIntoView(column)
    End Sub
End Class

' How items of one kind are selected: the framework strategy for the select type the band's
' override resolves to, with the grid as the selection manager.
Public Class SelectionStrategyBase
    Implements ISelectionStrategy

    Private _band As UltraGridBand
    Private _category As SelectChangeCategory
    Private _inner As ISelectionStrategy
    Private _innerType As SelectType = SelectType.Default

    Friend Sub New(ByVal band As UltraGridBand, ByVal category As SelectChangeCategory)
        Me._band = band
        Me._category = category
    End Sub

    Friend ReadOnly Property SelectType() As SelectType
        Get
            Select Case Me._category
                Case SelectChangeCategory.Cell : Return Me._band.SelectTypeCellResolved
                Case SelectChangeCategory.Column : Return Me._band.SelectTypeColResolved
                Case Else : Return Me._band.SelectTypeRowResolved
            End Select
        End Get
    End Property

    Private ReadOnly Property Inner() As ISelectionStrategy
        Get
            Dim type As SelectType = Me.SelectType
            If Me._inner Is Nothing OrElse type <> Me._innerType Then
                Dim manager As ISelectionManager = Me._band.Layout.Grid
                Select Case type
                    Case SelectType.None : Me._inner = New SelectionStrategyNone(manager)
                    Case SelectType.Single : Me._inner = New SelectionStrategySingle(manager)
                    Case SelectType.SingleAutoDrag : Me._inner = New SelectionStrategySingleAutoDrag(manager)
                    Case SelectType.ExtendedAutoDrag : Me._inner = New SelectionStrategyExtendedAutoDrag(manager)
                    Case Else : Me._inner = New SelectionStrategyExtended(manager)
                End Select
                Me._innerType = type
            End If
            Return Me._inner
        End Get
    End Property

    Public ReadOnly Property IsSingleSelect() As Boolean Implements ISelectionStrategy.IsSingleSelect
        Get
            Return Me.Inner.IsSingleSelect
        End Get
    End Property

    Public Function ProcessKeyBoardItem(ByVal item As ISelectableItem, ByVal shift As Boolean, ByVal control As Boolean) As Boolean Implements ISelectionStrategy.ProcessKeyBoardItem
        Return Me.Inner.ProcessKeyBoardItem(item, shift, control)
    End Function

    Public Function ProcessKeyBoardItem(ByVal item As ISelectableItem, ByVal shift As Boolean, ByVal control As Boolean, ByVal forceToggle As Boolean) As Boolean Implements ISelectionStrategy.ProcessKeyBoardItem
        Return Me.Inner.ProcessKeyBoardItem(item, shift, control, forceToggle)
    End Function

    Public Function OnMouseDown(ByVal item As ISelectableItem, ByRef msgInfo As MouseMessageInfo) As Boolean Implements ISelectionStrategy.OnMouseDown
        Return Me.Inner.OnMouseDown(item, msgInfo)
    End Function

    Public Function OnDragStart(ByVal item As ISelectableItem, ByRef msgInfo As MouseMessageInfo) As Boolean Implements ISelectionStrategy.OnDragStart
        Return Me.Inner.OnDragStart(item, msgInfo)
    End Function

    Public Sub OnMouseMove(ByVal item As ISelectableItem, ByRef msgInfo As MouseMessageInfo) Implements ISelectionStrategy.OnMouseMove
        Me.Inner.OnMouseMove(item, msgInfo)
    End Sub

    Public Sub OnMouseUp(ByVal item As ISelectableItem, ByRef msgInfo As MouseMessageInfo, ByVal dragged As Boolean) Implements ISelectionStrategy.OnMouseUp
        Me.Inner.OnMouseUp(item, msgInfo, dragged)
    End Sub
End Class

' The grid's current selection of rows, cells and column headers.
Public Class Selected
    Inherits SubObjectBase

    Private _rows As New SelectedRowsCollection()
    Private _cells As New SelectedCellsCollection()
    Private _columns As New SelectedColsCollection()

    Public ReadOnly Property Rows() As SelectedRowsCollection
        Get
            Return Me._rows
        End Get
    End Property

    Public ReadOnly Property Cells() As SelectedCellsCollection
        Get
            Return Me._cells
        End Get
    End Property

    Public ReadOnly Property Columns() As SelectedColsCollection
        Get
            Return Me._columns
        End Get
    End Property

    Friend Sub Add(ByVal item As GridItemBase)
        item.AddToSelection(Me)
    End Sub

    Friend Function AllItems() As GridItemBase()
        Dim items As New ArrayList()
        items.AddRange(Me._rows.ToArray())
        items.AddRange(Me._cells.ToArray())
        items.AddRange(Me._columns.ToArray())
        Return CType(items.ToArray(GetType(GridItemBase)), GridItemBase())
    End Function
End Class

Public MustInherit Class SelectedItemsCollectionBase
    Inherits SubObjectsCollectionBase

    Friend Shadows Function InternalAdd(ByVal item As Object) As Integer
        If Me.List.Contains(item) Then Return Me.List.IndexOf(item)
        Return MyBase.InternalAdd(item)
    End Function

    Friend Shadows Sub InternalAddRange(ByVal items As Object())
        For Each item As Object In items
            If item IsNot Nothing Then Me.InternalAdd(item)
        Next
    End Sub

    Friend Shadows Sub InternalRemove(ByVal item As Object)
        MyBase.InternalRemove(item)
    End Sub

    Public Shadows Function Contains(ByVal item As Object) As Boolean
        Return Me.List.Contains(item)
    End Function
End Class

Public Class SelectedRowsCollection
    Inherits SelectedItemsCollectionBase

    Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
        Get
            Return CType(Me.List(index), UltraGridRow)
        End Get
    End Property

    Friend Function ToArray() As UltraGridRow()
        Return CType(Me.List.ToArray(GetType(UltraGridRow)), UltraGridRow())
    End Function

    Public Shadows Function GetEnumerator() As RowEnumerator
        Return New RowEnumerator(Me)
    End Function
End Class

Public Class SelectedCellsCollection
    Inherits SelectedItemsCollectionBase

    Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
        Get
            Return CType(Me.List(index), UltraGridCell)
        End Get
    End Property

    Friend Function ToArray() As UltraGridCell()
        Return CType(Me.List.ToArray(GetType(UltraGridCell)), UltraGridCell())
    End Function

    Public Shadows Function GetEnumerator() As CellEnumerator
        Return New CellEnumerator(Me)
    End Function
End Class

Public Class SelectedColsCollection
    Inherits SelectedItemsCollectionBase

    Default Public ReadOnly Property Item(ByVal index As Integer) As ColumnHeader
        Get
            Return CType(Me.List(index), ColumnHeader)
        End Get
    End Property

    Friend Function ToArray() As ColumnHeader()
        Return CType(Me.List.ToArray(GetType(ColumnHeader)), ColumnHeader())
    End Function
End Class
