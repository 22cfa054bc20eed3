Imports System.ComponentModel

' A grid that takes mouse clicks at a point, as the mouse would give them.
Public Class TestGrid
    Inherits UltraGrid

    Public Sub ClickAt(ByVal pt As Point)
        Me.OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
        Me.OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
    End Sub

    Public Sub ClickElement(ByVal type As Type, ByVal context As Object)
        Me.Refresh()
        Dim element As UIElement = Me.DisplayLayout.UIElement.GetDescendant(type, context)
        Dim r As Rectangle = element.Rect
        Me.ClickAt(New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
    End Sub
End Class

' Each test shows a grid on a form, bound to a DataView over a DataTable of five foods.
Public Class GridTests
    Implements IDisposable

    Private ReadOnly form As New Form()
    Private ReadOnly table As New DataTable("Food")
    Private ReadOnly grid As New TestGrid()
    Private ReadOnly events As New List(Of String)

    Public Sub New()
        table.Columns.Add("ID", GetType(Integer))
        table.Columns.Add("Name", GetType(String))
        table.Columns.Add("Amount", GetType(Decimal))
        For Each name As String In {"Oak", "Birch", "Maple", "Ash", "Elm"}
            table.Rows.Add(table.Rows.Count + 1, name, table.Rows.Count * 1.5D)
        Next
        form.Size = New Size(400, 300)
        grid.Dock = DockStyle.Fill
        form.Controls.Add(grid)
        grid.DataSource = table.DefaultView
        form.Show()
        grid.Refresh()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Names() As String
        Return String.Join(",", grid.Rows.Cast(Of UltraGridRow)().Select(Function(r) CStr(r.Cells("Name").Value)))
    End Function

    <Fact>
    Public Sub BindingShowsTheRowsAndColumns()
        Assert.Equal({"ID", "Name", "Amount"}, grid.DisplayLayout.Bands(0).Columns.Cast(Of UltraGridColumn)().Select(Function(c) c.Key).ToArray())
        Assert.Equal("Oak,Birch,Maple,Ash,Elm", Names())
        Assert.Equal(4.5D, grid.Rows(3).Cells("Amount").Value)
        Assert.NotNull(grid.DisplayLayout.UIElement.GetDescendant(GetType(HeaderUIElement), grid.DisplayLayout.Bands(0).Columns("Name").Header))
        Assert.NotNull(grid.DisplayLayout.UIElement.GetDescendant(GetType(RowUIElement), grid.Rows(4)))
    End Sub

    <Fact>
    Public Sub CellValueWritesTheDataRowAndUpdateDataEndsTheEdit()
        grid.Rows(1).Cells("Name").Value = "Beech"
        Assert.Equal("Beech", table.Rows(1)("Name"))
        Assert.True(table.Rows(1).HasVersion(DataRowVersion.Proposed))
        grid.UpdateData()
        Assert.False(table.Rows(1).HasVersion(DataRowVersion.Proposed))
        Assert.Equal("Beech", table.Rows(1)("Name", DataRowVersion.Current))
    End Sub

    <Fact>
    Public Sub HidingRowsChangesVisibleRowCount()
        grid.Rows(0).Hidden = True
        grid.Rows(2).Hidden = True
        Assert.Equal(3, grid.Rows.VisibleRowCount)
        Assert.Same(grid.Rows(1), grid.Rows.GetRowAtVisibleIndex(0))
        Assert.Same(grid.Rows(3), grid.Rows.GetRowAtVisibleIndex(1))
        Assert.Equal(5, grid.Rows.Count)
    End Sub

    <Fact>
    Public Sub DeleteSelectedRowsDeletesThemAfterBeforeRowsDeleted()
        AddHandler grid.BeforeRowsDeleted, Sub(s, e)
                                                events.Add("Before " & e.Rows.Length)
                                                e.DisplayPromptMsg = False
                                            End Sub
        grid.Rows(1).Selected = True
        grid.Rows(3).Selected = True
        grid.DeleteSelectedRows()
        Assert.Equal({"Before 2"}, events)
        Assert.Equal(3, table.DefaultView.Count)
        Assert.Equal("Oak,Maple,Elm", Names())
    End Sub

    <Fact>
    Public Sub SortIndicatorSortsAndRaisesAfterSortChange()
        AddHandler grid.AfterSortChange, Sub(s, e) events.Add("AfterSortChange")
        grid.DisplayLayout.Bands(0).Columns("Name").SortIndicator = SortIndicator.Descending
        Assert.Equal("Oak,Maple,Elm,Birch,Ash", Names())
        Assert.Equal({"AfterSortChange"}, events)
        grid.DisplayLayout.Bands(0).Columns("Name").SortIndicator = SortIndicator.Ascending
        Assert.Equal("Ash,Birch,Elm,Maple,Oak", Names())
    End Sub

    <Fact>
    Public Sub CancellingBeforeCellUpdateKeepsTheOldValue()
        AddHandler grid.BeforeCellUpdate, Sub(s, e)
                                               events.Add("Before " & CStr(e.NewValue))
                                               e.Cancel = CStr(e.NewValue) = "Pine"
                                           End Sub
        Dim cell As UltraGridCell = grid.Rows(2).Cells("Name")
        For Each text As String In {"Pine", "Fir"}
            grid.ActiveCell = cell
            Assert.True(grid.PerformAction(UltraGridAction.EnterEditMode, False, False))
            cell.Column.Editor.Value = text
            grid.PerformAction(UltraGridAction.ExitEditMode, False, False)
            grid.PerformAction(UltraGridAction.UndoCell, False, False)
            Assert.Equal(If(text = "Pine", "Maple", "Fir"), cell.Value)
        Next
        Assert.Equal({"Before Pine", "Before Fir"}, events)
        Assert.Equal("Fir", table.Rows(2)("Name"))
    End Sub

    <Fact>
    Public Sub UpdateKeepsAnUnboundValueAndCancelUpdatePutsItBack()
        grid.DisplayLayout.Bands(0).Columns.Add("Note")
        Dim cell As UltraGridCell = grid.Rows(1).Cells("Note")
        cell.Value = "fresh"
        grid.Rows(1).Update()
        cell.Value = "stale"
        grid.Rows(1).CancelUpdate()
        Assert.Equal("fresh", cell.Value)
    End Sub

    <Fact>
    Public Sub ClickOnAButtonCellRaisesClickCellButton()
        Dim column As UltraGridColumn = grid.DisplayLayout.Bands(0).Columns.Add("Go")
        column.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button
        column.ButtonDisplayStyle = ButtonDisplayStyle.Always
        AddHandler grid.ClickCellButton, Sub(s, e) events.Add("Click " & CStr(e.Cell.Row.Cells("Name").Value))
        grid.ClickElement(GetType(CellButtonUIElement), grid.Rows(3).Cells("Go"))
        Assert.Equal({"Click Ash"}, events)
    End Sub

    <Fact>
    Public Sub ClickOnARowActivatesIt()
        AddHandler grid.AfterRowActivate, Sub(s, e) events.Add("Activate " & CStr(grid.ActiveRow.Cells("Name").Value))
        grid.ClickElement(GetType(RowSelectorUIElement), grid.Rows(2))
        Assert.Same(grid.Rows(2), grid.ActiveRow)
        Assert.Equal({"Activate Maple"}, events)
    End Sub

    <Fact>
    Public Sub ChangesOfTheViewReachTheRows()
        table.DefaultView.RowFilter = "ID > 2"
        Assert.Equal("Maple,Ash,Elm", Names())
        table.Rows.Add(6, "Pine", 0D)
        table.Rows(3).Delete()
        Assert.Equal("Maple,Elm,Pine", Names())
        table.DefaultView.RowFilter = ""
        Assert.Equal("Oak,Birch,Maple,Elm,Pine", Names())
    End Sub

    <Fact>
    Public Sub ComboReturnsTheValueOfThePickedRow()
        Dim combo As New UltraCombo()
        form.Controls.Add(combo)
        combo.DataSource = table.DefaultView
        combo.ValueMember = "ID"
        combo.DisplayMember = "Name"
        combo.ActiveRow = combo.Rows(3)
        Assert.Equal(4, combo.Value)
        Assert.Equal("Ash", combo.Text)
        ' A drop-down list has no edit window to take a text that a TextChanged handler changed.
        combo.DropDownStyle = UltraComboStyle.DropDownList
        AddHandler combo.TextChanged, Sub(s, e) If combo.Text = "Birch" Then combo.Text = "Maple"
        combo.ActiveRow = combo.Rows(1)
        Assert.Equal("Maple", combo.Text)
    End Sub
End Class
