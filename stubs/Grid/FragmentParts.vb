' Stands in for the missing parts of the grid's partial classes: members their code calls that no
' file of the folder declares.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class RowScrollRegion
    ' Whether the region needs its vertical scrollbar.
    Friend Overrides Function RequiresRegenerationCore(ByVal force As Boolean) As Boolean
        Select Case Me.ScrollbarResolved
            Case Scrollbar.Hide : Return False
            Case Scrollbar.Show : Return True
            Case Else : Return Me.RowsOverflow()
        End Select
    End Function

    ' True when the visible rows do not all fit below the headers.
    Friend Function RowsOverflow() As Boolean
        If Me.Layout Is Nothing OrElse Me.Layout.Bands.Count = 0 Then Return False
        Dim rows As RowsCollection = Me.Layout.Rows
        If rows.VisibleRowCount = 0 Then Return False
        Dim first As UltraGridRow = Me.FirstRow
        If first IsNot Nothing AndAlso first.VisibleIndex > 0 Then Return True
        Dim available As Integer = Me.Extent - Me.Layout.ViewStyleImpl.GetHeaderAreaHeight()
        Dim used As Integer = 0
        For i As Integer = 0 To rows.VisibleRowCount - 1
            used += rows.GetRowAtVisibleIndex(i).TotalHeight
            If used > available Then Return True
        Next
        Return False
    End Function

    Friend Overrides Sub Resize(ByVal force As Boolean)
        If force Then Me.SetDirty(True)
        Me.PositionScrollbar(force)
    End Sub
End Class

Partial Friend Class DragCursorManager
    ' Shows the cursor of the current drag state.
    Private Sub amq()
        Select Case Me._currentCursor
            Case CursorKind.DropHere : Me._grid.Cursor = If(Me._validCursor, Cursors.Default)
            Case CursorKind.NoDrop : Me._grid.Cursor = If(Me._invalidCursor, Cursors.No)
            Case Else : Me._grid.Cursor = Cursors.Default
        End Select
    End Sub
End Class

Partial Friend Class DragImageWindow
    ' A hidden, double-buffered window that is not a tab stop.
    Private Sub ani()
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.Visible = False
    End Sub
End Class

Partial Friend Class DropIndicatorWindow
    ' Sizes the indicator for an arrow pointing down (between headers) or sideways.
    Private Sub apx(ByVal dragWindowRect As Rectangle, ByVal pointingDown As Boolean)
        Me._isPointingDown = pointingDown
        Me.Size = If(pointingDown, New Size(TriangleWidth * 3, TriangleHeight + ArrowOffset), New Size(TriangleWidth + ArrowOffset, TriangleHeight * 3))
    End Sub
End Class

Partial Friend MustInherit Class DragStrategyBase
    ' How many group headers are being dragged.
    Protected Function aok() As Integer
        Return Me._selectedGroupHeaders.Count
    End Function

    ' Sets which side of the target group the drop goes to.
    Protected Sub __n8fe97b4cca995b7fa86bb6f0(ByVal dropTarget As DropTarget, ByVal point As Point, ByVal dragWindowRect As Rectangle)
        Dim header As GroupHeader = dropTarget.GroupHeader
        If header Is Nothing OrElse Me._targetColRegion Is Nothing Then Return
        Dim left As Integer = header.GetOrigin(Me._targetColRegion, True)
        dropTarget.DropLocation = If(point.X < left + header.Extent \ 2, DropPosition.Left, DropPosition.Right)
    End Sub

    ' True when the dragged groups would land where they already are.
    Protected Function aoj(ByVal groups As ArrayList, ByVal selected As ArrayList) As Boolean
        Dim current As ArrayList = Me._band.il()
        If current.Count <> groups.Count Then Return False
        For i As Integer = 0 To groups.Count - 1
            If current(i) IsNot groups(i) Then Return False
        Next
        Return True
    End Function

    ' Holds the grid's painting while the groups are rebuilt.
    Protected Sub aol(ByVal suspend As Boolean)
        If suspend Then
            Me._grid.BeginUpdate()
        Else
            Me._grid.EndUpdate()
        End If
    End Sub

    ' The group header's position in the new order.
    Protected Function aoi(ByVal header As GroupHeader, ByVal groups As ArrayList) As Integer
        Return groups.IndexOf(header)
    End Function

    ' The headers of the groups in the array.
    Protected Shared Function aoh(ByVal groups As Object()) As GroupHeader()
        If groups Is Nothing Then Return Nothing
        Dim headers(groups.Length - 1) As GroupHeader
        For i As Integer = 0 To groups.Length - 1
            headers(i) = CType(groups(i), UltraGridGroup).Header
        Next
        Return headers
    End Function
End Class

Partial Friend Class GroupByButtonDragStrategy
    Private _draggedHeader As HeaderBase

    Friend Overrides Function BeginDrag(ByVal header As HeaderBase) As Boolean
        Me._draggedHeader = header
        Me._isDragArmed = header IsNot Nothing
        Return Me._isDragArmed
    End Function

    ' A group-by button can be dropped on the group-by box.
    Friend Overrides Function DragOverHelper(ByVal targetPt As Point, ByVal dropTargetInfo As DropTarget, ByVal dragWindowRect As Rectangle) As Boolean
        Return dropTargetInfo.GroupByBox IsNot Nothing
    End Function

    ' Dropping a column's button on the group-by box sorts the band by that column.
    Friend Overrides Function CompleteDrop(ByVal targetPt As Point, ByVal dropTargetInfo As DropTarget, ByVal dragWindowRect As Rectangle) As Boolean
        If Not Me._isDragArmed OrElse dropTargetInfo.GroupByBox Is Nothing OrElse Me._draggedHeader Is Nothing OrElse Me._draggedHeader.Column Is Nothing Then Return False
        Me._draggedHeader.Column.SetSortIndicator(SortIndicator.Ascending, False)
        Return True
    End Function

    ' Group-by buttons stand for columns, never for column groups.
    Friend Overrides Function CollectSelectedGroups(ByVal header As HeaderBase) As Boolean
        Me._selectedGroupHeaders.Clear()
        Return False
    End Function

    Protected Overrides Function IsGroupItem(ByVal item As GridItemBase) As Boolean
        Return TypeOf item Is GroupHeader
    End Function
End Class

Partial Friend Class ColumnsCollectionDialog
    Private Sub InitializeComponent()
        Me.OK = New Button()
        Me.Cancel = New Button()
        Me.MoveUp = New Button()
        Me.MoveDown = New Button()
        Me.label1 = New Label()
        Me.label2 = New Label()
        Me.columnsList = New ColumnList()
        Me.PropertyGrid1 = New Infragistics.Shared.UltraPropPagePropertyGrid()
        Me.contextMenu1 = New ContextMenu()
        Me.menuItem1 = New MenuItem("Move Up", AddressOf Me.OnMoveUp)
        Me.menuItem2 = New MenuItem("Move Down", AddressOf Me.OnMoveDown)
        Me.menuItem3 = New MenuItem("-")
        Me.menuItem4 = New MenuItem("Hidden", AddressOf Me.OnToggleHidden)
        Me.contextMenu1.MenuItems.AddRange(New MenuItem() {Me.menuItem1, Me.menuItem2, Me.menuItem3, Me.menuItem4})
        Me.label1.SetBounds(8, 8, 200, 16)
        Me.label1.Text = "Columns"
        Me.label2.SetBounds(216, 8, 280, 16)
        Me.label2.Text = "Properties"
        Me.columnsList.SetBounds(8, 28, 200, 300)
        Me.columnsList.DrawMode = DrawMode.OwnerDrawFixed
        Me.columnsList.ContextMenu = Me.contextMenu1
        AddHandler Me.columnsList.SelectedIndexChanged, AddressOf Me.OnSelectedColumnChanged
        Me.MoveUp.SetBounds(8, 336, 96, 24)
        Me.MoveUp.Text = "Move Up"
        AddHandler Me.MoveUp.Click, AddressOf Me.OnMoveUp
        Me.MoveDown.SetBounds(112, 336, 96, 24)
        Me.MoveDown.Text = "Move Down"
        AddHandler Me.MoveDown.Click, AddressOf Me.OnMoveDown
        Me.PropertyGrid1.SetBounds(216, 28, 280, 332)
        Me.OK.SetBounds(336, 368, 76, 24)
        Me.OK.Text = "OK"
        Me.OK.DialogResult = DialogResult.OK
        Me.Cancel.SetBounds(420, 368, 76, 24)
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = DialogResult.Cancel
        AddHandler Me.Cancel.Click, AddressOf Me.OnCancel
        Me.AcceptButton = Me.OK
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New Size(504, 400)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.Text = "Columns"
        Me.Controls.AddRange(New Control() {Me.label1, Me.label2, Me.columnsList, Me.MoveUp, Me.MoveDown, Me.PropertyGrid1, Me.OK, Me.Cancel})
    End Sub

    Private ReadOnly Property SelectedColumn() As UltraGridColumn
        Get
            Return TryCast(Me.columnsList.SelectedItem, UltraGridColumn)
        End Get
    End Property

    Private Sub OnSelectedColumnChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.PropertyGrid1.SelectedObject = Me.SelectedColumn
    End Sub

    Private Sub MoveSelected(ByVal delta As Integer)
        Dim column As UltraGridColumn = Me.SelectedColumn
        If column Is Nothing Then Return
        column.Header.VisiblePosition = Math.Max(0, column.Header.VisiblePosition + delta)
        Me.columnsList.Invalidate()
    End Sub

    Private Sub OnMoveUp(ByVal sender As Object, ByVal e As EventArgs)
        Me.MoveSelected(-1)
    End Sub

    Private Sub OnMoveDown(ByVal sender As Object, ByVal e As EventArgs)
        Me.MoveSelected(1)
    End Sub

    Private Sub OnToggleHidden(ByVal sender As Object, ByVal e As EventArgs)
        Dim column As UltraGridColumn = Me.SelectedColumn
        If column IsNot Nothing Then column.Hidden = Not column.Hidden
    End Sub

    ' Cancel puts the columns back as they were when the dialog opened.
    Private Sub OnCancel(ByVal sender As Object, ByVal e As EventArgs)
        Me.layoutStream.Position = 0
        Me.gridColumns.Band.Layout.Load(Me.layoutStream)
    End Sub

    Private Sub OnPropChange(ByVal propChange As PropChangeInfo)
        Me.columnsList.Invalidate()
        Me.PropertyGrid1.Refresh()
    End Sub
End Class

Partial Friend Class ColumnListBox
    ' Makes the list scroll sideways as far as its widest item.
    Protected Sub ResetHorizontalExtent()
        Dim widest As Integer = 0
        For Each item As Object In Me.Items
            widest = Math.Max(widest, TextRenderer.MeasureText(Convert.ToString(item), Me.Font).Width + 2 * HORIZONTAL_MARGIN)
        Next
        Me.HorizontalExtent = widest
        Me.lastHorizontalExtent = New Size(widest, Me.ItemHeight)
    End Sub

    Private Sub DoCustomDraw(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index <> INDEX_NONE AndAlso e.Index < Me.Items.Count Then
            Dim bounds As Rectangle = e.Bounds
            bounds.Inflate(-HORIZONTAL_MARGIN, -VERTICAL_MARGIN \ 2)
            TextRenderer.DrawText(e.Graphics, Convert.ToString(Me.Items(e.Index)), e.Font, bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        End If
        e.DrawFocusRectangle()
    End Sub
End Class

Partial Friend Class ColumnList
    Friend Sub AddColumn(ByVal column As UltraGridColumn)
        Me.Items.Add(column)
        Me.ResetHorizontalExtent()
    End Sub
End Class

Partial Public Class UltraCombo
    Public Sub New()
        MyBase.New()
        Me.license = CType(LicenseManager.Validate(GetType(UltraCombo), Me), UltraLicense)
    End Sub

    ' Keys typed in the combo's text box that move through or open the list.
    Friend Sub ProcessTextBoxKey(ByVal e As KeyEventArgs)
        If Me.KeyActionMappings.IsKeyMapped(e.KeyData, CLng(Me.CurrentState)) Then
            Me.OnKeyDown(e)
            e.Handled = True
        End If
    End Sub

    ' A row picked in the list closes it and shows the row's text.
    Friend Sub OnRowPicked()
        Dim index As Integer = DirectCast(Me, IValueList).SelectedItemIndex
        Me.HideDropDown()
        If index >= 0 Then Me.ApplyDisplayText(DirectCast(Me, IValueList).GetText(index))
    End Sub
End Class

Partial Public MustInherit Class ScrollRegionBase
    Friend Sub New(ByVal collection As ScrollRegionsCollectionBase)
        Me._collection = collection
    End Sub

    ' Reads back what SerializeRegion wrote.
    Friend Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        For Each entry As System.Runtime.Serialization.SerializationEntry In info
            Select Case entry.Name
                Case "Hidden" : Me._hidden = CBool(entry.Value)
                Case "Scrollbar" : Me._scrollbar = CType(entry.Value, Scrollbar)
                Case "SizingMode" : Me._sizingMode = CType(entry.Value, SizingMode)
                Case "Extent" : Me._extent = CInt(entry.Value)
                Case "Tag" : Me.DeserializeTag(entry)
            End Select
        Next
    End Sub

    ' Whether the region can show its rows with the scrollbar setting it has.
    Friend Overridable Function VerifyCanDisplayRows(ByVal verifyAllCRs As Boolean) As Boolean
        Return Not Me.Hidden AndAlso Me.CanScrollbarBeShown
    End Function

    ' Shows the scrollbar when the region needs it.
    Friend Overridable Sub PositionScrollbar(ByVal resetScroll As Boolean)
        Me.ShowScrollbar(Me.RequiresRegeneration() AndAlso Not Me.Hidden, resetScroll)
    End Sub
End Class
