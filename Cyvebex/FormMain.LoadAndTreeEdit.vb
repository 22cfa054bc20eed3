Imports ADODB
Imports System.IO

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' These fields are set before InitializeComponent. Assigning the WithEvents draw filter here
    ''' also attaches the Invalidate handler further down.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        RowClick = False
        ' aPrint gets bounds (5, 0), which gives 6 rows by 1 column. PrintPageTitle gets a single
        ' slot at index 0.
        aPrint = New Object(5, 0) {}
        PrintPageTitle = New String(0) {}
        UltraTree_DropHightLight_DrawFilter = New UltraTree_DropHightLight_DrawFilter_Class
        mDoc = New System.Drawing.Printing.PrintDocument

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' The components container is disposed only on an explicit Dispose call. The base form is
    ''' disposed in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' FormMain_Load ends by hiding SplashScreen, so this property must be set before the form
    ''' loads. Otherwise that line dereferences Nothing.
    ''' </summary>
    Public Property LinkSplash() As System.Windows.Forms.Form
        Get
            Return SplashScreen
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            SplashScreen = Value
        End Set
    End Property

#End Region
#Region " Form Load, Resize "
    ''' <summary>
    ''' The order matters. The restore must swap the database file before DatabaseLoad reads it. The
    ''' tree must exist before TreeRecipeTypeInit expands a group by index. The grid must be loaded
    ''' before StatusBarInit counts its rows.
    ''' </summary>
    Private Sub FormMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Restore Backup
        RestoreCheck()

        'Position form
        FormMainSize()

        'Load Data
        DatabaseLoad()

        'Load Recipe Tree
        TreeRecipeTypeLoad()

        'Init Recipe Tree
        TreeRecipeTypeInit()

        'Init NutrientHeaders
        NutrientHeadersInit()

        'Init Recipe Grid
        gridRecipeLoad()
        gridRecipeInit()

        ' The grid's visible row count is only meaningful once gridRecipeLoad and gridRecipeInit
        ' have run.
        StatusBarInit()

        'Close Wait Splash Form
        SplashScreen.Visible = False

    End Sub

    ''' <summary>
    ''' A restore happens only when both the backup file and the marker file exist; either one alone
    ''' changes nothing. The marker is removed first, and the live database is deleted before the
    ''' move because File.Move fails when the destination already exists. All paths are relative to
    ''' the current working directory.
    ''' </summary>
    Private Sub RestoreCheck()
        If File.Exists("NBBACKUP.MDB") And File.Exists("RESTORE.ZZZ") Then
            File.Delete("RESTORE.ZZZ")
            File.Delete("CyveBex.mdb")
            File.Move("NBBACKUP.MDB", "CyveBex.mdb")
        End If
    End Sub

    ''' <summary>
    ''' The scale factors are the ratio of the target size to the designed size. Example: a
    ''' 1920x1040 working area on a screen wider than 800 gives a target width of 1800, so a
    ''' 900-wide form gets a factor of 2.0 and becomes 1800 wide. Screens 800 or less wide fill the
    ''' whole working area. Note that the width test reads Bounds, while the sizes use WorkingArea.
    ''' </summary>
    Private Sub FormMainSize()
        If Screen.PrimaryScreen.Bounds.Width > 800 Then
            FormScaleWidth = (Screen.PrimaryScreen.WorkingArea.Width * 15 / 16) / (Me.Width)
            FormScaleHeight = (Screen.PrimaryScreen.WorkingArea.Height * 15 / 16) / (Me.Height)
        Else
            FormScaleWidth = (Screen.PrimaryScreen.WorkingArea.Width) / (Me.Width)
            FormScaleHeight = (Screen.PrimaryScreen.WorkingArea.Height) / (Me.Height)
        End If
        Me.Width = Me.Width * FormScaleWidth
        Me.Height = Me.Height * FormScaleHeight
        Me.CenterToScreen()
    End Sub

#End Region
#Region "Database"

    ''' <summary>
    ''' The adapters are filled one dataset at a time: the tree tables, then recipes and
    ''' ingredients, then foods and nutrients, then parameters. If any fill throws, the catch block
    ''' compacts the database through TempDB.mdb, reports whether that succeeded, and End stops the
    ''' application at once.
    ''' </summary>
    Private Sub DatabaseLoad()
        Try
            daRecipe_Group.Fill(dsRecipeTypeTree)
            daRecipe_Type.Fill(dsRecipeTypeTree)
            daRecipe_Type_Res.Fill(dsRecipeTypeTree)

            daRecipe.Fill(dsRecipe)
            daIngredient.Fill(dsRecipe)
            daIngredientFood.Fill(dsRecipe)

            daNutrient.Fill(dsFood)
            daDaily_Values.Fill(dsFood)
            daFood_Group.Fill(dsFood)
            daFood.Fill(dsFood)
            daWeight.Fill(dsFood)

            daParam_General.Fill(dsParameter)
            daParam_Search.Fill(dsParameter)
            daParam_MMUnit.Fill(dsParameter)
            daParam_Mail.Fill(dsParameter)
        Catch
            If General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb") Then
                MessageBox.Show("Loading Recipe CyveBex Database." & vbNewLine & "Database error. A repair was attempted. Please re-run the software.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Loading Recipe CyveBex Database." & vbNewLine & "Database error could not be fixed.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            End
        End Try
    End Sub

    ''' <summary>
    ''' Writes the tree and recipe tables back to the database, keeping the grid's current row. If
    ''' the grid has no active row, reading ActiveRow.Index throws and the empty catch leaves Temp2
    ''' False, so no row is re-activated afterwards. Temp1 holds the row position, not a recipe key,
    ''' so the row restored is the one at the same index after saving.
    ''' </summary>
    Private Sub DatabaseUpdate()
        'Updates all tables
        'Save Loaded Recipe
        Temp2 = False
        Try
            Temp1 = gridRecipe.ActiveRow.Index
            Temp2 = True
        Catch
        End Try
        ' Each table is updated and then has AcceptChanges called, so a later call does not resend
        ' the same rows. Any failure takes the same compact, message and End path as DatabaseLoad.
        Try
            'Save changes to dsRecipeTypeTree
            daRecipe_Group.Update(dsRecipeTypeTree, "Recipe_Group")
            dsRecipeTypeTree.Recipe_Group.AcceptChanges()
            daRecipe_Type.Update(dsRecipeTypeTree, "Recipe_Type")
            dsRecipeTypeTree.Recipe_Type.AcceptChanges()
            daRecipe_Type_Res.Update(dsRecipeTypeTree, "Recipe_Type_Res")
            dsRecipeTypeTree.Recipe_Type_Res.AcceptChanges()

            'Save changes to dsRecipe
            daRecipe.Update(dsRecipe, "Recipe")
            dsRecipe.Recipe.AcceptChanges()
            daIngredient.Update(dsRecipe, "Ingredient")
            dsRecipe.Ingredient.AcceptChanges()
            ' IngredientFood is never written back. It is emptied and refilled so it reflects the
            ' ingredient rows just saved.
            dsRecipe.IngredientFood.Clear()
            daIngredientFood.Fill(dsRecipe)

        Catch
            If General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb") Then
                MessageBox.Show("Updating Recipe CyveBex Database." & vbNewLine & "Database error. A repair was attempted. Please re-run the software.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Updating Recipe CyveBex Database." & vbNewLine & "Database error could not be fixed.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            End
        End Try
        'Re-Load Recipe
        If Temp2 Then
            ' Re-activates the row at the saved position, which may raise the grid's
            ' row-activation events again.
            gridRecipe.ActiveRow = gridRecipe.Rows(Temp1)
        End If
    End Sub

#End Region
#Region "StatusBar"

    Private Sub StatusBarInit()
        ' Example: a filtered grid showing 12 rows out of 40 in dvRecipe displays "12 of 40
        ' Recipes".
        UltraStatusBar1.Panels("TextPanel").Text = gridRecipe.Rows.VisibleRowCount & " of " & dvRecipe.Count & " Recipes"
    End Sub

#End Region
#Region "Close"
    ''' <summary>
    ''' Both backup files are deleted on every close. RestoreCheck at the next start therefore finds
    ''' a pair only if they were created after this handler ran.
    ''' </summary>
    Private Sub FormMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If File.Exists("NBBACKUP.MDB") Then File.Delete("NBBACKUP.MDB")
        If File.Exists("RESTORE.ZZZ") Then File.Delete("RESTORE.ZZZ")
        ' Reads the flag from the first Param_General row. A failed compact only shows a message;
        ' the close is not cancelled.
        If dsParameter.Param_General.Rows(0).Item("DBCompactOnClose") Then
            If General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb") = False Then
                MessageBox.Show("Closing Recipe CyveBex Database." & vbNewLine & "Database error could not be fixed.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

#End Region
#Region "Recipe Tree"

    ''' <summary>
    ''' Rebuilds the whole tree from the two views: a root "All Recipes", one child per group in
    ''' dvRecipe_Group order, and under each group its types. Each group scans every type row, so
    ''' the work is groups times types. Type nodes are keyed by group text plus type text; for
    ''' example, group "Soups" and type "Cold" give the key "SoupsCold". DragDrop and the rename
    ''' code rely on this key format.
    ''' </summary>
    Private Sub TreeRecipeTypeLoad()
        Dim Temp3 As Integer
        Dim Temp4 As Integer
        Dim grp As String
        Dim typ As String
        'Recipe Types/Groups
        TreeRecipeType.DrawFilter = UltraTree_DropHightLight_DrawFilter
        TreeRecipeType.Nodes.Clear()
        ' The sort is on only while building and is switched off afterwards. This lets nodes added
        ' later through TreeRecipeTypeNewNode stay where they were inserted.
        TreeRecipeType.Override.Sort = Infragistics.Win.UltraWinTree.SortType.Ascending
        TreeRecipeType.Nodes.Add("All Recipes")
        For Temp3 = 0 To dvRecipe_Group.Count - 1
            grp = dvRecipe_Group.Item(Temp3).Item("Recipe_Grp")
            TreeRecipeType.Nodes.Item(0).Nodes.Add(grp)
            For Temp4 = 0 To dvRecipe_Type.Count - 1
                typ = dvRecipe_Type.Item(Temp4).Item("Recipe_Grp")
                If StrComp(grp, typ) = 0 Then
                    typ = dvRecipe_Type.Item(Temp4).Item("Recipe_Typ")
                    ' Every group created in the tree also gets a "(None)" type row. That row is
                    ' skipped here, so an empty group shows no child.
                    If StrComp(typ, "(None)") <> 0 Then
                        TreeRecipeType.Nodes.Item(0).Nodes.Item(grp).Nodes.Add(grp & typ, typ)
                    End If
                End If
            Next Temp4
        Next Temp3
        TreeRecipeType.Override.Sort = Infragistics.Win.UltraWinTree.SortType.None
        TreeRecipeType.Nodes.Item(0).Expanded = True
        TreeRecipeType.Focus()
        TreeRecipeType.ActiveNode.Selected = True
        tlbrRecipeTypeDisplay()

        ' ExtendedAutoDrag is what makes the tree raise SelectionDragStart, which starts the
        ' drag-and-drop of types.
        TreeRecipeType.Override.SelectionType = Infragistics.Win.UltraWinTree.SelectType.ExtendedAutoDrag
    End Sub

    ''' <summary>
    ''' dvRecipe_Group.Find searches the view's sort key; the group's node is found by its key, the
    ''' stored name, as the tree may sort the groups otherwise than the view. When no "Cuisine"
    ''' group exists, Find returns -1 and nothing expands.
    ''' </summary>
    Private Sub TreeRecipeTypeInit()
        Dim mapping As Infragistics.Win.UltraWinTree.TreeKeyActionMapping
        Dim enumerator As Infragistics.Win.UltraWinTree.TreeKeyActionMappings.TreeKeyActionMappingEnumerator
        Temp1 = dvRecipe_Group.Find("Cuisine")
        If Temp1 <> -1 Then
            TreeRecipeType.Nodes(0).Nodes(CStr(dvRecipe_Group(Temp1)("Recipe_Grp"))).Expanded = True
        End If
        ' Finds the first Left-arrow mapping with no modifier keys and forbids it while the tree
        ' is in the Selectable state, so that key binding no longer acts there. The loop stops at
        ' the first match.
        enumerator = Me.TreeRecipeType.KeyActionMappings.GetEnumerator()
        While enumerator.MoveNext()
            mapping = enumerator.Current
            If mapping.KeyCode = Keys.Left And _
                mapping.SpecialKeysRequired = Infragistics.Win.SpecialKeys.None Then
                mapping.StateDisallowed = Infragistics.Win.UltraWinTree.UltraTreeState.Selectable
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Creates a group or type with the first free numbered name, writes it to the database, and
    ''' opens it for renaming. Example: if "New Group 1" and "New Group 2" exist, Find succeeds
    ''' twice and the loop settles on "New Group 3". Trim turns the integer counter into text.
    ''' </summary>
    Private Sub TreeRecipeTypeNewNode()
        Dim Temp3 As Integer
        Dim Temp4 As String
        Dim Temp5 As DataRow
        Dim Temp10 As Integer
        Dim Temp6 As DataRow
        Dim Temp7 As DataRowView()
        Dim Temp8 As DataRow
        Dim Temp9 As DataRowView()
        Dim NewNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Temp3 = 1
        ' At the root, a group is added. On a group, a type is added under it. On a type, a
        ' sibling type is added under the same group. Type names need to be unique only within
        ' their group.
        Select Case TreeRecipeType.ActiveNode.Level
            Case 0 'Root
                'New Group
                Do
                    Temp4 = "New Group " & Trim(Temp3)
                    Temp10 = dvRecipe_Group.Find(Temp4)
                    If Temp10 = -1 Then
                        Exit Do
                    End If
                    Temp3 += 1
                Loop
                NewNode = TreeRecipeType.Nodes.Item(0).Nodes.Add(Temp4)
                ' The new node becomes active before the rows are built. This is why Parent.Text
                ' in the later cases gives the group of the new node.
                TreeRecipeType.ActiveNode = NewNode
                'ADD NEW GROUP TO TABLE
                dsRecipeTypeTree.Recipe_Group.AddRecipe_GroupRow(Temp4)
                'ADD NEW RECIPE TYPE TO TABLE
                Temp5 = dsRecipeTypeTree.Recipe_Type.NewRow
                Temp5.Item("Recipe_Grp") = Temp4
                Temp5.Item("Recipe_Typ") = "(None)"
                dsRecipeTypeTree.Recipe_Type.Rows.Add(Temp5)
            Case 1 'Group
                'New Type
                Do
                    Temp4 = "New Type " & Trim(Temp3)
                    Temp7 = dvRecipe_Type.FindRows(New Object() {TreeRecipeType.ActiveNode.Text, Temp4})
                    If Temp7.Length = 0 Then
                        Exit Do
                    End If
                    Temp3 += 1
                Loop
                NewNode = TreeRecipeType.ActiveNode.Nodes.Add(TreeRecipeType.ActiveNode.Text & Temp4, Temp4)
                TreeRecipeType.ActiveNode = NewNode
                'ADD NEW RECIPE TYPE TO RELATIONAL TABLE
                'Add new Type
                Temp6 = dsRecipeTypeTree.Recipe_Type.NewRow
                Temp6.Item("Recipe_Grp") = TreeRecipeType.ActiveNode.Parent.Text
                Temp6.Item("Recipe_Typ") = TreeRecipeType.ActiveNode.Text
                dsRecipeTypeTree.Recipe_Type.Rows.Add(Temp6)
            Case 2 'Type
                'New Type
                Do
                    Temp4 = "New Type " & Trim(Temp3)
                    Temp9 = dvRecipe_Type.FindRows(New Object() {TreeRecipeType.ActiveNode.Parent.Text, Temp4})
                    If Temp9.Length = 0 Then
                        Exit Do
                    End If
                    Temp3 += 1
                Loop
                NewNode = TreeRecipeType.ActiveNode.Parent.Nodes.Add(TreeRecipeType.ActiveNode.Parent.Text & Temp4, Temp4)
                TreeRecipeType.ActiveNode = NewNode
                'ADD NEW RECIPE TYPE TO RELATIONAL TABLE
                'Add new Type
                Temp8 = dsRecipeTypeTree.Recipe_Type.NewRow
                Temp8.Item("Recipe_Grp") = TreeRecipeType.ActiveNode.Parent.Text
                Temp8.Item("Recipe_Typ") = TreeRecipeType.ActiveNode.Text
                dsRecipeTypeTree.Recipe_Type.Rows.Add(Temp8)
        End Select
        ' The rows are saved before label editing begins. The rename then goes through
        ' AfterLabelEdit as an ordinary edit of an existing row.
        DatabaseUpdate()
        TreeRecipeType.ActiveNode.Selected = True
        TreeRecipeType.ActiveNode.BringIntoView()
        TreeRecipeType.ActiveNode.BeginEdit()
    End Sub

    Private Sub TreeRecipeType_BeforeLabelEdit(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs) Handles TreeRecipeType.BeforeLabelEdit
        ' AfterLabelEdit uses the saved text to detect no change and to revert rejected names.
        TreeNodeTextBeforeEdit = e.TreeNode.Text
        e.TreeNode.BringIntoView()
    End Sub

    ''' <summary>
    ''' Normalises the new label and applies it to the matching row. The label is trimmed and cut to
    ''' 20 characters; for example, "  Mediterranean Seafood Dishes " becomes "Mediterranean
    ''' Seafoo". A blank or unchanged label reverts. The root node has no level case, so its new
    ''' text is kept without any database change.
    ''' </summary>
    Private Sub TreeRecipeType_AfterLabelEdit(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles TreeRecipeType.AfterLabelEdit
        e.TreeNode.Text = Trim(e.TreeNode.Text)
        If e.TreeNode.Text.Length > 20 Then
            e.TreeNode.Text = e.TreeNode.Text.Substring(0, 20)
        End If
        Dim Temp5 As Integer
        Dim Temp7 As DataRowView()
        Select Case e.TreeNode.Text
            Case ""
                'Ignore if BLANK
                e.TreeNode.Text = TreeNodeTextBeforeEdit
            Case TreeNodeTextBeforeEdit
                'Ignore if SAME
                e.TreeNode.Text = TreeNodeTextBeforeEdit
            Case Else
                ' A group rename is refused when the name already exists. Otherwise the group row
                ' is changed and saved, and the node key is reset to the new name so that
                ' DragOver's parent-key comparison keeps matching.
                Select Case e.TreeNode.Level
                    Case 1  'Group
                        'UPDATE GROUP TABLE IF NOT EXISTS
                        'Check if New value exists
                        Temp5 = dvRecipe_Group.Find(e.TreeNode.Text)
                        If Temp5 <> -1 Then
                            'Entered New label already exists: Display warning and change back
                            MessageBox.Show(e.TreeNode.Text & " Recipe Group already exists! No changes will be made.", "Edit Recipe Type", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            e.TreeNode.Text = TreeNodeTextBeforeEdit
                        Else
                            'Update Recipe_Grp in Recipe_Type, Recipe_Type_Res
                            Temp2 = dvRecipe_Group.Find(TreeNodeTextBeforeEdit)
                            If Temp2 = (-1) Then
                                'UNABLE TO UPDATE FOR SOME REASON
                            Else
                                dvRecipe_Group.Item(Temp2).Item("Recipe_Grp") = e.TreeNode.Text
                                DatabaseUpdate()
                                e.TreeNode.Key = e.TreeNode.Text
                                'Update Recipes Grid
                                gridRecipe_AfterRowActivate("", EventArgs.Empty)
                            End If
                        End If
                    ' A type rename is checked only against types in the same group. On success,
                    ' the key is rebuilt as group text plus type text, which matches what
                    ' TreeRecipeTypeLoad would produce.
                    Case 2  'Type
                        'UPDATE TYPE TABLE IF NOT EXISTS
                        'Check if New value exists
                        Temp7 = dvRecipe_Type.FindRows(New Object() {e.TreeNode.Parent.Text, e.TreeNode.Text})
                        If Temp7.Length = 0 Then
                            'Does NOT Exist
                            'Update TypeTree Table
                            Temp2 = dvRecipe_Type.Find(New Object() {e.TreeNode.Parent.Text, TreeNodeTextBeforeEdit})
                            If Temp2 = (-1) Then
                                'UNABLE TO UPDATE FOR SOME REASON
                            Else
                                'Update Recipe_Typ in Recipe_Type, Recipe_Type_Res
                                dvRecipe_Type.Item(Temp2).Item("Recipe_Typ") = e.TreeNode.Text
                                DatabaseUpdate()
                                e.TreeNode.Key = e.TreeNode.Parent.Text & e.TreeNode.Text
                                'Update Recipes Grid
                                gridRecipe_AfterRowActivate("", EventArgs.Empty)
                            End If
                        Else
                            'Entered New label already exists: Display warning and change back
                            MessageBox.Show(e.TreeNode.Text & " Recipe Type already exists! No changes will be made.", "Edit Recipe Type", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            e.TreeNode.Text = TreeNodeTextBeforeEdit
                        End If
                End Select
        End Select
        TreeRecipeType.ActiveNode.Selected = True
    End Sub

    Private Sub TreeRecipeTypeMoveNode()
        MessageBox.Show("To move a Recipe Type, use the mouse to drag it to another Group" & vbNewLine & "(Recipe Groups are on the Second level, Recipe Types are on the Third level)", "Move Recipe Type", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub TreeRecipeType_SelectionDragStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeRecipeType.SelectionDragStart
        ' Only third-level nodes (types) start a drag. Groups and the root are ignored.
        If TreeRecipeType.ActiveNode.Level <> 2 Then
            'ONLY DRAG AND DROP TYPES
            Exit Sub
        End If
        TreeRecipeType.DoDragDrop(TreeRecipeType.ActiveNode, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' The target is the group that DragOver last highlighted. The type row is moved to that group
    ''' and saved, and the node is moved. The whole tree is then rebuilt so that keys reflect the
    ''' new group, and the moved node is found again by its new group-plus-type key.
    ''' </summary>
    Private Sub TreeRecipeType_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeRecipeType.DragDrop
        Dim drpNode As Infragistics.Win.UltraWinTree.UltraTreeNode = UltraTree_DropHightLight_DrawFilter.DropHightLightNode
        Dim actNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeRecipeType.ActiveNode

        Temp3 = dvRecipe_Type.Find(New Object() {actNode.Parent.Text, actNode.Text})
        If Temp3 <> (-1) Then
            dvRecipe_Type.Item(Temp3).Item("Recipe_Grp") = drpNode.Text
            DatabaseUpdate()
        End If

        'Reposition Node
        actNode.Reposition(drpNode.Nodes)
        UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()

        TreeRecipeTypeLoad()

        Temp3 = TreeRecipeType.GetNodeByKey(drpNode.Text & actNode.Text)
        TreeRecipeType.ActiveNode = Temp3
        TreeRecipeType.ActiveNode.Selected = True
        TreeRecipeType.ActiveNode.BringIntoView()
    End Sub

    ''' <summary>
    ''' Rejects a drop when there is no node under the pointer, the node is not a group, the node is
    ''' the type's own group, or the target group already has a type with that name. Example:
    ''' dragging "Cold" from "Soups" onto a "Salads" group that already has "Cold" gives no effect.
    ''' Each rejection clears the highlight so DragDrop never sees a stale target.
    ''' </summary>
    Private Sub TreeRecipeType_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeRecipeType.DragOver
        Dim dropNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim Temp8 As DataRowView()
        Dim drpLoc As System.Drawing.Point

        ' The drag event carries screen coordinates, which must be converted before hit-testing
        ' the tree.
        drpLoc = TreeRecipeType.PointToClient(New System.Drawing.Point(e.X, e.Y))
        dropNode = TreeRecipeType.GetNodeFromPoint(drpLoc)
        If dropNode Is Nothing Then
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If
        If (dropNode.Level <> 1) Or _
        StrComp(dropNode.Key, TreeRecipeType.ActiveNode.Parent.Key) = 0 Then
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If
        Temp8 = dvRecipe_Type.FindRows(New Object() {dropNode.Text, TreeRecipeType.ActiveNode.Text})
        If Temp8.Length <> 0 Then  'TYPE ALREADY EXISTS AT NEW GROUP
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        Else    'TYPE DOES NOT EXIST AT NEW GROUP
            UltraTree_DropHightLight_DrawFilter.SetDropHighlightNode(dropNode, drpLoc)
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub TreeRecipeType_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles TreeRecipeType.QueryContinueDrag
        Dim treCollapse As Boolean
        ' Escape cancels the drag and clears the highlight. Other keys and the mouse release leave
        ' the default action untouched.
        If e.EscapePressed Then
            e.Action = DragAction.Cancel
            treCollapse = True
        End If
        If treCollapse Then
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
        End If
    End Sub

    Private Sub UltraTree_DropHightLight_DrawFilter_Invalidate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree_DropHightLight_DrawFilter.Invalidate
        ' The draw filter raises Invalidate when its highlight changes, and the tree is repainted
        ' to show or remove it.
        TreeRecipeType.Invalidate()
    End Sub

    Private Sub TreeRecipeType_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeRecipeType.DragLeave
        UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
    End Sub


    ''' <summary>
    ''' The dialog's result selects the action. OK removes only the node, Yes removes only its
    ''' recipes, Retry does both, and any other result does nothing. The root has no level case, so
    ''' nothing is deleted there. After a removal, the parent becomes the active node.
    ''' </summary>
    Private Sub TreeRecipeTypeDeleteNode()
        TreeRecipeType.ActiveNode.BringIntoView()
        Dim Temp3 As Boolean
        Dim Temp4 As Boolean
        Dim Temp5 As FormDelNode
        Dim Temp6 As Infragistics.Win.UltraWinTree.UltraTreeNode

        Temp5 = New FormDelNode
        Temp5.ShowDialog(Me)
        Select Case Temp5.DialogResult
            Case DialogResult.OK
                Temp3 = True
                Temp4 = False
            Case DialogResult.Yes
                Temp3 = False
                Temp4 = True
            Case DialogResult.Retry
                Temp3 = True
                Temp4 = True
            Case Else
                Temp3 = False
                Temp4 = False
        End Select
        ' The result has already been read, and a dialog shown with ShowDialog is not disposed
        ' when it closes, so it is disposed here.
        Temp5.Dispose()
        'Following line prevents hang execution when clicking button on form of flashing treeNode/button
        Application.DoEvents()
        Select Case TreeRecipeType.ActiveNode.Level
            Case 1  'Group
                ' Recipes are deleted only when the grid currently shows any rows.
                If gridRecipe.Rows.VisibleRowCount > 0 And Temp4 Then
                    'DELETE ALL RECIPES OF GROUP
                    TreeRecipeDeleteAllRecipesInNode()
                End If
                If Temp3 Then
                    'DELETE GROUP FROM TABLE
                    Temp2 = dvRecipe_Group.Find(TreeRecipeType.ActiveNode.Text)
                    ' If the group is not found in the view, neither the table nor the tree
                    ' changes.
                    If Temp2 <> (-1) Then
                        dvRecipe_Group.Delete(Temp2)
                        DatabaseUpdate()
                        Temp6 = TreeRecipeType.ActiveNode.Parent
                        TreeRecipeType.ActiveNode.Remove()
                        TreeRecipeType.ActiveNode = Temp6
                        TreeRecipeType.ActiveNode.BringIntoView()
                    End If
                End If
            Case 2  'Type
                If gridRecipe.Rows.VisibleRowCount > 0 And Temp4 Then
                    'DELETE ALL RECIPES OF TYPE
                    TreeRecipeDeleteAllRecipesInNode()
                End If
                If Temp3 Then
                    'DELETE TYPE FROM TABLE
                    Temp2 = dvRecipe_Type.Find(New Object() {TreeRecipeType.ActiveNode.Parent.Text, TreeRecipeType.ActiveNode.Text})
                    If Temp2 <> (-1) Then
                        dvRecipe_Type.Delete(Temp2)
                        DatabaseUpdate()
                        Temp6 = TreeRecipeType.ActiveNode.Parent
                        TreeRecipeType.ActiveNode.Remove()
                        TreeRecipeType.ActiveNode = Temp6
                        TreeRecipeType.ActiveNode.BringIntoView()
                    End If
                End If
        End Select
        TreeRecipeType.ActiveNode.Selected = True
    End Sub

#End Region
End Class
