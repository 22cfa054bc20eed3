Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Microsoft.Win32
Imports Mono.Data.Sqlite

''' <summary>
''' The program's install folder as a test sees it: a fresh folder holding the program and a fresh
''' copy of its database, made current, and a fresh registry. Message boxes are answered with
''' Answer, and their captions kept in Boxes, so none blocks a run.
''' </summary>
Friend NotInheritable Class ProgramFolder
    Implements IDisposable

    Friend Const ProgramKey As String = "Software\Melnenix Software\Recipe CyveBex"

    Private ReadOnly previousFolder As String = Environment.CurrentDirectory
    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cyvebex-" & Guid.NewGuid().ToString("N"))
    Friend Answer As DialogResult = DialogResult.Cancel
    Friend ReadOnly Boxes As New List(Of String)
    Private main As FormMain

    Shared Sub New()
        ' Mono reads MONO_REGISTRY_PATH at the first registry use, so the whole run shares one store;
        ' each test empties the program's key.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "cyvebex-tests-registry"))
    End Sub

    Friend Sub New()
        Directory.CreateDirectory(Folder)
        For Each name As String In {"CyveBex.mdb", "Cyvebex.exe"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), Path.Combine(Folder, name))
        Next
        Environment.CurrentDirectory = Folder
        Registry.LocalMachine.DeleteSubKeyTree("Software\Melnenix Software", False)
        AddHandler Application.Idle, AddressOf AnswerMessageBoxes
    End Sub

    Private Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If box.GetType().Name = "MessageBoxForm" Then
                Boxes.Add(box.Text)
                box.DialogResult = Answer
            End If
        Next
    End Sub

    ''' <summary>
    ''' The main window as FormSplash opens it once the start-up check has passed.
    ''' </summary>
    Friend Function OpenMain() As FormMain
        CloseMain()
        main = New FormMain
        MainForms.FormMain = main
        main.LinkSplash = New Form()
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    Friend Sub CloseMain()
        If main Is Nothing Then Return
        main.Close()
        main.LinkSplash.Dispose()
        main.Dispose()
        main = Nothing
    End Sub

    ''' <summary>
    ''' Runs a routine of the program that its own handlers call (a Private member).
    ''' </summary>
    Friend Shared Function Run(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Clicks a tool as the mouse does.
    ''' </summary>
    Friend Shared Sub Click(ByVal manager As UltraToolbarsManager, ByVal key As String)
        Run(manager.Tools(key), "OnClick")
        Application.DoEvents()
    End Sub

    Friend Shared Function Texts(ByVal nodes As TreeNodesCollection) As String()
        Return nodes.Cast(Of UltraTreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>
    ''' Runs the statements on a database file of the program's folder and returns the rows the last
    ''' one reads, columns joined by "|"; @code is a recipe code, Pancakes by default.
    ''' </summary>
    Friend Function Sql(ByVal statements As String, Optional ByVal code As Integer = 1, Optional ByVal file As String = "CyveBex.mdb") As String()
        Dim result As New List(Of String)
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Folder, file) & ";FailIfMissing=True"), command As SqliteCommand = connection.CreateCommand()
            connection.Open()
            command.CommandText = statements
            command.Parameters.AddWithValue("@code", code)
            Using reader As SqliteDataReader = command.ExecuteReader()
                While reader.Read()
                    result.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) Convert.ToString(reader.GetValue(i), CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' Runs action, which opens a modal dialog that isDialog picks out; work then runs on the shown
    ''' dialog, which is closed afterwards unless work closed it.
    ''' </summary>
    Friend Shared Sub OnDialog(ByVal action As Action, ByVal isDialog As Func(Of Form, Boolean), ByVal work As Action(Of Form))
        Dim shown As Boolean = False
        Dim failure As Exception = Nothing
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub(s, e)
                    Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso isDialog(f))
                    If dialog Is Nothing OrElse shown Then Return
                    shown = True
                    Try
                        work(dialog)
                    Catch ex As Exception
                        failure = ex
                    End Try
                    If dialog.Visible Then dialog.Close()
                End Sub
            timer.Start()
            action()
        End Using
        If failure IsNot Nothing Then Throw New InvalidOperationException("In the dialog: " & failure.Message, failure)
        Assert.True(shown, "No dialog was shown.")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseMain()
        RemoveHandler Application.Idle, AddressOf AnswerMessageBoxes
        Environment.CurrentDirectory = previousFolder
        Directory.Delete(Folder, True)
        Registry.LocalMachine.DeleteSubKeyTree("Software\Melnenix Software", False)
    End Sub
End Class

Public Class StartTests
    Implements IDisposable

    Private ReadOnly program As New ProgramFolder()

    Public Sub Dispose() Implements IDisposable.Dispose
        program.Dispose()
    End Sub

    Private Shared Function VisibleRecipes(ByVal main As FormMain) As String()
        Return Enumerable.Range(0, main.gridRecipe.Rows.VisibleRowCount).Select(Function(i) CStr(main.gridRecipe.Rows.GetRowAtVisibleIndex(i).Cells("Recipe").Value)).ToArray()
    End Function

    <Fact>
    Public Sub FormMainShowsTheTreeTheRecipesAndTheActiveRecipe()
        Dim main As FormMain = program.OpenMain()

        Dim root As Infragistics.Win.UltraWinTree.UltraTreeNode = main.TreeRecipeType.Nodes(0)
        Assert.Equal("All Recipes", root.Text)
        Assert.Equal({"Course", "Cuisine"}, ProgramFolder.Texts(root.Nodes))
        Assert.Equal({"Breakfast", "Dessert", "Main Dish", "Salad"}, ProgramFolder.Texts(root.Nodes(0).Nodes))
        Assert.Equal({"American", "French", "Italian"}, ProgramFolder.Texts(root.Nodes(1).Nodes))
        Assert.Equal({"Pancakes", "French Omelette", "Chicken with Tomatoes and Rice", "Carrot and Apple Salad", "Apple Crisp"}, VisibleRecipes(main))
        Assert.Equal("5 of 5 Recipes", main.UltraStatusBar1.Panels("TextPanel").Text)
        Assert.Equal("Pancakes", main.lblGeneralRecipeVal.Text)
        Assert.Equal("Recipe makes 4 servings.", main.lblIngredients1.Text)
        Assert.StartsWith("1 1/2 cup all-purpose flour", main.UTEIngredients.Text.Trim())
        Assert.Empty(program.Boxes)
    End Sub

    <Fact>
    Public Sub SelectingAGroupOrTypeShowsOnlyItsRecipes()
        Dim main As FormMain = program.OpenMain()

        Dim cuisine As Infragistics.Win.UltraWinTree.UltraTreeNode = main.TreeRecipeType.Nodes(0).Nodes(1)
        main.TreeRecipeType.ActiveNode = cuisine
        cuisine.Selected = True
        Assert.Equal({"Pancakes", "French Omelette", "Chicken with Tomatoes and Rice", "Apple Crisp"}, VisibleRecipes(main))
        Assert.Equal("4 of 5 Recipes", main.UltraStatusBar1.Panels("TextPanel").Text)

        main.TreeRecipeType.ActiveNode = cuisine.Nodes(0)
        cuisine.Nodes(0).Selected = True
        Assert.Equal({"Pancakes", "Apple Crisp"}, VisibleRecipes(main))
        Assert.Equal("2 of 5 Recipes", main.UltraStatusBar1.Panels("TextPanel").Text)
    End Sub

    <Fact>
    Public Sub ChangesSavedByDatabaseUpdateAreThereAfterAFreshLoad()
        Dim main As FormMain = program.OpenMain()
        Dim recipe As DataRow = main.dsRecipe.Recipe.NewRow()
        recipe("Recipe_Cod") = 6
        recipe("Recipe") = "Tomato Soup"
        recipe("Servings") = 2
        recipe("Scaled") = 2
        main.dsRecipe.Recipe.Rows.Add(recipe)
        For number As Integer = 1 To 2
            Dim ingredient As DataRow = main.dsRecipe.Ingredient.NewRow()
            ingredient("Recipe_Cod") = 6
            ingredient("Ingred_Cod") = number
            ingredient("Ingred_Num") = number
            ingredient("Food_Descr") = If(number = 1, "tomatoes", "water")
            ingredient("Fraction") = "1 1/2"
            ingredient("Quantity") = 1.5
            main.dsRecipe.Ingredient.Rows.Add(ingredient)
        Next
        ' A group renamed as AfterLabelEdit does it: its types and filing follow.
        main.dvRecipe_Group(main.dvRecipe_Group.Find("Course"))("Recipe_Grp") = "Meal"
        main.dsRecipeTypeTree.Recipe_Type_Res.Rows.Add("Meal", "Main Dish", 6)
        ProgramFolder.Run(main, "DatabaseUpdate")

        main = program.OpenMain()

        Assert.Equal("Tomato Soup", main.dvRecipe(main.dvRecipe.Find(6))("Recipe"))
        Assert.Equal({"tomatoes", "water"}, main.dsRecipe.Ingredient.Select("Recipe_Cod = 6", "Ingred_Num").Select(Function(r) CStr(r("Food_Descr"))).ToArray())
        Assert.Equal({"Cuisine", "Meal"}, ProgramFolder.Texts(main.TreeRecipeType.Nodes(0).Nodes))
        Assert.Equal({"Breakfast", "Dessert", "Main Dish", "Salad"}, ProgramFolder.Texts(main.TreeRecipeType.Nodes(0).Nodes(1).Nodes))
        Assert.Empty(main.dsRecipeTypeTree.Recipe_Type_Res.Select("Recipe_Grp = 'Course'"))
        Assert.Equal({1, 2, 3, 4, 5, 6}, main.dsRecipeTypeTree.Recipe_Type_Res.Select("Recipe_Grp = 'Meal'", "Recipe_Cod").Select(Function(r) CInt(r("Recipe_Cod"))).ToArray())
    End Sub

    <Theory>
    <InlineData(Nothing, "30", "Not registered. You can use this evaluation version 29 more times.")>
    <InlineData("053217", "04", "Not registered. You can use this evaluation version 3 more times.")>
    <InlineData("318", "00", "Your evaluation period is over.")>
    <InlineData("00", "00", "Your evaluation period is over.")>
    Public Sub RegistryCheckCountsTheUsesLeft(ByVal stored As String, ByVal usesLeft As String, ByVal splashText As String)
        If stored IsNot Nothing Then
            Registry.LocalMachine.CreateSubKey(ProgramFolder.ProgramKey & "\Version").SetValue("Revision", stored)
        End If
        Using splash As New FormSplash()
            ProgramFolder.Run(splash, "RegistryCheck")

            Assert.Equal(usesLeft, splash.usesLeft)
            Assert.Equal(splashText, splash.lblSplashUses.Text)
        End Using
        Assert.StartsWith(usesLeft, CStr(Registry.LocalMachine.OpenSubKey(ProgramFolder.ProgramKey & "\Version").GetValue("Revision")))
        Assert.Equal(program.Folder, CStr(Registry.LocalMachine.OpenSubKey(ProgramFolder.ProgramKey).GetValue("Path")))
    End Sub
End Class
