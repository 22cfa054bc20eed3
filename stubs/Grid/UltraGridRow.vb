' Stands in for the grid's row (UltraGridRow): one item of the bound list, with its cells, values
' read and written through the list item, edits committed by Update, activation, selection,
' hiding, deleting and appearance.
Imports System.ComponentModel
Imports System.Drawing

Public Class UltraGridRow
    Inherits ActivateableGridItemBase
    Implements IScrollableChildBand

    Private _band As UltraGridBand
    Private _parentCollection As RowsCollection
    Private _listIndex As Integer
    Private _listObject As Object
    Private _cells As CellsCollection
    Private _index As Integer = -1
    Private _visibleIndex As Integer = -1
    Private _hidden As Boolean
    Private _removed As Boolean
    Private _editing As Boolean
    Private _dataChanged As Boolean
    Private _height As Integer
    Private _expanded As Boolean = True
    Private _description As String
    Private _appearanceHolder As AppearanceHolder
    Private _scrollableRowCountManager As ScrollableRowCountManager
    Protected childBandsCollection As ChildBandsCollection
    Friend rowInitialized As Boolean
    Friend firingInitializeRowEvent As Boolean

    Friend Sub New(ByVal band As UltraGridBand, ByVal listIndex As Integer, ByVal parentCollection As RowsCollection)
        Me._band = band
        Me._listIndex = listIndex
        Me._parentCollection = parentCollection
    End Sub

#Region "Structure"
    Public Overrides ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._band
        End Get
    End Property

    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me._band.Layout
        End Get
    End Property

    Public ReadOnly Property ParentCollection() As RowsCollection
        Get
            Return Me._parentCollection
        End Get
    End Property

    Public ReadOnly Property ParentRow() As UltraGridRow
        Get
            Return If(Me._parentCollection Is Nothing, Nothing, Me._parentCollection.ParentRow)
        End Get
    End Property

    Friend ReadOnly Property ParentChildBand() As UltraGridChildBand
        Get
            Dim parent As UltraGridRow = Me.ParentRow
            If parent Is Nothing Then Return Nothing
            Return parent.ChildBands(Me._band)
        End Get
    End Property

    Public Overridable ReadOnly Property ChildBands() As ChildBandsCollection
        Get
            If Me.childBandsCollection Is Nothing Then Me.childBandsCollection = New ChildBandsCollection(Me)
            Return Me.childBandsCollection
        End Get
    End Property

    Public Overridable ReadOnly Property Cells() As CellsCollection
        Get
            If Me._cells Is Nothing Then
                Me._cells = New CellsCollection(Me)
                AddHandler Me._cells.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If
            Return Me._cells
        End Get
    End Property

    Friend Function HasCell(ByVal column As UltraGridColumn) As Boolean
        Return Me._cells IsNot Nothing AndAlso column.Index >= 0 AndAlso column.Index < Me._cells.Count AndAlso Me._cells.HasCell(column)
    End Function

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        If propChange.Source Is Me._appearanceHolder Then
            Me.InvalidateItem(True)
            Me.NotifyPropChange(PropertyIds.Appearance, propChange)
        Else
            Me.NotifyPropChange(PropertyIds.Cells, propChange)
        End If
    End Sub

    ' The row's position in its collection (sorted order).
    Public ReadOnly Property Index() As Integer
        Get
            If Me._parentCollection IsNot Nothing Then Me._parentCollection.IndexOfRow(Me)
            Return Me._index
        End Get
    End Property

    Friend Sub SetIndex(ByVal index As Integer)
        Me._index = index
    End Sub

    ' The position among the rows that are not hidden; -1 for a hidden row.
    Public ReadOnly Property VisibleIndex() As Integer
        Get
            If Me._parentCollection Is Nothing OrElse Me._removed Then Return -1
            Return Me._parentCollection.GetVisibleIndex(Me)
        End Get
    End Property

    Friend ReadOnly Property CachedVisibleIndex() As Integer
        Get
            Return Me._visibleIndex
        End Get
    End Property

    Friend Sub SetVisibleIndex(ByVal index As Integer)
        Me._visibleIndex = index
    End Sub

    Friend ReadOnly Property ScrollPosition() As Integer
        Get
            Return Me.VisibleIndex
        End Get
    End Property

    Public ReadOnly Property ListIndex() As Integer
        Get
            Return If(Me._removed, -1, Me._listIndex)
        End Get
    End Property

    Public ReadOnly Property ListObject() As Object
        Get
            Return Me._listObject
        End Get
    End Property

    Friend Sub SetListObject(ByVal item As Object, ByVal listIndex As Integer)
        Me._listObject = item
        Me._listIndex = listIndex
    End Sub

    ' The list item at the row's list index was replaced; the row shows the new one.
    Friend Sub bbn()
        If Me._band.List IsNot Nothing AndAlso Me._listIndex >= 0 AndAlso Me._listIndex < Me._band.List.Count Then Me._listObject = Me._band.List(Me._listIndex)
        If Me._cells IsNot Nothing Then Me._cells.RefreshCells()
        Me.InvalidateItem(True)
    End Sub

    Public Overridable ReadOnly Property IsStillValid() As Boolean
        Get
            Return Not Me._removed
        End Get
    End Property

    ' The row's item left the list: it stops being active or selected.
    Friend Sub OnRemoved()
        Me._removed = True
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If Me.Selected AndAlso grid IsNot Nothing Then grid.ChangeItemSelection(Me, False, False)
        If grid IsNot Nothing AndAlso grid.ActiveCell IsNot Nothing AndAlso grid.ActiveCell.Row Is Me Then grid.SetActiveCell(Nothing)
        If Me.Layout.Grid.ActiveRow Is Me OrElse Me.Layout.Grid.TempActiveRow Is Me Then Me.Layout.Grid.SetActiveRow(Nothing, False)
        For Each rsr As RowScrollRegion In Me.Layout.RowScrollRegions
            rsr.ReplaceRemovedTopRow(Me)
        Next
    End Sub
#End Region

#Region "Values and updating"
    ' The bound column's value in the list item; an unbound column's value held by its cell.
    Friend Function GetCellValue(ByVal column As UltraGridColumn) As Object
        If column.IsBound Then
            If Me._listObject Is Nothing Then Return Nothing
            Return column.PropertyDescriptor.GetValue(Me._listObject)
        End If
        If Me.HasCell(column) Then Return Me._cells(column).Value
        Return Nothing
    End Function

    ' Writes a cell's value after BeforeCellUpdate (which may cancel it) and raises AfterCellUpdate.
    Friend Sub SetCellValue(ByVal cell As UltraGridCell, ByVal value As Object)
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid IsNot Nothing Then
            Dim e As New BeforeCellUpdateEventArgs(cell, value)
            grid.RaiseGridEvent(GridEventIds.BeforeCellUpdate, e)
            If e.Cancel Then Return
        End If
        Dim column As UltraGridColumn = cell.Column
        Dim original As Object = cell.OriginalValue
        If column.IsBound Then
            Me.BeginEditCore()
            If value Is Nothing Then value = DBNull.Value
            column.PropertyDescriptor.SetValue(Me._listObject, column.ConvertToDataType(value))
            cell.SetDataChanged(True)
        Else
            ' An unbound value has nothing to commit to the list.
            cell.UnboundData.Current = value
        End If
        cell.InvalidateItem(True)
        If grid IsNot Nothing Then grid.RaiseGridEvent(GridEventIds.AfterCellUpdate, New CellEventArgs(cell))
    End Sub

    ' Starts an edit of the list item (it is committed by Update).
    Private Sub BeginEditCore()
        If Me._editing Then Return
        Dim editable As IEditableObject = TryCast(Me._listObject, IEditableObject)
        If editable IsNot Nothing Then editable.BeginEdit()
        Me._editing = True
    End Sub

    ' Commits the row's pending edit to the list; False when the list refused it.
    Public Overridable Function Update() As Boolean
        If Me._editing Then
            Dim editable As IEditableObject = TryCast(Me._listObject, IEditableObject)
            Try
                If editable IsNot Nothing Then editable.EndEdit()
            Catch ex As Exception
                Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
                If grid Is Nothing Then Throw
                grid.RaiseDataError(New DataErrorInfo(ex, Nothing, Me, Nothing, DataErrorSource.RowUpdate, ex.Message))
                Return False
            End Try
            Me._editing = False
        End If
        If Me._cells IsNot Nothing Then
            For Each cell As UltraGridCell In Me._cells.All
                ' A cell still in edit mode keeps the value it had before the edit.
                If Not cell.IsInEditMode Then cell.ClearOriginalValue()
                cell.CommitUnboundData()
                cell.SetDataChanged(False)
            Next
        End If
        Me._dataChanged = False
        Return True
    End Function

    ' Throws away the row's pending edit.
    Public Sub CancelUpdate()
        If Me._editing Then
            Dim editable As IEditableObject = TryCast(Me._listObject, IEditableObject)
            If editable IsNot Nothing Then editable.CancelEdit()
            Me._editing = False
        End If
        If Me._cells IsNot Nothing Then
            For Each cell As UltraGridCell In Me._cells.All
                cell.RejectUnboundData()
            Next
        End If
        Me._dataChanged = False
        Me.InvalidateItem(True)
    End Sub

    Public ReadOnly Property DataChanged() As Boolean
        Get
            Return Me._dataChanged
        End Get
    End Property

    Friend Sub SetDataChanged(ByVal changed As Boolean)
        Me._dataChanged = changed
    End Sub

    Friend Sub OnCellValueCommitted()
        Me._dataChanged = True
    End Sub

    ' The cell entering edit mode takes its original value now.
    Friend Sub OnCellEnterEditMode()
        Me.BeginEditCore()
        Dim cell As UltraGridCell = Me.Layout.CellInEditMode
        If cell IsNot Nothing AndAlso cell.Row Is Me Then
            cell.ClearOriginalValue()
            Dim original As Object = cell.OriginalValue ' read now, so it is cached
        End If
    End Sub

    Friend ReadOnly Property IsAddRow() As Boolean
        Get
            Dim view As System.Data.DataRowView = TryCast(Me._listObject, System.Data.DataRowView)
            Return view IsNot Nothing AndAlso view.IsNew
        End Get
    End Property

    ' A sample value of the type for the designer.
    Friend Function GetDesignTimeValue(ByVal type As Type) As Object
        If type Is GetType(String) Then Return Me._band.Key
        If type IsNot Nothing AndAlso type.IsValueType Then Return Activator.CreateInstance(type)
        Return Nothing
    End Function

    Public Function Delete() As Boolean
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then Return False
        Return grid.DeleteRows(New UltraGridRow() {Me}, True)
    End Function

    ' Removes the row's item from the bound list.
    Friend Sub DeleteFromList()
        Me._parentCollection.EnsureSynced()
        If Me._removed Then Return
        If Me._editing Then Me.Update()
        Dim view As System.Data.DataRowView = TryCast(Me._listObject, System.Data.DataRowView)
        If view IsNot Nothing Then
            view.Delete()
        Else
            Me._band.List.RemoveAt(Me._listIndex)
        End If
        Me._parentCollection.DirtyAllRows()
        Me._parentCollection.EnsureSynced()
    End Sub

    Public Overridable Sub RefreshSortPosition()
        If Me._parentCollection IsNot Nothing Then Me._parentCollection.RefreshSortPosition(Me)
        Me.Layout.DirtyScrollRegions(True)
    End Sub

    Friend Overridable Sub RaiseInitializeGroupByRow()
        Me.firingInitializeRowEvent = True
        Try
            Me.Layout.Grid.FireInitializeRow(New InitializeRowEventArgs(Me, Me.rowInitialized))
        Finally
            Me.firingInitializeRowEvent = False
        End Try
        Me.rowInitialized = True
    End Sub

    Friend ReadOnly Property InInitializeRowEvent() As Boolean
        Get
            Return Me.firingInitializeRowEvent
        End Get
    End Property

    Public Overridable Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Me._description = value
            Me.NotifyPropChange(PropertyIds.Description)
        End Set
    End Property

    ' The text of the band's scroll-tip column for the scroll tip.
    Friend Function GetScrollTipText(ByRef index As Integer) As String
        If Not Me._band.ScrollTipsEnabled Then Return Nothing
        Return Me.Cells(Me._band.ScrollTipField).Text
    End Function
#End Region

#Region "Hiding, heights and siblings"
    Public Overridable Property Hidden() As Boolean
        Get
            Return Me._hidden
        End Get
        Set(ByVal value As Boolean)
            If value = Me._hidden Then Return
            Me._hidden = value
            If Me._parentCollection IsNot Nothing Then Me._parentCollection.DirtyVisibleRows()
            Me.NotifyPropChange(PropertyIds.Hidden)
            Me.Layout.DirtyScrollRegions(True)
        End Set
    End Property

    Public Overridable ReadOnly Property HiddenResolved() As Boolean
        Get
            Return Me._hidden OrElse Me._band.HiddenResolved OrElse (Me.ParentRow IsNot Nothing AndAlso Me.ParentRow.HiddenResolved)
        End Get
    End Property

    Public Overridable Property Height() As Integer
        Get
            Return If(Me._height > 0, Me._height, Me._band.GetHeight(1))
        End Get
        Set(ByVal value As Integer)
            If value = Me._height Then Return
            Me._height = value
            Me.NotifyPropChange(PropertyIds.Height)
        End Set
    End Property

    Friend Overridable Function InternalHeight() As Integer
        Return Me._height
    End Function

    Friend Overridable ReadOnly Property MinRowHeight() As Integer
        Get
            Return Me._band.GetFontLineSpacing() + 2
        End Get
    End Property

    Friend Overridable ReadOnly Property BaseHeight() As Integer
        Get
            Return Me.Height
        End Get
    End Property

    Friend Overridable ReadOnly Property TotalHeight() As Integer
        Get
            Return Me.RowSpacingBeforeResolved + Me.Height + Me.RowSpacingAfterResolved
        End Get
    End Property

    Public Overridable ReadOnly Property RowSpacingBeforeResolved() As Integer
        Get
            Return Me._band.RowSpacingResolved
        End Get
    End Property

    Public Overridable ReadOnly Property RowSpacingAfterResolved() As Integer
        Get
            Return Me._band.RowSpacingResolved
        End Get
    End Property

    ' Rows show no preview text below their cells.
    Public Overridable ReadOnly Property AutoPreviewHeight() As Integer
        Get
            Return If(Me.AutoPreviewEnabled, Me._band.GetFontLineSpacing(), 0)
        End Get
    End Property

    Friend ReadOnly Property AutoPreviewEnabled() As Boolean
        Get
            Return Me._band.AutoPreviewEnabled
        End Get
    End Property

    Friend ReadOnly Property IsFixedHeight() As Boolean
        Get
            Return Me._band.IsRowSizingFixed
        End Get
    End Property

    Friend Overridable Sub ResetLayoutCache()
        Me._height = 0
    End Sub

    Public Overridable ReadOnly Property IsCard() As Boolean
        Get
            Return Me._band.CardView
        End Get
    End Property

    Friend ReadOnly Property CardHeight() As Integer
        Get
            Return Me._band.GetHeight(1)
        End Get
    End Property

    Friend Function GetNextVisibleRow(ByVal spanBands As Boolean) As UltraGridRow
        If Me._parentCollection Is Nothing Then Return Nothing
        Return Me._parentCollection.GetRowAtVisibleIndex(Me.VisibleIndex + 1)
    End Function

    Friend Function GetPrevVisibleRow() As UltraGridRow
        If Me._parentCollection Is Nothing OrElse Me.VisibleIndex <= 0 Then Return Nothing
        Return Me._parentCollection.GetRowAtVisibleIndex(Me.VisibleIndex - 1)
    End Function

    Friend Function HasNextSibling(ByVal spanBands As Boolean) As Boolean
        Return Me.GetNextVisibleRow(spanBands) IsNot Nothing
    End Function

    Friend Function HasNextSibling(ByVal spanBands As Boolean, ByVal includeHidden As Boolean) As Boolean
        Return Me.HasNextSibling(spanBands)
    End Function

    Friend Function HasPrevSibling(ByVal spanBands As Boolean) As Boolean
        Return Me.GetPrevVisibleRow() IsNot Nothing
    End Function

    Friend Function HasPrevSibling(ByVal spanBands As Boolean, ByVal includeHidden As Boolean) As Boolean
        Return Me.HasPrevSibling(spanBands)
    End Function

    ' Cells are never merged across rows.
    Friend Function HasMergedCellAbove(ByVal visibleOnly As Boolean) As Boolean
        Return False
    End Function

    Friend Function HasMergedCellBelow(ByVal visibleOnly As Boolean) As Boolean
        Return False
    End Function

    Friend Function HasChild(ByVal visibleOnly As Boolean) As Boolean
        Return Me.childBandsCollection IsNot Nothing AndAlso Me.childBandsCollection.HasChildRows
    End Function

    Public Overridable ReadOnly Property HasExpansionIndicator() As Boolean
        Get
            Return Me.IsExpandable AndAlso Me._band.ExpansionIndicatorResolved <> ShowExpansionIndicator.Never
        End Get
    End Property

    Public Overridable ReadOnly Property IsExpandable() As Boolean
        Get
            Return Me.HasChild(False)
        End Get
    End Property

    Public Property Expanded() As Boolean
        Get
            Return Me._expanded
        End Get
        Set(ByVal value As Boolean)
            If value = Me._expanded Then Return
            Me._expanded = value
            Me.NotifyPropChange(PropertyIds.Expanded)
            Me.Layout.DirtyScrollRegions(True)
        End Set
    End Property

    Public ReadOnly Property IsExpanded() As Boolean
        Get
            Return Me._expanded AndAlso Me.IsExpandable
        End Get
    End Property

    Friend ReadOnly Property ShowAsExpanded() As Boolean
        Get
            Return Me.IsExpanded
        End Get
    End Property

    Friend ReadOnly Property AllAncestorsExpanded() As Boolean
        Get
            Dim parent As UltraGridRow = Me.ParentRow
            Return parent Is Nothing OrElse (parent._expanded AndAlso parent.AllAncestorsExpanded)
        End Get
    End Property

    Friend Sub ExpandAncestors()
        Dim parent As UltraGridRow = Me.ParentRow
        While parent IsNot Nothing
            parent.Expanded = True
            parent = parent.ParentRow
        End While
    End Sub

    Friend Overridable Sub PushRowPath(ByVal pathStack As Stack)
        pathStack.Push(Me)
        If Me.ParentRow IsNot Nothing Then Me.ParentRow.PushRowPath(pathStack)
    End Sub
#End Region

#Region "Activation and selection"
    Public ReadOnly Property IsActiveRow() As Boolean
        Get
            Return Me.Layout.Grid.ActiveRow Is Me
        End Get
    End Property

    ' Makes the row active; returns True when that was refused.
    Public Function Activate() As Boolean
        Return Me.TryActivate()
    End Function

    Friend Overrides Function TryActivate() As Boolean
        If Me._removed Then Return True
        Return Me.Layout.Grid.SetActiveRow(Me, True) OrElse Me.Layout.Grid.ActiveRow IsNot Me
    End Function

    Friend Overrides Function TryActivateWith(ByVal byMouse As Boolean) As Boolean
        Return Me.TryActivate()
    End Function

    Friend Overrides Function TryActivateEdit(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean) As Boolean
        Return Me.TryActivate()
    End Function

    Friend Overrides Function ActivateCore(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean, ByVal dropDown As Boolean) As Boolean
        Return Me.TryActivate()
    End Function

    Public Overrides Property Activated() As Boolean
        Get
            Return Me.IsActiveRow
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.TryActivate()
            ElseIf Me.IsActiveRow Then
                Me.Layout.Grid.ActiveRow = Nothing
            End If
        End Set
    End Property

    ' The cell activation the row allows for the column (the column's, or NoEdit when the band is read-only).
    Friend Function GetCellActivation(ByVal column As UltraGridColumn) As Activation
        Dim activation As Activation = column.CellActivation
        If Me._band.IsReadOnly AndAlso activation = Activation.AllowEdit Then activation = Activation.NoEdit
        Return activation
    End Function

    Friend Function GetActivationResolved(ByVal column As UltraGridColumn) As Activation
        Dim activation As Activation = Me.GetCellActivation(column)
        If Me._cells IsNot Nothing AndAlso Me.HasCell(column) Then activation = CType(Math.Max(CInt(activation), CInt(Me._cells(column).Activation)), Activation)
        Return activation
    End Function

    Friend Overrides ReadOnly Property SelectChangeType() As SelectChangeCategory
        Get
            Return SelectChangeCategory.Row
        End Get
    End Property

    Friend Overrides ReadOnly Property PivotOnRowScrollRegion() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides ReadOnly Property PivotOnColScrollRegion() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overrides ReadOnly Property ActivationResolved() As Activation
        Get
            Return If(Me._band.HiddenResolved, Activation.Disabled, Activation.AllowEdit)
        End Get
    End Property

    Friend Overrides ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
        Get
            Return Me._band.SelectionStrategyRow
        End Get
    End Property

    Friend Overrides Function GetOwningRow() As UltraGridRow
        Return Me
    End Function

    Friend Overrides Sub AddToSelection(ByVal selection As Selected)
        selection.Rows.InternalAdd(Me)
    End Sub

    Friend Overrides Sub RemoveFromSelection(ByVal selection As Selected)
        selection.Rows.InternalRemove(Me)
    End Sub

    Friend Overrides Sub CopySelection(ByVal source As Selected, ByVal target As Selected)
        For Each row As UltraGridRow In source.Rows
            target.Rows.InternalAdd(row)
        Next
    End Sub

    Friend Overrides Sub ExtendSelection(ByRef selection As Selected, ByVal clearPrevious As Boolean, ByVal spanBands As Boolean, ByVal initialSelection As Selected)
        For Each row As UltraGridRow In Me.GetRangeToPivotRow(spanBands)
            selection.Rows.InternalAdd(row)
        Next
        If Not clearPrevious AndAlso initialSelection IsNot Nothing Then Me.CopySelection(initialSelection, selection)
    End Sub

    Friend Overrides Sub SetSelectedState(ByVal isSelected As Boolean)
        MyBase.SetSelectedState(isSelected)
        Me.InvalidateItem(True)
    End Sub

    ' The visible rows from this row to the other, both included, in visible order.
    Friend Function GetRangeTo(ByVal other As UltraGridRow) As UltraGridRow()
        Dim a As Integer = Me.VisibleIndex, b As Integer = If(other Is Nothing, a, other.VisibleIndex)
        If a < 0 OrElse b < 0 Then Return New UltraGridRow() {Me}
        Dim result As New List(Of UltraGridRow)
        For i As Integer = Math.Min(a, b) To Math.Max(a, b)
            result.Add(Me._parentCollection.GetRowAtVisibleIndex(i))
        Next
        Return result.ToArray()
    End Function

    Friend Function GetRangeToPivotRow(ByVal spanBands As Boolean) As SelectedRowsCollection
        Dim pivot As GridItemBase = Me.Layout.ActiveRowScrollRegion.GetPivotItem()
        Dim result As New SelectedRowsCollection()
        result.InternalAddRange(Me.GetRangeTo(If(pivot Is Nothing, Nothing, pivot.GetOwningRow())))
        Return result
    End Function

    Friend Sub InternalSetSelCtrlAppearancesDirty(ByVal dirty As Boolean)
        If dirty Then Me.InvalidateItem(True)
    End Sub

    Public Overrides Function GetUIElement(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal verifyElements As Boolean) As UIElement
        Dim element As UIElement = Me.Layout.GetRowElement(verifyElements)
        If element Is Nothing Then Return Nothing
        Return element.GetDescendant(GetType(RowUIElement), New Object() {Me, rsr, csr})
    End Function
#End Region

#Region "Appearance"
    Public Property Appearance() As AppearanceBase
        Get
            Return Me.AppearanceHolder.Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.AppearanceHolder.Appearance = value
            Me.InvalidateItem(True)
        End Set
    End Property

    Private ReadOnly Property AppearanceHolder() As AppearanceHolder
        Get
            If Me._appearanceHolder Is Nothing Then
                Me._appearanceHolder = New AppearanceHolder()
                Me._appearanceHolder.Collection = Me.Layout.Appearances
                AddHandler Me._appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If
            Return Me._appearanceHolder
        End Get
    End Property

    Public ReadOnly Property HasAppearance() As Boolean
        Get
            Return Me._appearanceHolder IsNot Nothing AndAlso Me._appearanceHolder.HasAppearance
        End Get
    End Property

    ' The row's colours: selected rows highlighted, then the row's and the overrides' appearances.
    Public Overridable Sub ResolveAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)
        Dim request As New AppearanceRequest(GetType(UltraGridRow), requestedProps)
        Me.ResolveSelection(appData, request)
        If Me.HasAppearance Then AppearanceData.MergeAppearance(appData, Me._appearanceHolder.Appearance.Data, request.UnresolvedProps)
        Me._band.ResolveRowAppearance(appData, request)
        Me.Layout.ResolveDefaultAppearance(appData, request, SystemColors.Control, SystemColors.ControlDark, SystemColors.WindowText, False)
    End Sub

    ' Selected rows (and selected cells) take the selected row appearance or the highlight colours.
    Private Sub ResolveSelection(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If Not Me.Selected Then Return
        request.ResolveSelectedRowAppearance = True
        Me._band.ResolveRowAppearance(appData, request)
        request.ResolveSelectedRowAppearance = False
        Me.Layout.ResolveColor(appData, request, AppearancePropFlags.BackColor, SystemColors.Highlight)
        Me.Layout.ResolveColor(appData, request, AppearancePropFlags.ForeColor, SystemColors.HighlightText)
    End Sub

    ' A cell's colours: selection, the cell's, column's and row's appearances, then the overrides'.
    Friend Sub ResolveCellAppearance(ByVal column As UltraGridColumn, ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim request As New AppearanceRequest(GetType(UltraGridCell), requestedProps)
        Dim cell As UltraGridCell = If(Me.HasCell(column), Me._cells(column), Nothing)
        If cell IsNot Nothing AndAlso cell.Selected Then
            Me.Layout.ResolveColor(appData, request, AppearancePropFlags.BackColor, SystemColors.Highlight)
            Me.Layout.ResolveColor(appData, request, AppearancePropFlags.ForeColor, SystemColors.HighlightText)
        End If
        Me.ResolveSelection(appData, request)
        If cell IsNot Nothing AndAlso cell.HasAppearance Then AppearanceData.MergeAppearance(appData, cell.Appearance.Data, request.UnresolvedProps)
        If column.HasCellAppearance Then AppearanceData.MergeAppearance(appData, column.CellAppearance.Data, request.UnresolvedProps)
        If Me.HasAppearance Then AppearanceData.MergeAppearance(appData, Me._appearanceHolder.Appearance.Data, request.UnresolvedProps)
        Me._band.ResolveCellAppearance(appData, request)
        Me._band.ResolveRowAppearance(appData, request)
        If Me.GetActivationResolved(column) = Activation.Disabled Then Me.Layout.ResolveColor(appData, request, AppearancePropFlags.ForeColor, SystemColors.GrayText)
        requestedProps = request.UnresolvedProps
    End Sub

    Friend Sub ResolveCellAppearance(ByVal column As UltraGridColumn, ByRef rect As Rectangle, ByRef appData As AppearanceData)
        Me.ResolveCellAppearance(column, appData, CType(AppearancePropFlags.AllRenderAndCursor, AppearancePropFlags))
    End Sub

    ' The appearance a cell element and its editor element draw with.
    Friend Sub InitAppearance(ByVal column As UltraGridColumn, ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags, ByVal hotTracking As Boolean, ByVal isEditorElement As Boolean)
        Dim request As New AppearanceRequest(GetType(UltraGridCell), requestedProps)
        Me.ResolveCellAppearance(column, appearance, requestedProps)
        Me.Layout.ResolveDefaultAppearance(appearance, request, SystemColors.Control, SystemColors.ControlDark, SystemColors.WindowText, False)
        requestedProps = request.UnresolvedProps
    End Sub

    Friend Sub bcj(ByVal column As UltraGridColumn, ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags, ByVal hotTracking As Boolean, ByVal isEditorElement As Boolean)
        Me.InitAppearance(column, appearance, requestedProps, hotTracking, isEditorElement)
    End Sub
#End Region

#Region "IScrollableChildBand"
    Private ReadOnly Property CanScrollChildRows() As Boolean Implements IScrollableChildBand.CanScrollChildRows
        Get
            Return Me.IsExpanded AndAlso Me.Layout.ViewStyleImpl.IsMultiBandDisplay
        End Get
    End Property

    Private ReadOnly Property ScrollableLayout() As UltraGridLayout Implements IScrollableChildBand.Layout
        Get
            Return Me.Layout
        End Get
    End Property

    Private ReadOnly Property ScrollableRowCountManager() As ScrollableRowCountManager Implements IScrollableChildBand.ScrollableRowCountManager
        Get
            If Me._scrollableRowCountManager Is Nothing Then Me._scrollableRowCountManager = New ScrollableRowCountManager(Nothing, Me, False)
            Return Me._scrollableRowCountManager
        End Get
    End Property

    Private Sub OnScrollableRowCountChanged() Implements IScrollableChildBand.OnScrollableRowCountChanged
        Me.Layout.BumpScrollableRowCountVersion()
    End Sub
#End Region
End Class
