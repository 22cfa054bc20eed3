Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree

''' <summary>
''' The main window's jobs as a user starts them from the menu, a toolbar or the mouse, on a fresh
''' database and registry; what they show is read from the window, what they save from the file.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    <DllImport("libX11")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11")> Private Shared Function XSetInputFocus(ByVal display As IntPtr, ByVal window As IntPtr, ByVal revertTo As Integer, ByVal time As IntPtr) As Integer
    End Function
    <DllImport("libX11")> Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function

    Private ReadOnly program As New ProgramFolder()
    Private main As FormMain = Open()

    Public Sub Dispose() Implements IDisposable.Dispose
        program.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the main window and gives it the input focus, as a window manager would (Xvfb has none):
    ''' the tree edits a label only in the active window.
    ''' </summary>
    Private Function Open() As FormMain
        Dim window As FormMain = program.OpenMain()
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        XSetInputFocus(display, window.Handle, 2, IntPtr.Zero)
        XCloseDisplay(display)
        Application.DoEvents()
        Return window
    End Function

#Region "The user's hand"

    ''' <summary>
    ''' Presses and releases the left button at the point, as the n-th click.
    ''' </summary>
    Private Shared Sub Mouse(ByVal control As Control, ByVal point As Point, Optional ByVal clicks As Integer = 1)
        For Each name As String In {"OnMouseDown", "OnMouseUp"}
            ProgramFolder.Run(control, name, New MouseEventArgs(MouseButtons.Left, clicks, point.X, point.Y, 0))
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The point in the grid's element of that type that shows the context (a row, a header).
    ''' </summary>
    Private Function GridPoint(ByVal type As Type, ByVal context As Object) As Point
        main.gridRecipe.Refresh()
        Dim r As Rectangle = main.gridRecipe.DisplayLayout.UIElement.GetDescendant(type, context).Rect
        Return New Point(r.X + 20, r.Y + r.Height \ 2)
    End Function

    Private Sub ClickRow(ByVal index As Integer)
        Mouse(main.gridRecipe, GridPoint(GetType(RowUIElement), main.gridRecipe.Rows(index)))
    End Sub

    Private Function Node(ByVal key As String) As UltraTreeNode
        Return main.TreeRecipeType.GetNodeByKey(key)
    End Function

    ''' <summary>
    ''' Clicks the node's text, its group expanded first.
    ''' </summary>
    Private Sub ClickNode(ByVal treeNode As UltraTreeNode)
        treeNode.BringIntoView()
        Mouse(main.TreeRecipeType, New Point(treeNode.Bounds.Right - 6, treeNode.Bounds.Top + treeNode.Bounds.Height \ 2))
    End Sub

    ''' <summary>
    ''' Edit on the tree's toolbar, the text typed into the label editor, and the edit ended as Enter does.
    ''' </summary>
    Private Sub Rename(ByVal treeNode As UltraTreeNode, ByVal text As String)
        ClickNode(treeNode)
        ProgramFolder.Click(main.utmRecipeType, "Edit")
        main.TreeRecipeType.Controls.OfType(Of TextBox)().Single().Text = text
        treeNode.EndEdit(False)
    End Sub

    ''' <summary>
    ''' Raises the tree's drag event with the pointer over the node, as a drag of the active node does.
    ''' </summary>
    Private Function Drag(ByVal name As String, ByVal target As UltraTreeNode) As DragEventArgs
        Dim r As Rectangle = target.Bounds
        Dim p As Point = main.TreeRecipeType.PointToScreen(New Point(r.Right - 6, r.Top + r.Height \ 2))
        Dim e As New DragEventArgs(New DataObject(main.TreeRecipeType.ActiveNode), 1, p.X, p.Y, DragDropEffects.Move, DragDropEffects.None)
        ProgramFolder.Run(main.TreeRecipeType, name, e)
        Return e
    End Function

    ''' <summary>
    ''' Ctrl+F7 as the message loop hands it to the message filters (where the toolbars see shortcuts).
    ''' </summary>
    Private Sub PressCtrlF7()
        For Each key As Integer() In {New Integer() {&H100, &H11}, New Integer() {&H100, &H76}, New Integer() {&H101, &H76}, New Integer() {&H101, &H11}}
            Dim m As Message = Message.Create(main.gridRecipe.Handle, key(0), CType(key(1), IntPtr), IntPtr.Zero)
            Application.FilterMessage(m)
        Next
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(20)
        While Not condition() AndAlso Date.Now < until
            Application.DoEvents()
        End While
    End Sub

#End Region

#Region "What the window shows and the file holds"

    Private Shared Function Lines(ByVal text As String) As String()
        Return text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).ToArray()
    End Function

    Private Function ActiveRecipe() As String
        Return main.gridRecipe.ActiveRow.Cells("Recipe").Text
    End Function

    Private Function Status() As String
        Return main.UltraStatusBar1.Panels("TextPanel").Text
    End Function

    Private ReadOnly Property Document() As PrintDocument
        Get
            Return CType(GetType(FormMain).GetProperty("mDoc", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), PrintDocument)
        End Get
    End Property

#End Region

#Region "Browse"

    <Fact>
    Public Sub ClickingARecipeFillsTheDetailPanes()
        ClickRow(1)

        Assert.Equal("French Omelette", main.lblGeneralRecipeVal.Text)
        Assert.Equal({"Course", "Cuisine"}, Lines(main.lblGeneralRecipeGrpVal.Text))
        Assert.Equal({"Breakfast", "French"}, Lines(main.lblGeneralRecipeTypVal.Text))
        Assert.Equal({"3 large eggs", "1 fl oz milk", "1 tbsp butter", "1 dash salt", "1 dash black pepper"}, Lines(main.UTEIngredients.Text))
        Assert.Equal("1", CType(main.UMEIngredientsScale.UIElement.GetDescendant(GetType(Infragistics.Win.TextUIElement)), Infragistics.Win.TextUIElement).Text.Trim())
        ' Per serving, with the percent of the daily value; "**" where a food lacks the nutrient.
        Assert.Equal({"335.17", "26.78g", "41%", "591.58mg", "197%", "**"}, {main.lblNFCaloriesVal.Text, main.lblNFTotalFatVal.Text,
            main.lblNFTotalFatDVal.Text, main.lblNFCholesterolVal.Text, main.lblNFCholesterolDVal.Text, main.lblNFSugarsDVal.Text})
        Assert.StartsWith("Beat the eggs with the milk", main.UTEPreparation.Text)

        ' Ingredient numbers with a gap (the eggs renumbered from 1 to 9): each ingredient once, in number order.
        main.dvIngredient.Table.Select("Recipe_Cod = " & main.gridRecipe.ActiveRow.Cells("Recipe_Cod").Text & " AND Ingred_Num = 1")(0)("Ingred_Num") = 9
        ClickRow(0)
        ClickRow(1)
        Assert.Equal({"1 fl oz milk", "1 tbsp butter", "1 dash salt", "1 dash black pepper", "3 large eggs"}, Lines(main.UTEIngredients.Text))
    End Sub

    <Fact>
    Public Sub SortingByTheRecipeHeaderKeepsTheActiveRecipeInView()
        main.Height = 165
        Application.DoEvents()
        ClickRow(0)
        Dim pancakes As UltraGridRow = main.gridRecipe.ActiveRow

        Mouse(main.gridRecipe, GridPoint(GetType(HeaderUIElement), main.gridRecipe.DisplayLayout.Bands(0).Columns("Recipe").Header))

        Assert.Equal(4, pancakes.VisibleIndex)
        Assert.Same(pancakes, main.gridRecipe.ActiveRow)
        Assert.Contains(pancakes, main.gridRecipe.ActiveRowScrollRegion.VisibleRows.Cast(Of VisibleRow)().Select(Function(v) v.Row))
    End Sub

#End Region

#Region "Recipe groups and types"

    <Fact>
    Public Sub NewAddsAGroupUnderTheRootAndATypeUnderTheGroupAndOpensItsName()
        ProgramFolder.Click(main.utmRecipeType, "New")
        Dim group As UltraTreeNode = main.TreeRecipeType.ActiveNode
        Assert.True(group.IsEditing)
        group.EndEdit(True)
        ProgramFolder.Click(main.utmRecipeType, "New")

        Assert.Equal({"Course", "Cuisine", "New Group 1"}, ProgramFolder.Texts(main.TreeRecipeType.Nodes(0).Nodes))
        Assert.Equal({"New Type 1"}, ProgramFolder.Texts(group.Nodes))
        Assert.Equal({"(None)", "New Type 1"}, program.Sql("SELECT Recipe_Typ FROM Recipe_Type WHERE Recipe_Grp = 'New Group 1' ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub ANewLabelIsTrimmedAndCutADuplicateRefusedAndTheNameSavedForItsRecipes()
        Rename(Node("CourseBreakfast"), "   Breakfast and Brunch Favourites  ")
        Rename(Node("CourseDessert"), "Salad")
        Rename(Node("Cuisine"), "World Cuisine")

        Assert.Equal({"Breakfast and Brunch", "Dessert", "Main Dish", "Salad"}, ProgramFolder.Texts(Node("Course").Nodes))
        Assert.Equal({"Edit Recipe Type"}, program.Boxes)
        Assert.Equal({"Course|Breakfast and Brunch", "World Cuisine|American"}, program.Sql("SELECT Recipe_Grp || '|' || Recipe_Typ FROM Recipe_Type_Res WHERE Recipe_Cod = 1 ORDER BY 1"))
        Assert.Equal("World Cuisine", main.TreeRecipeType.ActiveNode.Text)
    End Sub

    <Fact>
    Public Sub DraggingATypeOntoAnotherGroupMovesItWithItsRecipesAndEscCancels()
        ClickNode(Node("CuisineFrench"))
        ProgramFolder.Click(main.utmRecipeType, "Move")
        Dim filter As UltraTree_DropHightLight_DrawFilter_Class = CType(main.TreeRecipeType.DrawFilter, UltraTree_DropHightLight_DrawFilter_Class)

        Assert.Equal(DragDropEffects.None, Drag("OnDragOver", Node("Cuisine")).Effect)
        Assert.Null(filter.DropHightLightNode)
        Assert.Equal(DragDropEffects.Move, Drag("OnDragOver", Node("Course")).Effect)
        Assert.Same(Node("Course"), filter.DropHightLightNode)
        Dim escape As New QueryContinueDragEventArgs(0, True, DragAction.Continue)
        ProgramFolder.Run(main.TreeRecipeType, "OnQueryContinueDrag", escape)
        Assert.Equal(DragAction.Cancel, escape.Action)
        Assert.Null(filter.DropHightLightNode)

        Drag("OnDragOver", Node("Course"))
        Drag("OnDragDrop", Node("Course"))

        Assert.Equal({"Move Recipe Type"}, program.Boxes)
        Assert.Equal({"American", "Italian"}, ProgramFolder.Texts(Node("Cuisine").Nodes))
        Assert.Same(Node("CourseFrench"), main.TreeRecipeType.ActiveNode)
        Assert.Equal("French Omelette", ActiveRecipe())
        Assert.Equal({"Course|Breakfast", "Course|French"}, program.Sql("SELECT Recipe_Grp || '|' || Recipe_Typ FROM Recipe_Type_Res WHERE Recipe_Cod = 2 ORDER BY 1"))
    End Sub

    ''' <summary>
    ''' FormDelNode (it hosts ReSize) hands Yes, the recipes only, to this routine.
    ''' </summary>
    <Fact>
    Public Sub DeletingTheRecipesOfATypeRemovesThemWithTheirIngredientsAndFiling()
        ClickNode(Node("CourseBreakfast"))

        ProgramFolder.Run(main, "TreeRecipeDeleteAllRecipesInNode")

        Assert.Equal(0, main.gridRecipe.Rows.VisibleRowCount)
        Assert.Equal("0 of 3 Recipes", Status())
        Assert.NotNull(Node("CourseBreakfast"))
        Assert.Equal({"3", "4", "5"}, program.Sql("SELECT Recipe_Cod FROM Recipe ORDER BY 1"))
        Assert.Empty(program.Sql("SELECT Recipe_Cod FROM Ingredient WHERE Recipe_Cod IN (1, 2) UNION SELECT Recipe_Cod FROM Recipe_Type_Res WHERE Recipe_Cod IN (1, 2)"))
    End Sub

    ''' <summary>
    ''' The view sorts "Cuisine" before "cui-sine", the tree the other way round.
    ''' </summary>
    <Fact>
    Public Sub TypesStayUnderTheirGroupWhenTheTreeSortsTheGroupsOtherwiseThanTheView()
        Rename(Node("Course"), "cui-sine")

        main = Open()

        Assert.Equal({"cui-sine", "Cuisine"}, ProgramFolder.Texts(main.TreeRecipeType.Nodes(0).Nodes))
        Assert.Equal({"Breakfast", "Dessert", "Main Dish", "Salad"}, ProgramFolder.Texts(Node("cui-sine").Nodes))
        Assert.Equal({"American", "French", "Italian"}, ProgramFolder.Texts(Node("Cuisine").Nodes))
        Assert.Equal({False, True}, {Node("cui-sine").Expanded, Node("Cuisine").Expanded})
    End Sub

#End Region

#Region "Recipes"

    <Fact>
    Public Sub DeleteAsksThenRemovesTheRecipeAndSelectsTheNextOne()
        ClickRow(1)
        ProgramFolder.Click(main.utmRecipe, "Delete")
        Assert.Equal(5, main.gridRecipe.Rows.Count)

        program.Answer = DialogResult.Yes
        ProgramFolder.Click(main.utmMainMenu, "DeleteRecipe")

        Assert.Equal({"Delete Recipe", "Delete Recipe"}, program.Boxes)
        Assert.Equal("Chicken with Tomatoes and Rice", ActiveRecipe())
        Assert.Equal("Chicken with Tomatoes and Rice", main.lblGeneralRecipeVal.Text)
        Assert.Equal("4 of 4 Recipes", Status())
        Assert.Empty(program.Sql("SELECT Recipe_Cod FROM Recipe WHERE Recipe_Cod = 2 UNION SELECT Recipe_Cod FROM Ingredient WHERE Recipe_Cod = 2 UNION SELECT Recipe_Cod FROM Recipe_Type_Res WHERE Recipe_Cod = 2"))
    End Sub

    <Fact>
    Public Sub ScalingShowsTheIngredientsForTheTypedServingsAndSavesThem()
        main.UMEIngredientsScale.Value = 3
        ProgramFolder.Run(main.UMEIngredientsScale, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))

        Assert.Equal("Original Recipe makes 4 servings.", main.lblIngredients1.Text)
        Assert.Equal({"1 1/8 cup all-purpose flour", "3/4 tbsp sugar", "3/8 tsp salt", "15/16 cup milk", "3/4 large egg", "2 1/4 tbsp butter, melted"}, Lines(main.UTEIngredients.Text))
        Assert.Equal({"3"}, program.Sql("SELECT Scaled FROM Recipe WHERE Recipe_Cod = 1"))
    End Sub

    <Fact>
    Public Sub RecalcComputesEveryRecipesNutrientsFromItsIngredientsAndSavesThem()
        program.CloseMain()
        program.Sql("UPDATE Recipe SET Energ_Kcal = 0, Protein = NULL")
        main = Open()
        program.Answer = DialogResult.Yes

        ProgramFolder.Click(main.utmMainMenu, "Recalc")

        Assert.Equal({"323.47", "335.17", "388.38", "78.08", "218.07"}, program.Sql("SELECT printf('%.2f', Energ_Kcal) FROM Recipe ORDER BY Recipe_Cod"))
        Assert.Empty(program.Sql("SELECT Recipe_Cod FROM Recipe WHERE Protein IS NULL"))
        Assert.Equal("335.17", main.gridRecipe.Rows(1).Cells("Energ_Kcal").Text)
        Assert.Equal("5 of 5 Recipes", Status())
    End Sub

    ''' <summary>
    ''' A double-click on a row sends Ctrl+F7 with SendKeys, which Mono turns into Ctrl+V: the
    ''' test presses Ctrl+F7 itself.
    ''' </summary>
    <Fact>
    Public Sub DoubleClickOnARecipeOpensItInTheEditor()
        Dim row As Point = GridPoint(GetType(RowUIElement), main.gridRecipe.Rows(2))
        Mouse(main.gridRecipe, row)
        Assert.True(main.RowClick)
        Mouse(main.gridRecipe, row, 2)
        ProgramFolder.Run(main.gridRecipe, "OnDoubleClick", EventArgs.Empty)
        Assert.False(main.RowClick)
        Dim title As String = Nothing

        ProgramFolder.OnDialog(AddressOf PressCtrlF7, Function(f) TypeOf f Is FormEdit, Sub(f) title = f.Text)

        Assert.Equal("Edit", main.EditMode)
        Assert.Contains("Chicken with Tomatoes and Rice", title)
    End Sub

#End Region

#Region "Printing"

    <Fact>
    Public Sub PrintPreviewShowsTheRecipesPagesAndPrintingThemFromThePreviewStartsAtPageOne()
        ClickRow(1)
        Dim pages As New List(Of Integer)
        AddHandler Document.PrintPage, Sub(s, e) pages.Add(main.currentPage)

        ' The preview's own Print button calls Print on the document it shows.
        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmRecipe, "Print Preview"), Function(f) TypeOf f Is PrintPreviewDialog,
                 Sub(f)
                     WaitFor(Function() pages.Count > 0)
                     Document.Print()
                 End Sub)

        Assert.Equal({1, 2, 1, 2}, pages)
        Assert.Equal({"French Omelette"}, main.PrintPageTitle)
        Assert.Empty(program.Boxes)
    End Sub

    <Fact>
    Public Sub PageSetupOpensAndPrintSendsThePagesToThePrinterAlsoAfterAPreview()
        Dim printed As New List(Of Boolean)
        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmMainMenu, "Page Setup"), Function(f) f.Text = "Page Setup", Sub(f) f.Close())
        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmMainMenu, "Print Preview"), Function(f) TypeOf f Is PrintPreviewDialog, Sub(f) WaitFor(Function() main.totalPages > 0))
        AddHandler Document.PrintPage, Sub(s, e) printed.Add(Document.PrintController.IsPreview)

        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmMainMenu, "Print"), Function(f) f.Text = "Print", Sub(f) CType(f.AcceptButton, Button).PerformClick())

        Assert.Equal({False, False}, printed)
        Assert.Empty(program.Boxes)
    End Sub

#End Region

#Region "Search, units, restore, about, help, exit"

    <Fact>
    Public Sub SearchNextFindsTheNextVisibleMatchOrSaysThereIsNone()
        ' As FormSearch (it hosts ReSize) stores the search.
        main.dsParameter.Param_Search.Rows(0)("LastSearch") = "apple"

        ProgramFolder.Click(main.utmMainMenu, "SearchNext")
        Assert.Equal("Carrot and Apple Salad", ActiveRecipe())
        ProgramFolder.Click(main.utmRecipe, "Search Next")
        Assert.Equal("Apple Crisp", ActiveRecipe())
        ProgramFolder.Click(main.utmRecipe, "Search Next")
        Assert.Equal({"Search"}, program.Boxes)

        ClickNode(Node("CuisineAmerican"))
        ProgramFolder.Click(main.utmRecipe, "Search Next")
        Assert.Equal("Apple Crisp", ActiveRecipe())

        ' With no active row both start from the top.
        main.gridRecipe.ActiveRow = Nothing
        ProgramFolder.Click(main.utmRecipe, "Search Next")
        Assert.Equal("Apple Crisp", ActiveRecipe())
        main.gridRecipe.ActiveRow = Nothing
        ProgramFolder.Click(main.utmMainMenu, "SearchNext")
        Assert.Equal("Apple Crisp", ActiveRecipe())
    End Sub

    <Fact>
    Public Sub UnitsListsTheUnitsWithTheirMealMasterCodes()
        Dim units As String() = Nothing

        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmRecipe, "Units"), Function(f) TypeOf f Is FormUnit,
                 Sub(f) units = CType(f, FormUnit).lvwUnit.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray())

        Assert.Equal(main.dsParameter.Param_MMUnit.Rows.Count, units.Length)
        Assert.Contains("cup|c|cup", units)
    End Sub

    <Fact>
    Public Sub RestoreOpensItsDialogAndTheNextStartSwapsInTheBackup()
        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmMainMenu, "Restore"), Function(f) TypeOf f Is FormRestore, Sub(f) Assert.False(CType(f, FormRestore).btnRestore.Enabled))
        program.CloseMain()
        ' What FormRestore leaves behind: the chosen backup as NBBACKUP.MDB, and the marker.
        File.Copy(Path.Combine(program.Folder, "CyveBex.mdb"), Path.Combine(program.Folder, "NBBACKUP.MDB"))
        program.Sql("UPDATE Recipe SET Recipe = 'Apple Pie' WHERE Recipe_Cod = 5", file:="NBBACKUP.MDB")
        File.WriteAllText(Path.Combine(program.Folder, "RESTORE.ZZZ"), "")

        main = Open()

        Assert.Equal("Apple Pie", main.gridRecipe.Rows(4).Cells("Recipe").Text)
        Assert.Equal({"CyveBex.mdb", "Cyvebex.exe"}, Directory.GetFiles(program.Folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndTheTrialState()
        Using splash As New FormSplash()
            ProgramFolder.Run(splash, "RegistryCheck")
        End Using
        Dim about As String() = Nothing

        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmMainMenu, "HelpAbout"), Function(f) TypeOf f Is FormAbout, Sub(f) about = {CType(f, FormAbout).lblSplashVersion.Text, CType(f, FormAbout).lblSplashUses.Text})

        Assert.StartsWith("Recipe CyveBex Version ", about(0))
        Assert.Equal("Not registered. You can use this evaluation version 29 more times.", about(1))
    End Sub

    <Fact>
    Public Sub HelpAndWebItemsFailQuietlyWithoutAHelpViewerOrBrowser()
        For Each key As String In {"HelpContents", "Recipe CyveBex on the Web", "Technical Support on the Web", "License Agreement"}
            ProgramFolder.Click(main.utmMainMenu, key)
        Next
        ProgramFolder.Click(main.utmRecipe, "Help")

        Assert.Empty(program.Boxes)
        Assert.True(main.Visible)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindowAndCompactsTheDatabaseWhenTheOptionIsSet()
        program.CloseMain()
        program.Sql("UPDATE Param_General SET DBCompactOnClose = 1; CREATE TABLE Filler AS SELECT randomblob(50000) FROM Food; DROP TABLE Filler")
        Assert.NotEqual({"0"}, program.Sql("PRAGMA freelist_count"))
        main = Open()

        ProgramFolder.Click(main.utmMainMenu, "Exit")

        Assert.True(main.IsDisposed)
        Assert.Equal({"0"}, program.Sql("PRAGMA freelist_count"))
        Assert.Equal({"5"}, program.Sql("SELECT COUNT(*) FROM Recipe"))
        Assert.False(File.Exists(Path.Combine(program.Folder, "TempDB.mdb")))
    End Sub

#End Region

End Class
