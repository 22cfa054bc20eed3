Imports System.Linq
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' The recipe editor as the main window's recipe toolbar opens it, on a fresh database: each test
''' works in the dialog while it is shown, then reads what the main window saved.
''' </summary>
Public Class EditTests
    Implements IDisposable

    Private ReadOnly program As New ProgramFolder()
    Private main As FormMain = program.OpenMain()

    Public Sub Dispose() Implements IDisposable.Dispose
        program.Dispose()
    End Sub

    ''' <summary>
    ''' Clicks the recipe tool and runs work in FormEdit once it is shown, on its Ingredients tab.
    ''' </summary>
    Private Sub Edit(ByVal tool As String, ByVal work As Action(Of FormEdit))
        ProgramFolder.OnDialog(Sub() ProgramFolder.Click(main.utmRecipe, tool), Function(f) TypeOf f Is FormEdit,
            Sub(f)
                Dim form As FormEdit = CType(f, FormEdit)
                form.UltraDockManager1.PaneFromControl(form.PanelIngredients).Activate()
                work(form)
            End Sub)
    End Sub

    ''' <summary>
    ''' Types text into the cell and leaves it, as a user does.
    ''' </summary>
    Private Shared Sub Type(ByVal cell As UltraGridCell, ByVal text As String)
        Dim grid As UltraGrid = CType(cell.Band.Layout.Grid, UltraGrid)
        grid.ActiveCell = cell
        Assert.True(grid.PerformAction(UltraGridAction.EnterEditMode, False, False))
        cell.Column.Editor.Value = text
        grid.PerformAction(UltraGridAction.ExitEditMode, False, False)
    End Sub

    ''' <summary>
    ''' Fills the blank last row, its name as the link dialog writes it (the dialog cannot be built here).
    ''' </summary>
    Private Shared Sub AddIngredient(ByVal form As FormEdit, ByVal name As String, ByVal unit As String, ByVal quantity As String)
        Dim row As UltraGridRow = form.gridIngredient.GetRow(ChildRow.Last)
        row.Cells("Food_Descr").Value = name
        Type(row.Cells("Unit"), unit)
        Type(row.Cells("Fraction"), quantity)
    End Sub

    Private Shared Function Ingredients(ByVal form As FormEdit) As String()
        Return Enumerable.Range(0, form.gridIngredient.Rows.VisibleRowCount).Select(Function(i) form.gridIngredient.Rows.GetRowAtVisibleIndex(i)) _
            .Select(Function(r) r.Cells("Ingred_Num").Text & " " & r.Cells("Fraction").Text & " " & r.Cells("Food_Descr").Text).ToArray()
    End Function

    Private Function Recipe(ByVal code As Integer) As String()
        Return program.Sql("SELECT Recipe, Servings FROM Recipe WHERE Recipe_Cod = @code", code) _
            .Concat(program.Sql("SELECT Ingred_Num, Food_Descr, Unit, Fraction, Quantity, Food_Code FROM Ingredient WHERE Recipe_Cod = @code ORDER BY Ingred_Num", code)) _
            .Concat(program.Sql("SELECT Recipe_Grp, Recipe_Typ FROM Recipe_Type_Res WHERE Recipe_Cod = @code ORDER BY Recipe_Grp", code)).ToArray()
    End Function

    <Fact>
    Public Sub NewRecipeWithTwoIngredientsAndItsFilingIsSavedAndShown()
        Edit("New", Sub(form)
                        Assert.Equal("New Recipe: ", form.Text)
                        Assert.Equal({"1  "}, Ingredients(form))
                        form.UTEGeneralRecipeTxt.Text = "Tomato Soup"
                        Dim groups As Infragistics.Win.UltraWinTree.TreeNodesCollection = form.TreeRecipeType.Nodes(0).Nodes
                        groups("Course").Nodes("CourseMain Dish").CheckedState = CheckState.Checked
                        groups("Cuisine").CheckedState = CheckState.Checked
                        groups("Cuisine").Nodes("CuisineItalian").CheckedState = CheckState.Checked
                        groups("Cuisine").Nodes("CuisineItalian").CheckedState = CheckState.Unchecked
                        Assert.Equal("Course" & vbCrLf & "Cuisine" & vbCrLf, form.lblGeneralRecipeGrpVal.Text)
                        Assert.Equal("Main Dish" & vbCrLf & vbCrLf, form.lblGeneralRecipeTypVal.Text)
                        AddIngredient(form, "tomatoes", "cup", "2")
                        AddIngredient(form, "water", "cup", "1 1/2")
                        Assert.Equal({"1 2 tomatoes", "2 1 1/2 water", "3  "}, Ingredients(form))
                        ProgramFolder.Click(form.utmEditRecipe, "Save")
                    End Sub)

        Assert.Equal({"Tomato Soup|1", "1|tomatoes|cup|2|2|0", "2|water|cup|1 1/2|1.5|0", "Course|Main Dish", "Cuisine|(None)"}, Recipe(6))
        Assert.Equal("Tomato Soup", main.gridRecipe.ActiveRow.Cells("Recipe").Value)
        Assert.Equal("6 of 6 Recipes", main.UltraStatusBar1.Panels("TextPanel").Text)
        Assert.Empty(program.Boxes)
    End Sub

    <Fact>
    Public Sub CopyGivesASecondRecipeWithTheSameIngredientsUnderANewCode()
        Edit("Copy", Sub(form)
                         Assert.Equal("Copy Recipe: Copy of Pancakes", form.Text)
                         Assert.Equal(CheckState.Checked, form.TreeRecipeType.Nodes(0).Nodes("Course").Nodes("CourseBreakfast").CheckedState)
                         ProgramFolder.Click(form.utmEditRecipe, "Save")
                     End Sub)

        Dim original() As String = Recipe(1)
        original(0) = "Copy of " & original(0)
        Assert.Equal(original, Recipe(6))
        Assert.Equal(program.Sql("SELECT Calcium FROM Recipe WHERE Recipe_Cod = @code"), program.Sql("SELECT Calcium FROM Recipe WHERE Recipe_Cod = @code", 6))
        Assert.Equal("Copy of Pancakes", main.gridRecipe.ActiveRow.Cells("Recipe").Value)
    End Sub

    <Fact>
    Public Sub EditedServingsAndFractionAreSavedTheFractionNormalised()
        Dim calcium() As String = program.Sql("SELECT Calcium FROM Recipe WHERE Recipe_Cod = @code")
        Edit("Edit", Sub(form)
                         Assert.Equal("Edit Recipe: Pancakes", form.Text)
                         form.UMEIngredientsServings.Value = 8
                         Type(form.gridIngredient.Rows.GetRowAtVisibleIndex(0).Cells("Fraction"), "2 4/8")
                         Assert.Equal("1 2 1/2 all-purpose flour", Ingredients(form)(0))
                         ProgramFolder.Click(form.utmEditRecipe, "Save")
                     End Sub)

        Assert.Equal({"Pancakes|8", "1|all-purpose flour|cup|2 1/2|2.5|20081"}, Recipe(1).Take(2))
        Assert.NotEqual(calcium, program.Sql("SELECT Calcium FROM Recipe WHERE Recipe_Cod = @code"))
        ' The main window shows the recipe again, still scaled to the 4 servings it was scaled to.
        Assert.Equal("Original Recipe makes 8 servings.", main.lblIngredients1.Text)
        Assert.StartsWith("1 1/4 cup all-purpose flour", main.UTEIngredients.Text.Trim())
    End Sub

    <Fact>
    Public Sub CancelAfterChangesLeavesTheDatabaseAsItWas()
        Dim before() As String = program.Sql("SELECT * FROM Recipe").Concat(program.Sql("SELECT * FROM Ingredient")).Concat(program.Sql("SELECT * FROM Recipe_Type_Res")).ToArray()
        Edit("Copy", Sub(form)
                         form.UTEGeneralRecipeTxt.Text = "Waffles"
                         form.TreeRecipeType.Nodes(0).Nodes("Course").Nodes("CourseBreakfast").CheckedState = CheckState.Unchecked
                         Type(form.gridIngredient.Rows.GetRowAtVisibleIndex(0).Cells("Fraction"), "3")
                         AddIngredient(form, "yeast", "tsp", "1")
                         ProgramFolder.Click(form.utmEditRecipe, "Cancel")
                     End Sub)
        ProgramFolder.Run(main, "DatabaseUpdate")

        Assert.Equal(before, program.Sql("SELECT * FROM Recipe").Concat(program.Sql("SELECT * FROM Ingredient")).Concat(program.Sql("SELECT * FROM Recipe_Type_Res")).ToArray())
        Assert.Equal(5, main.gridRecipe.Rows.Count)
    End Sub

    <Fact>
    Public Sub ARecipeWithEmptyFieldsLeftNullOpensAndSavesThemAsText()
        ' As rows of older databases and imported files without these fields hold them.
        program.CloseMain()
        program.Sql("UPDATE Recipe SET Comment = NULL, Prep_Time = NULL, Cook_Time = NULL, Source = NULL, Preparat = NULL WHERE Recipe_Cod = @code")
        main = program.OpenMain()
        Edit("Edit", Sub(form)
                         Assert.Equal("", form.UTEGeneralCommentTxt.Text & form.UTEPreparationTxt.Text)
                         form.UTEGeneralSourceTxt.Text = "Grandma"
                         ProgramFolder.Click(form.utmEditRecipe, "Save")
                     End Sub)

        Assert.Equal({"||||Grandma"}, program.Sql("SELECT Comment, Prep_Time, Cook_Time, Preparat, Source FROM Recipe WHERE Recipe_Cod = @code"))
    End Sub

    <Fact>
    Public Sub AQuantityThatIsNoFractionIsRefused()
        Edit("Edit", Sub(form)
                         Type(form.gridIngredient.Rows.GetRowAtVisibleIndex(0).Cells("Fraction"), "1 1/2 3")
                         Assert.Equal({"Edit Recipe"}, program.Boxes)
                         Assert.Equal(1.5, form.gridIngredient.Rows.GetRowAtVisibleIndex(0).Cells("Quantity").Value)
                         ProgramFolder.Click(form.utmEditRecipe, "Save")
                     End Sub)

        Assert.Equal("1|all-purpose flour|cup|1 1/2|1.5|20081", Recipe(1)(1))
    End Sub

    <Fact>
    Public Sub MoveUpSwapsTheNumbersOfTwoIngredients()
        Edit("Edit", Sub(form)
                         form.gridIngredient.Rows.GetRowAtVisibleIndex(1).Activate()
                         ProgramFolder.Click(form.utmEditIngredient, "Move Up")
                         Assert.Equal("sugar", form.gridIngredient.ActiveRow.Cells("Food_Descr").Value)
                         Assert.Equal({"1 1 sugar", "2 1 1/2 all-purpose flour"}, Ingredients(form).Take(2))
                         ProgramFolder.Click(form.utmEditRecipe, "Save")
                     End Sub)

        Assert.Equal({"1|sugar", "2|all-purpose flour", "3|salt"}, program.Sql("SELECT Ingred_Num, Food_Descr FROM Ingredient WHERE Recipe_Cod = @code ORDER BY Ingred_Num").Take(3))
    End Sub

    <Fact>
    Public Sub EnterInTheLastGeneralFieldGoesOnToTheServingsOnTheIngredientsTab()
        Edit("Edit", Sub(form)
                         form.UltraDockManager1.PaneFromControl(form.PanelGeneral).Activate()
                         form.UTEGeneralSourceTxt.Focus()
                         ProgramFolder.Run(form.UTEGeneralSourceTxt, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                         Assert.True(form.UMEIngredientsServings.ContainsFocus)
                         Assert.Same(form.UltraDockManager1.PaneFromControl(form.PanelIngredients), form.UltraDockManager1.PaneFromControl(form.PanelIngredients).Parent.SelectedTabPane)
                     End Sub)
    End Sub
End Class
