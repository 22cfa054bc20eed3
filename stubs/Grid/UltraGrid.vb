' Stands in for the UltraGrid control: events, active cell, selection, deleting, updating and the
' key actions on top of UltraGridBase.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

<GridLicense("UltraGrid"), LicenseProvider(GetType(UltraLicenseProvider))> _
Public Class UltraGrid
    Inherits UltraGridBase
    Implements IUltraLicensedComponent

    Private _license As UltraLicense
    Private _eventManager As GridEventManager
    Private _keyActionMappings As GridKeyActionMappings
    Private _selected As Selected
    Private _activeCell As UltraGridCell
    Private _updateMode As UpdateMode = UpdateMode.OnRowChangeOrLostFocus
    Private _printManager As PrintManager
    Private _firstDraw As Boolean = True
    Friend _isLeaveInProgress As Boolean

    Public Event AfterRowActivate As EventHandler
    Public Event AfterCellActivate As EventHandler
    Public Event AfterSortChange As BandEventHandler
    Public Event BeforeSortChange As BeforeSortChangeEventHandler
    Public Event BeforeRowsDeleted As BeforeRowsDeletedEventHandler
    Public Event AfterRowsDeleted As EventHandler
    Public Event BeforeCellDeactivate As CancelEventHandler
    Public Event BeforeCellUpdate As BeforeCellUpdateEventHandler
    Public Event AfterCellUpdate As CellEventHandler
    Public Event ClickCellButton As CellEventHandler
    Public Event CellChange As CellEventHandler
    Public Event BeforeCellCancelUpdate As CancelableCellEventHandler
    Public Event AfterCellCancelUpdate As CellEventHandler
    Public Event BeforeAutoSizeEdit As CancelableAutoSizeEditEventHandler
    Public Event CellDataError As CellDataErrorEventHandler
    Public Event [Error] As ErrorEventHandler
    Public Event BeforeRowRegionSplit As BeforeRowRegionSplitEventHandler
    Public Event BeforeRowRegionScroll As BeforeRowRegionScrollEventHandler
    Public Event AfterRowRegionScroll As RowScrollRegionEventHandler
    Public Event AfterRowRegionSize As RowScrollRegionEventHandler
    Public Event AfterColRegionSize As ColScrollRegionEventHandler
    Public Event BeforeGroupPosChanged As BeforeGroupPosChangedEventHandler
    Public Event AfterGroupPosChanged As AfterGroupPosChangedEventHandler
    Public Event InitializeGroupByRow As InitializeGroupByRowEventHandler

    Public Sub New()
        MyBase.New()
        Me._license = CType(LicenseManager.Validate(GetType(UltraGrid), Me), UltraLicense)
    End Sub

    Private ReadOnly Property LicensedComponentLicense() As UltraLicense Implements IUltraLicensedComponent.License
        Get
            Return Me._license
        End Get
    End Property

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Me._license IsNot Nothing Then
                Me._license.Dispose()
                Me._license = Nothing
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Events"
    <Browsable(False)> _
    Public ReadOnly Property EventManager() As GridEventManager
        Get
            If Me._eventManager Is Nothing Then Me._eventManager = New GridEventManager(Me)
            Return Me._eventManager
        End Get
    End Property

    Protected Friend Overrides Function IsEventInProgress(ByVal eventId As [Enum]) As Boolean
        Return Me.EventManager.InProgress(CType(eventId, GridEventIds))
    End Function

    Protected Friend Overrides ReadOnly Property InInitializeLayout() As Boolean
        Get
            Return Me.EventManager.InProgress(GridEventIds.InitializeLayout)
        End Get
    End Property

    ' Raises the grid event with the given id unless events of its kind are disabled.
    Friend Sub RaiseGridEvent(ByVal id As GridEventIds, ByVal e As EventArgs)
        If Not Me.EventManager.IsEnabled(EventGroups.AllEvents) OrElse Not Me.EventManager.IsEventEnabled(id) Then Return
        Me.EventManager.BeginEvent(id)
        Try
            Select Case id
                Case GridEventIds.AfterRowActivate : RaiseEvent AfterRowActivate(Me, e)
                Case GridEventIds.AfterCellActivate : RaiseEvent AfterCellActivate(Me, e)
                Case GridEventIds.AfterSortChange : RaiseEvent AfterSortChange(Me, CType(e, BandEventArgs))
                Case GridEventIds.BeforeSortChange : RaiseEvent BeforeSortChange(Me, CType(e, BeforeSortChangeEventArgs))
                Case GridEventIds.BeforeRowsDeleted : RaiseEvent BeforeRowsDeleted(Me, CType(e, BeforeRowsDeletedEventArgs))
                Case GridEventIds.AfterRowsDeleted : RaiseEvent AfterRowsDeleted(Me, e)
                Case GridEventIds.BeforeCellDeactivate : RaiseEvent BeforeCellDeactivate(Me, CType(e, CancelEventArgs))
                Case GridEventIds.BeforeCellUpdate : RaiseEvent BeforeCellUpdate(Me, CType(e, BeforeCellUpdateEventArgs))
                Case GridEventIds.AfterCellUpdate : RaiseEvent AfterCellUpdate(Me, CType(e, CellEventArgs))
                Case GridEventIds.ClickCellButton : RaiseEvent ClickCellButton(Me, CType(e, CellEventArgs))
                Case GridEventIds.CellChange : RaiseEvent CellChange(Me, CType(e, CellEventArgs))
                Case GridEventIds.BeforeCellCancelUpdate : RaiseEvent BeforeCellCancelUpdate(Me, CType(e, CancelableCellEventArgs))
                Case GridEventIds.AfterCellCancelUpdate : RaiseEvent AfterCellCancelUpdate(Me, CType(e, CellEventArgs))
                Case GridEventIds.BeforeAutoSizeEdit : RaiseEvent BeforeAutoSizeEdit(Me, CType(e, CancelableAutoSizeEditEventArgs))
                Case GridEventIds.CellDataError : RaiseEvent CellDataError(Me, CType(e, CellDataErrorEventArgs))
                Case GridEventIds.Error : RaiseEvent [Error](Me, CType(e, ErrorEventArgs))
                Case GridEventIds.BeforeRowRegionSplit : RaiseEvent BeforeRowRegionSplit(Me, CType(e, BeforeRowRegionSplitEventArgs))
                Case GridEventIds.BeforeRowRegionScroll : RaiseEvent BeforeRowRegionScroll(Me, CType(e, BeforeRowRegionScrollEventArgs))
                Case GridEventIds.AfterRowRegionScroll : RaiseEvent AfterRowRegionScroll(Me, CType(e, RowScrollRegionEventArgs))
                Case GridEventIds.AfterRowRegionSize : RaiseEvent AfterRowRegionSize(Me, CType(e, RowScrollRegionEventArgs))
                Case GridEventIds.AfterColRegionSize : RaiseEvent AfterColRegionSize(Me, CType(e, ColScrollRegionEventArgs))
                Case GridEventIds.BeforeGroupPosChanged : RaiseEvent BeforeGroupPosChanged(Me, CType(e, BeforeGroupPosChangedEventArgs))
                Case GridEventIds.AfterGroupPosChanged : RaiseEvent AfterGroupPosChanged(Me, CType(e, AfterGroupPosChangedEventArgs))
                Case GridEventIds.InitializeGroupByRow : RaiseEvent InitializeGroupByRow(Me, CType(e, InitializeGroupByRowEventArgs))
            End Select
        Finally
            Me.EventManager.EndEvent(id)
        End Try
    End Sub

    Friend Sub RaiseInitializeGroupByRow(ByVal e As InitializeGroupByRowEventArgs)
        Me.RaiseGridEvent(GridEventIds.InitializeGroupByRow, e)
    End Sub

    Friend Function FireBeforeGroupPosChanged(ByVal e As BeforeGroupPosChangedEventArgs) As Boolean
        Me.RaiseGridEvent(GridEventIds.BeforeGroupPosChanged, e)
        Return e.Cancel
    End Function

    Friend Sub FireAfterGroupPosChanged(ByVal e As AfterGroupPosChangedEventArgs)
        Me.RaiseGridEvent(GridEventIds.AfterGroupPosChanged, e)
    End Sub

    Friend Overrides Sub FireBeforeRowRegionScroll(ByVal e As BeforeRowRegionScrollEventArgs)
        Me.RaiseGridEvent(GridEventIds.BeforeRowRegionScroll, e)
    End Sub

    Friend Overrides Sub FireAfterRowRegionScroll(ByVal e As RowScrollRegionEventArgs)
        Me.RaiseGridEvent(GridEventIds.AfterRowRegionScroll, e)
    End Sub

    ' Raises Error for a data error; shows the message when nobody cancels it.
    Friend Sub RaiseDataError(ByVal info As DataErrorInfo)
        Dim e As New ErrorEventArgs(info)
        Me.RaiseGridEvent(GridEventIds.Error, e)
        If Not e.Cancel Then MessageBox.Show(Me, e.ErrorText, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
#End Region

#Region "Active row and cell"
    Protected Friend Overrides Function OnActiveRowChange(ByVal newActiveRow As UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean
        Me.RaiseGridEvent(GridEventIds.AfterRowActivate, EventArgs.Empty)
        Return True
    End Function

    Friend Overrides Function OnBeforeActiveRowChange(ByVal previous As UltraGridRow, ByVal row As UltraGridRow) As Boolean
        If Me._activeCell IsNot Nothing AndAlso Me._activeCell.Row IsNot row Then
            If Me.SetActiveCell(Nothing) Then Return True
        End If
        If previous IsNot Nothing AndAlso Me._updateMode <> UpdateMode.OnUpdate AndAlso previous.IsStillValid Then previous.Update()
        Return False
    End Function

    <Browsable(False)> _
    Public Property ActiveCell() As UltraGridCell
        Get
            Return Me._activeCell
        End Get
        Set(ByVal value As UltraGridCell)
            Me.SetActiveCell(value)
        End Set
    End Property

    ' Makes the cell active; returns True when the change was refused.
    Friend Function SetActiveCell(ByVal cell As UltraGridCell) As Boolean
        If cell Is Me._activeCell Then Return False
        Dim previous As UltraGridCell = Me._activeCell
        If previous IsNot Nothing Then
            Dim e As New CancelEventArgs()
            Me.RaiseGridEvent(GridEventIds.BeforeCellDeactivate, e)
            If e.Cancel Then Return True
            If previous.IsInEditMode AndAlso previous.ExitEditMode() Then Return True
        End If
        If cell IsNot Nothing AndAlso cell.Row IsNot Me.ActiveRow Then
            If Me.SetActiveRow(cell.Row, False) OrElse Me.ActiveRow IsNot cell.Row Then Return True
        End If
        Me._activeCell = cell
        If previous IsNot Nothing Then previous.InvalidateItem(True)
        If cell IsNot Nothing Then
            cell.InvalidateItem(True)
            Me.RaiseGridEvent(GridEventIds.AfterCellActivate, EventArgs.Empty)
        End If
        Return False
    End Function

    Public Function GetRow(ByVal child As ChildRow) As UltraGridRow
        Return If(child = ChildRow.First, Me.Rows.GetRowAtVisibleIndex(0), Me.Rows.GetRowAtVisibleIndex(Me.Rows.VisibleRowCount - 1))
    End Function

    Friend ReadOnly Property HasFocus() As Boolean
        Get
            Return Me.ContainsFocus
        End Get
    End Property

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        Me._isLeaveInProgress = True
        Try
            If Me._activeCell IsNot Nothing AndAlso Me._activeCell.IsInEditMode AndAlso Not Me.ContainsFocus Then Me._activeCell.ExitEditMode()
            If Me._updateMode = UpdateMode.OnRowChangeOrLostFocus OrElse Me._updateMode = UpdateMode.OnCellChangeOrLostFocus Then Me.UpdateData()
        Finally
            Me._isLeaveInProgress = False
        End Try
        MyBase.OnLeave(e)
    End Sub
#End Region

#Region "Updating and deleting"
    Public Property UpdateMode() As UpdateMode
        Get
            Return Me._updateMode
        End Get
        Set(ByVal value As UpdateMode)
            Me._updateMode = value
        End Set
    End Property

    ' Commits the active cell's edit and every pending row edit to the data source.
    Public Sub UpdateData()
        If Me._activeCell IsNot Nothing AndAlso Me._activeCell.IsInEditMode Then Me._activeCell.ExitEditMode()
        Me.DisplayLayout.Rows.UpdateAll()
    End Sub

    Public Function DeleteSelectedRows() As Boolean
        Return Me.DeleteRows(Me.Selected.Rows.ToArray(), True)
    End Function

    Public Sub DeleteSelectedRows(ByVal displayPrompt As Boolean)
        Me.DeleteRows(Me.Selected.Rows.ToArray(), displayPrompt)
    End Sub

    ' Deletes the rows from the data source after BeforeRowsDeleted; False when nothing was deleted.
    Friend Function DeleteRows(ByVal rows As UltraGridRow(), ByVal displayPrompt As Boolean) As Boolean
        If rows.Length = 0 Then Return False
        If Not rows(0).Band.AllowDeleteResolved Then Return False
        Dim e As New BeforeRowsDeletedEventArgs(rows, displayPrompt)
        Me.RaiseGridEvent(GridEventIds.BeforeRowsDeleted, e)
        If e.Cancel Then Return False
        If e.DisplayPromptMsg AndAlso MessageBox.Show(Me, Global.Infragistics.Shared.SR.GetString("DeleteRowsPrompt", rows.Length), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return False
        If Me._activeCell IsNot Nothing AndAlso Array.IndexOf(rows, Me._activeCell.Row) >= 0 Then
            Me._activeCell.TryExitEditMode(True)
            Me._activeCell = Nothing
        End If
        For Each row As UltraGridRow In rows
            If row.IsStillValid Then row.DeleteFromList()
        Next
        Me.RaiseGridEvent(GridEventIds.AfterRowsDeleted, EventArgs.Empty)
        Return True
    End Function
#End Region

#Region "Selection"
    <Browsable(False)> _
    Public ReadOnly Property Selected() As Selected
        Get
            If Me._selected Is Nothing Then Me._selected = New Selected()
            Return Me._selected
        End Get
    End Property

    ' Selects or unselects the item; a single-select change clears the other selected items first.
    Friend Sub ChangeItemSelection(ByVal item As GridItemBase, ByVal singleSelect As Boolean, ByVal value As Boolean)
        If value AndAlso singleSelect Then Me.ClearSelection(item)
        If value Then
            item.AddToSelection(Me.Selected)
        Else
            item.RemoveFromSelection(Me.Selected)
        End If
        item.SetSelectedState(value)
    End Sub

    Friend Sub ClearSelection(ByVal except As GridItemBase)
        For Each item As GridItemBase In Me.Selected.AllItems()
            If item IsNot except Then Me.ChangeItemSelection(item, False, False)
        Next
    End Sub

    ' Clears selected rows before cells are selected; True would cancel.
    Friend Function TryClearRowSelection() As Boolean
        For Each row As UltraGridRow In Me.Selected.Rows.ToArray()
            Me.ChangeItemSelection(row, False, False)
        Next
        Return False
    End Function

    Friend Function TryClearSelectionByType() As Boolean
        For Each header As ColumnHeader In Me.Selected.Columns.ToArray()
            Me.ChangeItemSelection(header, False, False)
        Next
        Return False
    End Function

    ' Activates and selects the item the way a click on it does.
    Friend Sub SelectGridItem(ByVal item As GridItemBase)
        If item.TryActivate() Then Return
        Dim strategy As SelectionStrategyBase = TryCast(item.SelectionStrategyDefault, SelectionStrategyBase)
        If strategy IsNot Nothing AndAlso strategy.SelectType = SelectType.None Then Return
        Me.ChangeItemSelection(item, True, True)
        Me.SetPivotForItem(item, False)
    End Sub

    Friend Sub SetPivotForItem(ByVal item As GridItemBase, ByVal clear As Boolean)
        Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
        If rsr IsNot Nothing Then rsr.SetPivotItem(If(clear, Nothing, item))
    End Sub

#End Region

#Region "Keys"
    <Browsable(False)> _
    Public ReadOnly Property KeyActionMappings() As GridKeyActionMappings
        Get
            If Me._keyActionMappings Is Nothing Then Me._keyActionMappings = New GridKeyActionMappings()
            Return Me._keyActionMappings
        End Get
    End Property

    Protected Friend Overrides Function GetKeyActionMappings() As KeyActionMappingsBase
        Return Me.KeyActionMappings
    End Function

    <Browsable(False)> _
    Public ReadOnly Property CurrentState() As UltraGridState
        Get
            Dim state As UltraGridState = 0
            Dim row As UltraGridRow = Me.ActiveRow
            If row IsNot Nothing Then
                state = state Or UltraGridState.Row
                If row.VisibleIndex = 0 Then state = state Or UltraGridState.FirstRow
                If row.VisibleIndex = Me.Rows.VisibleRowCount - 1 Then state = state Or UltraGridState.LastRow
            End If
            Dim cell As UltraGridCell = Me._activeCell
            If cell IsNot Nothing Then
                state = state Or UltraGridState.Cell
                If cell.IsInEditMode Then state = state Or UltraGridState.InEdit
                If cell.Column.Band.GetAdjacentVisibleColumn(cell.Column, -1) Is Nothing Then state = state Or UltraGridState.FirstCell
                If cell.Column.Band.GetAdjacentVisibleColumn(cell.Column, 1) Is Nothing Then state = state Or UltraGridState.LastCell
            End If
            Return state
        End Get
    End Property

    Protected Friend Overrides Function GetCurrentState() As Long
        Return CLng(Me.CurrentState)
    End Function

    Protected Friend Overrides Function PerformKeyAction(ByVal actionCode As [Enum], ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
        Return Me.PerformAction(CType(actionCode, UltraGridAction), shiftKeyDown, ctlKeyDown)
    End Function

    Public Function PerformAction(ByVal actionCode As UltraGridAction) As Boolean
        Return Me.PerformAction(actionCode, False, False)
    End Function

    ' Carries out a grid action; returns True when it was done.
    Public Function PerformAction(ByVal actionCode As UltraGridAction, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
        Dim rows As RowsCollection = Me.Rows
        Dim row As UltraGridRow = Me.ActiveRow
        Dim cell As UltraGridCell = Me._activeCell
        Select Case actionCode
            Case UltraGridAction.NextRow, UltraGridAction.PrevRow, UltraGridAction.BelowCell, UltraGridAction.AboveCell
                Dim down As Boolean = actionCode = UltraGridAction.NextRow OrElse actionCode = UltraGridAction.BelowCell
                If row Is Nothing Then Return Me.ActivateRowKeepingColumn(rows.GetRowAtVisibleIndex(0), cell)
                Return Me.ActivateRowKeepingColumn(If(down, row.GetNextVisibleRow(False), row.GetPrevVisibleRow()), cell)
            Case UltraGridAction.FirstRowInGrid
                Return Me.ActivateRowKeepingColumn(rows.GetRowAtVisibleIndex(0), cell)
            Case UltraGridAction.LastRowInGrid
                Return Me.ActivateRowKeepingColumn(rows.GetRowAtVisibleIndex(rows.VisibleRowCount - 1), cell)
            Case UltraGridAction.PageDownRow, UltraGridAction.PageUpRow
                Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
                Dim page As Integer = Math.Max(1, If(rsr Is Nothing, 1, rsr.VisibleRows.Count - 2))
                Dim index As Integer = If(row Is Nothing, 0, row.VisibleIndex) + If(actionCode = UltraGridAction.PageDownRow, page, -page)
                Return Me.ActivateRowKeepingColumn(rows.GetRowAtVisibleIndex(Math.Max(0, Math.Min(rows.VisibleRowCount - 1, index))), cell)
            Case UltraGridAction.NextCell, UltraGridAction.PrevCell, UltraGridAction.FirstCellInRow, UltraGridAction.LastCellInRow
                If row Is Nothing Then Return False
                Dim band As UltraGridBand = row.Band
                Dim column As UltraGridColumn
                Select Case actionCode
                    Case UltraGridAction.FirstCellInRow : column = band.GetAdjacentVisibleColumn(Nothing, 1)
                    Case UltraGridAction.LastCellInRow : column = band.GetAdjacentVisibleColumn(Nothing, -1)
                    Case Else
                        Dim dir As Integer = If(actionCode = UltraGridAction.NextCell, 1, -1)
                        column = band.GetAdjacentVisibleColumn(If(cell Is Nothing, Nothing, cell.Column), dir)
                        If column Is Nothing Then
                            Dim other As UltraGridRow = If(dir > 0, row.GetNextVisibleRow(False), row.GetPrevVisibleRow())
                            If other Is Nothing Then Return False
                            row = other
                            column = band.GetAdjacentVisibleColumn(Nothing, dir)
                        End If
                End Select
                If column Is Nothing Then Return False
                ' Tabbing out of a cell being edited edits the next one.
                Dim editing As Boolean = cell IsNot Nothing AndAlso cell.IsInEditMode
                If row.Cells(column).Activate() Then Return False
                If editing AndAlso Me._activeCell IsNot Nothing Then Me._activeCell.EnterEditMode(False)
                Return True
            Case UltraGridAction.EnterEditMode
                If cell Is Nothing Then Return False
                Return Not cell.EnterEditMode(False)
            Case UltraGridAction.ExitEditMode
                If cell Is Nothing OrElse Not cell.IsInEditMode Then Return False
                Return Not cell.TryExitEditMode(False)
            Case UltraGridAction.UndoCell
                If cell Is Nothing OrElse Not cell.IsInEditMode Then Return False
                Return Not cell.TryExitEditMode(True)
            Case UltraGridAction.ToggleEditMode
                If cell Is Nothing Then Return False
                If cell.IsInEditMode Then Return Not cell.ExitEditMode()
                Return Not cell.EnterEditMode(False)
            Case UltraGridAction.DeleteRows
                Return Me.DeleteSelectedRows()
            Case UltraGridAction.ActivateCell
                If row Is Nothing Then Return False
                Dim first As UltraGridColumn = row.Band.GetAdjacentVisibleColumn(Nothing, 1)
                Return first IsNot Nothing AndAlso Not row.Cells(first).Activate()
        End Select
        Return False
    End Function

    ' Activates the row, or the cell of the same column in it when a cell was active.
    Private Function ActivateRowKeepingColumn(ByVal row As UltraGridRow, ByVal cell As UltraGridCell) As Boolean
        If row Is Nothing Then Return False
        Dim selectRow As Boolean = cell Is Nothing
        If cell IsNot Nothing AndAlso Not cell.Column.Hidden Then
            If row.Cells(cell.Column).Activate() Then Return False
        Else
            If Me.SetActiveRow(row, True) Then Return False
        End If
        If selectRow AndAlso Me.ActiveRow Is row Then
            Dim strategy As SelectionStrategyBase = TryCast(row.SelectionStrategyDefault, SelectionStrategyBase)
            If strategy IsNot Nothing AndAlso strategy.SelectType <> SelectType.None Then
                Me.ChangeItemSelection(row, True, True)
                Me.SetPivotForItem(row, False)
            End If
        End If
        Return True
    End Function
#End Region

#Region "Display"
    Friend ReadOnly Property HasCaption() As Boolean
        Get
            Return Me.Text IsNot Nothing AndAlso Me.Text.Length > 0
        End Get
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        Me.DisplayLayout.DirtyGridElement(True)
    End Sub

    Friend ReadOnly Property FirstDraw() As Boolean
        Get
            Return Me._firstDraw
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Me._firstDraw = False
        MyBase.OnPaint(e)
    End Sub

    Public Overrides ReadOnly Property IsPrinting() As Boolean
        Get
            Return Me._printManager IsNot Nothing AndAlso Me._printManager.IsPrinting
        End Get
    End Property

    Friend ReadOnly Property PrintManager() As PrintManager
        Get
            If Me._printManager Is Nothing Then Me._printManager = New PrintManager(Me)
            Return Me._printManager
        End Get
    End Property

    Friend ReadOnly Property PrintLayout() As UltraGridLayout
        Get
            Return Me.PrintManager.PrintLayout
        End Get
    End Property
#End Region
End Class
