' Stands in for the grid's control base (UltraGridBase): layout, data source, active row and the
' keyboard and paint plumbing shared by UltraGrid and the drop-downs.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public MustInherit Class UltraGridBase
    Inherits UltraControlBase
    Implements ISupportInitialize, ISelectionManager

    Private _layout As UltraGridLayout
    Private _dataSource As Object
    Private _dataMember As String = String.Empty
    Friend currentActiveRow As UltraGridRow
    Private _tempActiveRow As UltraGridRow
    Private _imageList As ImageList
    Private _initializing As Boolean

    Protected Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        Me._layout = New UltraGridLayout(Me)
    End Sub

    <Browsable(False)> _
    Public Shadows ReadOnly Property DesignMode() As Boolean
        Get
            Return MyBase.DesignMode
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property ControlForGridDisplay() As Control
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property DisplayLayout() As UltraGridLayout
        Get
            Return Me._layout
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Rows() As RowsCollection
        Get
            Return Me._layout.Rows
        End Get
    End Property

    Public Property DataSource() As Object
        Get
            Return Me._dataSource
        End Get
        Set(ByVal value As Object)
            Me.SetDataBinding(value, Me._dataMember)
        End Set
    End Property

    Public Property DataMember() As String
        Get
            Return Me._dataMember
        End Get
        Set(ByVal value As String)
            Me.SetDataBinding(Me._dataSource, value)
        End Set
    End Property

    Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
        Dim active As UltraGridCell = Me._layout.ActiveCell
        If active IsNot Nothing Then active.TryExitEditMode(True)
        Me._dataSource = dataSource
        Me._dataMember = If(dataMember, String.Empty)
        Me.SetActiveRow(Nothing, False)
        Me._layout.Bind(Me.GetBoundList())
        If Not Me._initializing Then Me.FireInitializeLayout(New InitializeLayoutEventArgs(Me._layout))
    End Sub

    ' The list behind DataSource/DataMember: a list, a list source, or a table of a data set.
    Private Function GetBoundList() As IList
        Dim source As Object = Me._dataSource
        If TypeOf source Is IListSource Then
            Dim ls As IListSource = CType(source, IListSource)
            If Me._dataMember.Length > 0 AndAlso TypeOf source Is System.Data.DataSet Then
                Return CType(CType(source, System.Data.DataSet).Tables(Me._dataMember), IListSource).GetList()
            End If
            Return ls.GetList()
        End If
        Return TryCast(source, IList)
    End Function

    Public Property ImageList() As ImageList
        Get
            Return Me._imageList
        End Get
        Set(ByVal value As ImageList)
            Me._imageList = value
            Me._layout.DirtyGridElement(True)
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property ActiveRow() As UltraGridRow
        Get
            If Me.currentActiveRow IsNot Nothing AndAlso Not Me.currentActiveRow.IsStillValid Then Me.currentActiveRow = Nothing
            Return Me.currentActiveRow
        End Get
        Set(ByVal value As UltraGridRow)
            Me.SetActiveRow(value, True)
        End Set
    End Property

    Friend ReadOnly Property TempActiveRow() As UltraGridRow
        Get
            Return Me._tempActiveRow
        End Get
    End Property

    ' Makes the row active; returns True when it was refused.
    Friend Overridable Function SetActiveRow(ByVal row As UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean
        If row Is Me.currentActiveRow Then Return False
        If row IsNot Nothing AndAlso row.Layout IsNot Me._layout Then Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_253"))
        Me._tempActiveRow = row
        Try
            If Me.ExitEditModeHelper(Nothing, Nothing) Then Return True
            Dim previous As UltraGridRow = Me.currentActiveRow
            If Me.OnBeforeActiveRowChange(previous, row) Then Return True
            Me.currentActiveRow = row
            If previous IsNot Nothing Then previous.InvalidateItem(True)
            If row Is Nothing Then
                Me.OnActiveRowCleared(True)
            Else
                row.InvalidateItem(True)
                If scrollIntoView AndAlso Me.ActiveRowScrollRegion IsNot Nothing Then Me.ActiveRowScrollRegion.ScrollRowIntoView(row)
                Me.OnActiveRowChange(row, scrollIntoView)
            End If
        Finally
            Me._tempActiveRow = Nothing
        End Try
        Return False
    End Function

    ' Hook for UltraGrid: update the row being left and deactivate its cell; True cancels.
    Friend Overridable Function OnBeforeActiveRowChange(ByVal previous As UltraGridRow, ByVal row As UltraGridRow) As Boolean
        Return False
    End Function

    ' Ends editing of the active cell; True when the cell stays in edit mode.
    Friend Function ExitEditModeHelper(ByVal cell As UltraGridCell, ByVal newActiveCell As UltraGridCell) As Boolean
        If cell Is Nothing Then cell = Me._layout.ActiveCell
        If cell Is Nothing OrElse cell Is newActiveCell OrElse Not cell.IsInEditMode Then Return False
        Return cell.ExitEditMode()
    End Function

    <Browsable(False)> _
    Public Property ActiveRowScrollRegion() As RowScrollRegion
        Get
            Return Me._layout.ActiveRowScrollRegion
        End Get
        Set(ByVal value As RowScrollRegion)
            Me._layout.ActiveRowScrollRegion = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ActiveColScrollRegion() As ColScrollRegion
        Get
            Return Me._layout.ActiveColScrollRegion
        End Get
        Set(ByVal value As ColScrollRegion)
            Me._layout.ActiveColScrollRegion = value
        End Set
    End Property

    Private _tooltip As Infragistics.Win.ToolTip

    Friend ReadOnly Property HasTooltipTool() As Boolean
        Get
            Return Me._tooltip IsNot Nothing
        End Get
    End Property

    Friend ReadOnly Property TooltipTool() As Infragistics.Win.ToolTip
        Get
            If Me._tooltip Is Nothing Then Me._tooltip = New Infragistics.Win.ToolTip(Me)
            Return Me._tooltip
        End Get
    End Property

    Public Overridable ReadOnly Property IsPrinting() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property FlatMode() As Boolean
        Get
            Return Not Me.SupportThemes
        End Get
    End Property

    Protected Friend MustOverride Function GetKeyActionMappings() As KeyActionMappingsBase
    Protected Friend MustOverride Function GetCurrentState() As Long
    Protected Friend MustOverride Function PerformKeyAction(ByVal actionCode As [Enum], ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
    Protected Friend MustOverride Function IsEventInProgress(ByVal eventId As [Enum]) As Boolean
    Protected Friend MustOverride ReadOnly Property InInitializeLayout() As Boolean

    Protected Friend Overridable Sub FireInitializeLayout(ByVal e As InitializeLayoutEventArgs)
    End Sub

    Protected Friend Overridable Sub FireInitializeRow(ByVal e As InitializeRowEventArgs)
    End Sub

    Protected Friend Overridable Sub OnSelectingNextControl()
    End Sub

    Protected Friend Overridable Function OnActiveRowChange(ByVal newActiveRow As UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean
        Return True
    End Function

    Protected Friend Overridable Function OnActiveRowCleared(ByVal update As Boolean) As Boolean
        Return True
    End Function

    Friend Overridable Sub FireBeforeRowRegionScroll(ByVal e As BeforeRowRegionScrollEventArgs)
    End Sub

    Friend Overridable Sub FireAfterRowRegionScroll(ByVal e As RowScrollRegionEventArgs)
    End Sub

    ' Moves the pixels of a region; this stand-in repaints the moved area instead of blitting.
    Friend Sub ScrollDisplay(ByVal dx As Integer, ByVal dy As Integer, ByVal regionRect As Rectangle, ByVal scrollSource As Rectangle, ByRef updateRect As Rectangle, ByVal scrollChildren As Boolean, ByVal invalidate As Boolean, ByVal update As Boolean, ByVal flags As Short)
        updateRect = Rectangle.Union(scrollSource, Rectangle.Intersect(regionRect, New Rectangle(scrollSource.X + dx, scrollSource.Y + dy, scrollSource.Width, scrollSource.Height)))
        If invalidate Then Me.ControlForGridDisplay.Invalidate(updateRect, scrollChildren)
        If update Then Me.ControlForGridDisplay.Update()
    End Sub

    ' A key typed into a cell editor, raised as the grid's own key event (and for a key down,
    ' the grid's key actions).
    Friend Sub OnEditorKey(ByVal keyEvent As KeyEventArgs, ByVal keyPress As KeyPressEventArgs, ByVal up As Boolean)
        If keyPress IsNot Nothing Then
            Me.OnKeyPress(keyPress)
        ElseIf up Then
            Me.OnKeyUp(keyEvent)
        Else
            Me.OnKeyDown(keyEvent)
            ' An Enter no key action took ends the edit, keeping the value typed.
            Dim cell As UltraGridCell = Me._layout.ActiveCell
            If Not keyEvent.Handled AndAlso keyEvent.KeyData = Keys.Enter AndAlso cell IsNot Nothing AndAlso cell.IsInEditMode Then
                keyEvent.Handled = Not cell.ExitEditMode()
            End If
        End If
    End Sub

    Protected Overrides ReadOnly Property ControlUIElement() As ControlUIElementBase
        Get
            Return Me._layout.UIElement
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultSize() As Size
        Get
            Return New Size(300, 200)
        End Get
    End Property

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Me._layout.DirtyMetrics()
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        Me._layout.DirtyMetrics()
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Tab, Keys.Enter, Keys.Escape
                Return Me.GetKeyActionMappings().IsKeyMapped(keyData, Me.GetCurrentState())
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
        If rsr Is Nothing Then Return
        Dim lines As Integer = Math.Max(1, Math.Abs(e.Delta \ 120) * SystemInformation.MouseWheelScrollLines)
        For i As Integer = 1 To lines
            rsr.ScrollByType(If(e.Delta > 0, ScrollEventType.SmallDecrement, ScrollEventType.SmallIncrement))
        Next
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        Me._initializing = True
    End Sub

    Friend ReadOnly Property Initializing() As Boolean
        Get
            Return Me._initializing
        End Get
    End Property

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Me._initializing = False
        If Me._layout.Bands.Count > 0 AndAlso Me._layout.Bands(0).Layout Is Nothing Then Me._layout.Bands.InitializeLayout(Me._layout)
        Me._layout.DirtyGridElement(True)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Me._layout IsNot Nothing Then
            Me._layout.Bind(Nothing)
        End If
        If disposing AndAlso Me._tooltip IsNot Nothing Then
            Me._tooltip.Dispose()
            Me._tooltip = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub
#Region "ISelectionManager"
    Private _dragPivot As GridItemBase
    Private _initialSelection As GridItemBase()

    Private Function ActivateItem(ByVal item As ISelectableItem) As Boolean Implements ISelectionManager.ActivateItem
        Dim gridItem As GridItemBase = TryCast(item, GridItemBase)
        Return gridItem IsNot Nothing AndAlso gridItem.TryActivate()
    End Function

    Private Sub ClearInitialSelection() Implements ISelectionManager.ClearInitialSelection
        Me._initialSelection = Nothing
    End Sub

    Private Sub SetInitialSelection(ByVal item As ISelectableItem) Implements ISelectionManager.SetInitialSelection
        Dim grid As UltraGrid = TryCast(Me, UltraGrid)
        If grid IsNot Nothing Then Me._initialSelection = grid.Selected.AllItems()
    End Sub

    Private Sub DoDragScrollHorizontal(ByVal scrollValue As Integer) Implements ISelectionManager.DoDragScrollHorizontal
        Dim csr As ColScrollRegion = Me.ActiveColScrollRegion
        If csr IsNot Nothing Then csr.Position += scrollValue
    End Sub

    Private Sub DoDragScrollVertical(ByVal scrollValue As Integer) Implements ISelectionManager.DoDragScrollVertical
        Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
        If rsr IsNot Nothing Then rsr.AutoScrollToPoint(Me.PointToClient(Control.MousePosition), scrollValue)
    End Sub

    Private Function DoesDragNeedScrollHorizontal(ByVal mousePos As Point, ByRef scrollValue As Integer) As Boolean Implements ISelectionManager.DoesDragNeedScrollHorizontal
        Dim csr As ColScrollRegion = Me.ActiveColScrollRegion
        If csr Is Nothing Then Return False
        If mousePos.X < csr.Origin Then
            scrollValue = -20
        ElseIf mousePos.X > csr.Origin + csr.VisibleWidth Then
            scrollValue = 20
        Else
            Return False
        End If
        Return True
    End Function

    Private Function DoesDragNeedScrollVertical(ByVal mousePos As Point, ByRef scrollValue As Integer) As Boolean Implements ISelectionManager.DoesDragNeedScrollVertical
        Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
        Return rsr IsNot Nothing AndAlso rsr.ShouldAutoScroll(mousePos, scrollValue)
    End Function

    Private Sub EnterSnakingMode(ByVal item As ISelectableItem) Implements ISelectionManager.EnterSnakingMode
        Me.SetPivotItem(item, False)
    End Sub

    Private Function GetControl() As Control Implements ISelectionManager.GetControl
        Return Me
    End Function

    Private Function GetPivotItem(ByVal item As ISelectableItem) As ISelectableItem Implements ISelectionManager.GetPivotItem
        Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
        Return If(rsr Is Nothing, Nothing, rsr.GetPivotItem())
    End Function

    Private Function GetSelectionStrategy(ByVal item As ISelectableItem) As ISelectionStrategy Implements ISelectionManager.GetSelectionStrategy
        Dim gridItem As GridItemBase = TryCast(item, GridItemBase)
        Return If(gridItem Is Nothing, Nothing, gridItem.SelectionStrategyDefault)
    End Function

    ' Rows, cells and headers are not selected together.
    Private Function IsItemSelectableWithCurrentSelection(ByVal item As ISelectableItem) As Boolean Implements ISelectionManager.IsItemSelectableWithCurrentSelection
        Return TypeOf item Is GridItemBase
    End Function

    Private Function IsMaxSelectedItemsExceeded(ByVal item As ISelectableItem) As Boolean Implements ISelectionManager.IsMaxSelectedItemsExceeded
        Return False
    End Function

    ' The row under the point, or the nearest visible row above or below the rows shown.
    Private Function ItemNearestPoint(ByVal point As Point, ByVal lastItem As ISelectableItem) As ISelectableItem Implements ISelectionManager.ItemNearestPoint
        Dim element As UIElement = Me.DisplayLayout.UIElement.ElementFromPoint(point)
        Dim row As UltraGridRow = If(element Is Nothing, Nothing, CType(element.GetContext(GetType(UltraGridRow), True), UltraGridRow))
        If row IsNot Nothing Then Return row
        Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
        Dim lastRow As UltraGridRow = If(TryCast(lastItem, GridItemBase) Is Nothing, Nothing, CType(lastItem, GridItemBase).GetOwningRow())
        If rsr Is Nothing OrElse lastRow Is Nothing Then Return lastItem
        Dim visRow As VisibleRow = rsr.GetRowAtPoint(point, lastRow)
        Return If(visRow Is Nothing, lastItem, visRow.Row)
    End Function

    ' Dragging with an auto-drag select type selects the range from the row pressed on.
    Private Function OnDragStart(ByVal item As ISelectableItem, ByVal itemPoint As Point) As Boolean Implements ISelectionManager.OnDragStart
        Me._dragPivot = TryCast(item, GridItemBase)
        Return Me._dragPivot IsNot Nothing
    End Function

    Private Sub OnDragMove(ByRef msgInfo As MouseMessageInfo) Implements ISelectionManager.OnDragMove
        If Me._dragPivot Is Nothing Then Return
        Dim item As ISelectableItem = Me.ItemNearestPoint(New Point(msgInfo.X, msgInfo.Y), Me._dragPivot)
        If item IsNot Nothing Then Me.SelectRange(item, True)
    End Sub

    Private Sub OnDragEnd(ByVal cancelled As Boolean) Implements ISelectionManager.OnDragEnd
        Me._dragPivot = Nothing
    End Sub

    Private Sub OnSelectionMouseUp(ByRef msgInfo As MouseMessageInfo) Implements ISelectionManager.OnMouseUp
        Me._dragPivot = Nothing
    End Sub

    Private Function SelectItem(ByVal item As ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements ISelectionManager.SelectItem
        Dim grid As UltraGrid = TryCast(Me, UltraGrid)
        Dim gridItem As GridItemBase = TryCast(item, GridItemBase)
        If grid Is Nothing OrElse gridItem Is Nothing Then Return False
        grid.ChangeItemSelection(gridItem, clearExistingSelection, True)
        Return False
    End Function

    Private Function UnselectItem(ByVal item As ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements ISelectionManager.UnselectItem
        Dim grid As UltraGrid = TryCast(Me, UltraGrid)
        Dim gridItem As GridItemBase = TryCast(item, GridItemBase)
        If grid Is Nothing OrElse gridItem Is Nothing Then Return False
        If clearExistingSelection Then grid.ClearSelection(Nothing)
        grid.ChangeItemSelection(gridItem, False, False)
        Return False
    End Function

    ' Selects the rows from the pivot row to the item's row.
    Private Function SelectRange(ByVal item As ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements ISelectionManager.SelectRange
        Dim grid As UltraGrid = TryCast(Me, UltraGrid)
        Dim gridItem As GridItemBase = TryCast(item, GridItemBase)
        If grid Is Nothing OrElse gridItem Is Nothing Then Return False
        Dim pivot As GridItemBase = If(Me._dragPivot, TryCast(Me.GetPivotItem(item), GridItemBase))
        Dim row As UltraGridRow = gridItem.GetOwningRow()
        If row Is Nothing OrElse pivot Is Nothing OrElse pivot.GetOwningRow() Is Nothing Then Return Me.SelectItem(item, clearExistingSelection)
        If clearExistingSelection Then grid.ClearSelection(Nothing)
        For Each rangeRow As UltraGridRow In row.GetRangeTo(pivot.GetOwningRow())
            grid.ChangeItemSelection(rangeRow, False, True)
        Next
        Return False
    End Function

    Private Function UnselectRange(ByVal item As ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements ISelectionManager.UnselectRange
        Return Me.UnselectItem(item, clearExistingSelection)
    End Function

    Private Sub SetPivotItem(ByVal item As ISelectableItem, ByVal isRangeSelect As Boolean) Implements ISelectionManager.SetPivotItem
        Dim rsr As RowScrollRegion = Me.ActiveRowScrollRegion
        If rsr IsNot Nothing AndAlso Not isRangeSelect Then rsr.SetPivotItem(TryCast(item, GridItemBase))
    End Sub

    ' A click on a cell of a row-select band selects the row.
    Private Sub TranslateItem(ByRef item As ISelectableItem) Implements ISelectionManager.TranslateItem
        Dim cell As UltraGridCell = TryCast(item, UltraGridCell)
        If cell IsNot Nothing AndAlso cell.Band.CellClickActionResolved = CellClickAction.RowSelect Then item = cell.Row
    End Sub
#End Region
End Class
