Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Diagnostics

Imports ADODB

Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " TreeRecipeType "

    ''' <summary>
    ''' Works only on the grid rows currently visible, meaning the recipes in the selected node. At
    ''' the root every row is visible, so every recipe would be taken. For each such recipe it
    ''' removes all of its dvRecipe_Type_Res rows, whatever group or type they belong to. It then
    ''' deletes the selected grid rows, commits the changes, calls DatabaseUpdate and re-applies the
    ''' node filter.
    ''' </summary>
    Private Sub TreeRecipeDeleteAllRecipesInNode()
        Dim I As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        With Me.gridRecipe
            ' The selection type is changed only for this method and is set back to
            ' ExtendedAutoDrag after the rows are deleted.
            .DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag
            For Temp1 = 0 To (.Rows.VisibleRowCount - 1)
                ' Selecting each visible row here marks the rows that DeleteSelectedRows removes
                ' later.
                .Rows.GetRowAtVisibleIndex(Temp1).Selected = True
                Temp2 = .Rows.GetRowAtVisibleIndex(Temp1).Cells("Recipe_Cod").Value
                ' Each pass scans dvRecipe_Type_Res from index 0, deletes the first row with this
                ' recipe code and starts again, because a delete shifts the indexes of later rows.
                ' The loop ends only after a full pass finds no match. Example: a recipe filed
                ' under two types takes three passes: two deletes, then one pass that leaves Temp3
                ' True.
                Do
                    Temp3 = True
                    For Temp4 = 0 To dvRecipe_Type_Res.Count - 1
                        If dvRecipe_Type_Res.Item(Temp4).Item("Recipe_Cod") = Temp2 Then
                            Me.dvRecipe_Type_Res.Delete(Temp4)
                            Temp3 = False
                            Exit For
                        End If
                    Next
                Loop Until Temp3
                I = I + 1
                Temp5 = .Rows.GetRowAtVisibleIndex(Temp1).Cells("Recipe").Text
                Me.UltraStatusBar1.Panels.Item("TextPanel").Text = I & " " & Temp5
                ' DoEvents lets the status bar repaint during a long delete. The wait cursor is
                ' set again afterwards because processing messages can restore the normal cursor.
                Application.DoEvents()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Next
            'Delete the recipes from the datagrid
            Me.UltraStatusBar1.Panels.Item("TextPanel").Text = "Deleting " & I & " recipes. Please wait..."
            Application.DoEvents()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Deleting is allowed only around this call and switched off again straight after, so
            ' the grid never lets users delete rows directly.
            .DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True
            .DeleteSelectedRows()
            ' UpdateData commits the grid's pending row deletes to its data source before
            ' DatabaseUpdate runs.
            .UpdateData()
            .DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
            .DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
        End With

        DatabaseUpdate()
        ' gridRecipeLoad re-applies the hidden/visible filter to the rows that remain.
        gridRecipeLoad()
        StatusBarInit()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Order matters here. The toolbars are updated for the new node first, then the rows are
    ''' filtered, then the first visible row is activated. The row-activate handler is called
    ''' directly, with an empty string as sender, so its handling also runs when the node has no
    ''' recipes and no row was activated.
    ''' </summary>
    Private Sub TreeRecipeType_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeRecipeType.AfterSelect
        tlbrRecipeTypeDisplay()
        Application.DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        gridRecipeLoad()
        gridRecipeInit()
        gridRecipe_AfterRowActivate("", System.EventArgs.Empty)
        StatusBarInit()
    End Sub

    ''' <summary>
    ''' When a collapse hides the active node, activation moves up to the nearest ancestor that is
    ''' still shown. In the level-2 case the root check reads the possibly updated ActiveNode.
    ''' Example: a type is active, its group is expanded and the root is collapsed. The first check
    ''' is skipped and the root becomes active.
    ''' </summary>
    Private Sub TreeRecipeType_AfterCollapse(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles TreeRecipeType.AfterCollapse
        With Me.TreeRecipeType
            Select Case .ActiveNode.Level
                Case 1
                    If Not .ActiveNode.Parent.Expanded Then
                        .ActiveNode = .ActiveNode.Parent
                        .ActiveNode.Selected = True
                        .ActiveNode.BringIntoView()
                    End If
                Case 2
                    If Not .ActiveNode.Parent.Expanded Then
                        .ActiveNode = .ActiveNode.Parent
                        .ActiveNode.Selected = True
                        .ActiveNode.BringIntoView()
                    End If
                    If Not .ActiveNode.RootNode.Expanded Then
                        .ActiveNode = .ActiveNode.RootNode
                        .ActiveNode.Selected = True
                        .ActiveNode.BringIntoView()
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Tool keys other than these four are ignored.
    ''' </summary>
    Private Sub UTMRecipeType_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles utmRecipeType.ToolClick
        Select Case e.Tool.Key
            Case Is = "New"
                TreeRecipeTypeNewNode()
            Case Is = "Edit"
                ' Starts in-place label editing of the active node.
                TreeRecipeType.ActiveNode.BeginEdit()
            Case Is = "Move"
                TreeRecipeTypeMoveNode()
            Case Is = "Delete"
                TreeRecipeTypeDeleteNode()
        End Select
    End Sub
    ''' <summary>
    ''' Every toolbar list dropdown is cancelled, so users cannot open the toolbar list on this
    ''' toolbar.
    ''' </summary>
    Private Sub UTMRecipeType_BeforeToolbarListDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs) Handles utmRecipeType.BeforeToolbarListDropdown
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Sets tooltip and enabled state per tree level, and keeps the main menu items (NewNode,
    ''' EditNode, MoveNode, DeleteNode) matching the tree toolbar. The root allows only New, which
    ''' adds a group. A group allows New, Edit and Delete. A type allows all four. Disabled tools
    ''' get an empty tooltip. Levels above 2 leave every state unchanged. An active node is
    ''' required, because its Level is read.
    ''' </summary>
    Private Sub tlbrRecipeTypeDisplay()
        With Me.utmRecipeType
            Select Case TreeRecipeType.ActiveNode.Level
                Case Is = 0
                    .Tools.Item("New").SharedProps.ToolTipText = "Add a New Recipe Group"
                    .Tools.Item("New").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("NewNode").SharedProps.Enabled = True
                    .Tools.Item("Edit").SharedProps.ToolTipText = String.Empty
                    .Tools.Item("Edit").SharedProps.Enabled = False
                    utmMainMenu.Tools.Item("EditNode").SharedProps.Enabled = False
                    .Tools.Item("Move").SharedProps.ToolTipText = String.Empty
                    .Tools.Item("Move").SharedProps.Enabled = False
                    utmMainMenu.Tools.Item("MoveNode").SharedProps.Enabled = False
                    .Tools.Item("Delete").SharedProps.ToolTipText = String.Empty
                    .Tools.Item("Delete").SharedProps.Enabled = False
                    utmMainMenu.Tools.Item("DeleteNode").SharedProps.Enabled = False
                Case Is = 1
                    .Tools.Item("New").SharedProps.ToolTipText = "Add a New Recipe Type to this Recipe Group"
                    .Tools.Item("New").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("NewNode").SharedProps.Enabled = True
                    .Tools.Item("Edit").SharedProps.ToolTipText = "Edit this Recipe Group"
                    .Tools.Item("Edit").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("EditNode").SharedProps.Enabled = True
                    .Tools.Item("Move").SharedProps.ToolTipText = String.Empty
                    .Tools.Item("Move").SharedProps.Enabled = False
                    utmMainMenu.Tools.Item("MoveNode").SharedProps.Enabled = False
                    .Tools.Item("Delete").SharedProps.ToolTipText = "Delete this Recipe Group and optionally all Recipes in the Group"
                    .Tools.Item("Delete").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("DeleteNode").SharedProps.Enabled = True
                Case Is = 2
                    .Tools.Item("New").SharedProps.ToolTipText = "Add a New Recipe Type to the Recipe Group"
                    .Tools.Item("New").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("NewNode").SharedProps.Enabled = True
                    .Tools.Item("Edit").SharedProps.ToolTipText = "Edit this Recipe Type"
                    .Tools.Item("Edit").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("EditNode").SharedProps.Enabled = True
                    .Tools.Item("Move").SharedProps.ToolTipText = "To move a Recipe Type, use the mouse to drag it to another Group"
                    .Tools.Item("Move").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("MoveNode").SharedProps.Enabled = True
                    .Tools.Item("Delete").SharedProps.ToolTipText = "Delete this Recipe Type and optionally all Recipes in the Type"
                    .Tools.Item("Delete").SharedProps.Enabled = True
                    utmMainMenu.Tools.Item("DeleteNode").SharedProps.Enabled = True
            End Select
        End With
    End Sub

    Private Sub TreeRecipeType_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TreeRecipeType.KeyPress
        ' Enter is marked handled so the tree takes no further action on it.
        If e.KeyChar = Chr(Keys.Enter) Then
            e.Handled = True
        End If
    End Sub

#End Region

#Region " gridRecipe "

    ''' <summary>
    ''' Each dvNutrient row names two band-0 columns, and every Field and AvailableField value must
    ''' match an existing column. The Field column gets the Abbrev caption and two-decimal format.
    ''' The AvailableField column becomes a blank-headed column 5 pixels wide.
    ''' </summary>
    Private Sub NutrientHeadersInit()
        With Me.gridRecipe.DisplayLayout.Bands(0)
            For Temp1 = 0 To dvNutrient.Count - 1
                .Columns.Item(dvNutrient.Item(Temp1).Item("Field")).Header.Caption = dvNutrient.Item(Temp1).Item("Abbrev")
                .Columns.Item(dvNutrient.Item(Temp1).Item("Field")).Format = "N2"
                .Columns.Item(dvNutrient.Item(Temp1).Item("AvailableField")).Header.Caption = " "
                .Columns.Item(dvNutrient.Item(Temp1).Item("AvailableField")).Header.Column.Width = 5
            Next
        End With

        Me.gridRecipe.DisplayLayout.Bands(0).Columns.Item("Recipe").Width = 250
        ' Splitting the column scroll region at 250 pixels, the width of the Recipe column, and
        ' making Recipe exclusive to the first region keeps recipe names fixed while the nutrient
        ' columns scroll.
        Me.gridRecipe.DisplayLayout.ColScrollRegions.Item(0).Split(250)

        Me.gridRecipe.DisplayLayout.Bands(0).Columns.Item("Recipe").Header.ExclusiveColScrollRegion = Me.gridRecipe.DisplayLayout.ColScrollRegions(0)
    End Sub

    ''' <summary>
    ''' Filters by hiding grid rows rather than removing them, matching rows through the tree node
    ''' text. Node text must therefore equal the stored Recipe_Grp and Recipe_Typ values. The local
    ''' Temp2 and Temp3 arrays shadow the form fields of the same names. Ends by calling
    ''' tlbrRecipeDisplay.
    ''' </summary>
    Private Sub gridRecipeLoad()
        Dim Temp2(), Temp3()
        Select Case TreeRecipeType.ActiveNode.Level
            Case Is = 0
                For Temp1 = Me.gridRecipe.Rows.Count - 1 To 0 Step -1
                    Me.gridRecipe.Rows(Temp1).Hidden = False
                Next
            Case Is = 1
                ' DataView.Find needs its key to follow the Sort columns. For a group, the sort
                ' becomes group plus code, so the key is {group text, recipe code}. Example: group
                ' "Desserts" and code 17 give Find({"Desserts", 17}), and a result of -1 hides the
                ' row.
                Me.dvRecipe_Type_Res.Sort = "Recipe_Grp, Recipe_Cod"
                For Temp1 = Me.gridRecipe.Rows.Count - 1 To 0 Step -1
                    ReDim Temp2(1)
                    Temp2(0) = TreeRecipeType.ActiveNode.Text
                    Temp2(1) = Me.gridRecipe.Rows(Temp1).Cells("Recipe_Cod").Value
                    Temp3 = Temp2
                    If Me.dvRecipe_Type_Res.Find(Temp3) = -1 Then
                        Me.gridRecipe.Rows(Temp1).Hidden = True
                    Else
                        Me.gridRecipe.Rows(Temp1).Hidden = False
                    End If
                Next
                ' Restores the three-column sort that the level-2 branch's Find key depends on.
                Me.dvRecipe_Type_Res.Sort = "Recipe_Grp, Recipe_Typ, Recipe_Cod"
            Case Is = 2
                For Temp1 = Me.gridRecipe.Rows.Count - 1 To 0 Step -1
                    ReDim Temp2(2)
                    ' A type node's key is {group text from the parent node, type text, recipe
                    ' code}.
                    Temp2(0) = TreeRecipeType.ActiveNode.Parent.Text
                    Temp2(1) = TreeRecipeType.ActiveNode.Text
                    Temp2(2) = Me.gridRecipe.Rows(Temp1).Cells("Recipe_Cod").Value
                    Temp3 = Temp2
                    If Me.dvRecipe_Type_Res.Find(Temp3) = -1 Then
                        Me.gridRecipe.Rows(Temp1).Hidden = True
                    Else
                        Me.gridRecipe.Rows(Temp1).Hidden = False
                    End If
                Next
        End Select
        tlbrRecipeDisplay()
    End Sub

    Private Sub gridRecipeInit()

        ' Does nothing when the selected node has no visible recipes.
        If gridRecipe.Rows.VisibleRowCount > 0 Then
            gridRecipe.Rows.GetRowAtVisibleIndex(0).Activate()
            gridRecipe.ActiveRowScrollRegion.ScrollRowIntoView(gridRecipe.ActiveRow)
        End If

    End Sub

    ''' <summary>
    ''' Enter selects the active row and Leave deselects it, so the row is highlighted only while
    ''' the grid has focus. Errors, such as no active row, are ignored.
    ''' </summary>
    Private Sub gridRecipe_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRecipe.Enter
        Try
            If Me.gridRecipe.Rows.VisibleRowCount > 0 Then
                Me.gridRecipe.ActiveRow.Selected = True
            End If
        Catch
        End Try
    End Sub

    Private Sub gridRecipe_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRecipe.Leave
        Try
            If Me.gridRecipe.Rows.VisibleRowCount > 0 Then
                Me.gridRecipe.ActiveRow.Selected = False
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hit-tests the point where the mouse was released. GetContext finds the row even when the
    ''' element under the pointer is a cell or another part inside the row. Any error leaves
    ''' RowClick unchanged.
    ''' </summary>
    Private Sub gridRecipe_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridRecipe.MouseUp
        Try
            Dim sctlPoint As System.Drawing.Point
            Dim it As Infragistics.Win.UIElement
            Dim row As UltraGridRow
            'Returns the element at the point clicked
            sctlPoint = New Point(e.X, e.Y)
            it = gridRecipe.DisplayLayout.UIElement.ElementFromPoint(sctlPoint)
            'Returns the context of the object selected
            row = it.GetContext(GetType(UltraGridRow))
            'If a row is not selected then set the Row click conditional to false
            If row Is Nothing Then
                Me.RowClick = False
                Exit Sub
            Else
                Me.RowClick = True
            End If
        Catch
        End Try
    End Sub

    Private Sub gridRecipe_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRecipe.DoubleClick
        ' Double-clicks on headers, scrollbars or empty space do nothing, because MouseUp cleared
        ' RowClick for them. The flag is reset first, so one row click opens at most one action.
        If RowClick = True Then
            RowClick = False
            ' Sends the Ctrl+F7 keystroke to the active window rather than calling a method
            ' directly.
            System.Windows.Forms.SendKeys.Send("^({F7})")
        End If
    End Sub

#End Region

#Region " UltraToolbarsManager "

    Private Sub UTMRecipe_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles utmRecipe.ToolClick
        Select Case e.Tool.Key
            Case Is = "New", "Copy", "Edit"
                RecipeFormEditShow(e.Tool.Key)
            Case Is = "Delete"
                RecipeDelete()
            Case Is = "Print Preview"
                RecipePrintPreview()
            Case Is = "Print"
                RecipePrint()
            Case Is = "E-Mail"
                RecipeFormMailShow()
            Case Is = "Search"
                RecipeFormSearchShow()
            Case Is = "Search Next"
                ' Passes the visible index just after the active row, so the search continues past
                ' the current match. With no active row it starts from the top.
                If Me.gridRecipe.ActiveRow Is Nothing Then
                    SearchRecipe(0)
                Else
                    SearchRecipe(Me.gridRecipe.ActiveRow.VisibleIndex + 1)
                End If
            Case Is = "Units"
                RecipeFormUnitShow()
            Case Is = "Help"
                Try
                    ' Opens the compiled help file through hh.exe. A failure to start it is
                    ' ignored.
                    System.Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm")
                Catch
                End Try
        End Select
    End Sub

    Private Sub RecipeFormEditShow(ByVal ToolKey As String)
        Dim FormEdit_Temp As FormEdit
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The tool key is stored before the dialog opens, so it is already set while FormEdit is
        ' shown.
        Me.EditMode = ToolKey

        FormEdit_Temp = New FormEdit
        FormEdit_Temp.ShowDialog(Me)
        ' On Cancel, RejectChanges on both datasets discards every uncommitted change made since
        ' they were last accepted.
        If FormEdit_Temp.DialogResult = Windows.Forms.DialogResult.OK Then
            DatabaseUpdate()
            NutrientCalc(Me.ActiveRecipeCode)     'Calculate needed when recipe amount is altered
            DatabaseUpdate()
            gridRecipeLoad()
            Me.gridRecipe.Focus()

            If Me.gridRecipe.Rows.VisibleRowCount > 0 Then
                ' The dvRecipe index is used as the grid's list index, which relies on the grid
                ' being bound to dvRecipe. If the recipe is not found, no row is activated.
                Temp1 = Me.dvRecipe.Find(Me.ActiveRecipeCode)
                If Temp1 <> -1 Then
                    ' A VisibleIndex of -1 means the recipe is hidden by the current node filter,
                    ' so the first visible row is activated instead.
                    If Me.gridRecipe.Rows.GetRowWithListIndex(Temp1).VisibleIndex <> -1 Then
                        Me.gridRecipe.Rows.GetRowWithListIndex(Temp1).Activate()
                    Else
                        Me.gridRecipe.Rows.GetRowAtVisibleIndex(0).Activate()
                    End If
                    Me.gridRecipe.ActiveRow.Selected = True
                    ' RefreshSortPosition moves the row to its sorted place in case the edit
                    ' changed a sorted value.
                    Me.gridRecipe.ActiveRow.RefreshSortPosition()
                    Me.gridRecipe.ActiveRowScrollRegion.ScrollRowIntoView(Me.gridRecipe.ActiveRow)
                End If
            Else
                ' With no visible rows, the handler is called directly, because no row activation
                ' will fire it.
                gridRecipe_AfterRowActivate("", System.EventArgs.Empty)
            End If
            StatusBarInit()
        Else
            Me.dsRecipeTypeTree.RejectChanges()
            Me.dsRecipe.RejectChanges()
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        FormEdit_Temp.Dispose()
    End Sub

#End Region

End Class
