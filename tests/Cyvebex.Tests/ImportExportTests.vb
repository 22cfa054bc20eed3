Imports System.Collections.Generic
Imports System.Linq
Imports Infragistics.Win.UltraWinTree

''' <summary>
''' The work behind the import, export and search dialogs (they host ReSize and are never built
''' here): each routine is called with what its dialog hands back, as the main menu does.
''' </summary>
Public Class ImportExportTests
    Implements IDisposable

    Private ReadOnly program As New ProgramFolder()

    Public Sub Dispose() Implements IDisposable.Dispose
        program.Dispose()
    End Sub

    Private Const MealMaster As String =
        "MMMMM----- Recipe via Meal-Master (tm) v8.05" & vbCrLf &
        " " & vbCrLf &
        "      Title: Tomato Soup" & vbCrLf &
        " Categories: Soups, Vegetables" & vbCrLf &
        "      Yield: 4 Servings" & vbCrLf &
        " " & vbCrLf &
        "      2 c  Tomatoes, chopped" & vbCrLf &
        "      1 T  Olive oil" & vbCrLf &
        "    1/2 ts Salt" & vbCrLf &
        "           Pepper" & vbCrLf &
        " " & vbCrLf &
        "  Cook the tomatoes in the oil." & vbCrLf &
        "  Season and serve." & vbCrLf &
        " " & vbCrLf &
        "MMMMM" & vbCrLf &
        " " & vbCrLf &
        "MMMMM----- Recipe via Meal-Master (tm) v8.05" & vbCrLf &
        " " & vbCrLf &
        "      Title: Lemonade" & vbCrLf &
        " Categories: Drinks" & vbCrLf &
        "      Yield: 6 to 8 Servings" & vbCrLf &
        " " & vbCrLf &
        "      4 lg Lemons" & vbCrLf &
        "    1.5 qt Water" & vbCrLf &
        " " & vbCrLf &
        "  Squeeze the lemons into the water." & vbCrLf &
        " " & vbCrLf &
        "MMMMM" & vbCrLf &
        " " & vbCrLf &
        "MMMMM----- Recipe via Meal-Master (tm) v8.05" & vbCrLf &
        " " & vbCrLf &
        "      Title: Bread" & vbCrLf &
        " Categories: Breads" & vbCrLf &
        "      Yield: one loaf" & vbCrLf &
        " " & vbCrLf &
        "      3 c  Flour" & vbCrLf &
        " " & vbCrLf &
        "  Bake it." & vbCrLf &
        " " & vbCrLf &
        "MMMMM" & vbCrLf

    Private Shared Function Ingredients(ByVal main As FormMain, ByVal code As Integer) As String()
        Return main.dsRecipe.Ingredient.Select("Recipe_Cod = " & code, "Ingred_Num").Select(Function(r) String.Format("{0}|{1}|{2}|{3}", r("Fraction"), r("Unit"), r("Food_Descr"), r("Quantity"))).ToArray()
    End Function

    <Fact>
    Public Sub MealMasterImportAddsTheRecipesUnderANewImportType()
        File.WriteAllText("recipes.mmf", MealMaster)
        Dim main As FormMain = program.OpenMain()

        ProgramFolder.Run(main, "ImportMM", "recipes.mmf")

        Assert.Empty(program.Boxes)
        Assert.Equal("Imported RecipesImport 1", main.TreeRecipeType.ActiveNode.Key)
        main = program.OpenMain()
        ' The third recipe's Yield line has no number: that recipe is left out, the others come in.
        Dim recipes As DataRow() = main.dsRecipe.Recipe.Select("Recipe_Cod > 5", "Recipe_Cod")
        Assert.Equal({"6 Tomato Soup 4", "7 Lemonade 6"}, recipes.Select(Function(r) r("Recipe_Cod") & " " & r("Recipe") & " " & r("Servings")).ToArray())
        Assert.Equal("Cook the tomatoes in the oil." & vbCrLf & "Season and serve." & vbCrLf & vbCrLf, recipes(0)("Preparat"))
        Assert.Equal({"2|cup|Tomatoes, chopped|2", "1|tbsp|Olive oil|1", "1/2|tsp|Salt|0.5", "||Pepper|0"}, Ingredients(main, 6))
        Assert.Equal({"4|large|Lemons|4", "1 1/2|quart|Water|1.5"}, Ingredients(main, 7))
        Assert.Equal({6, 7}, main.dsRecipeTypeTree.Recipe_Type_Res.Select("Recipe_Grp = 'Imported Recipes' AND Recipe_Typ = 'Import 1'", "Recipe_Cod").Select(Function(r) CInt(r("Recipe_Cod"))).ToArray())
        Assert.Equal({"Import 1"}, main.TreeRecipeType.Nodes(0).Nodes.Cast(Of UltraTreeNode)().Single(Function(n) n.Text = "Imported Recipes").Nodes.Cast(Of UltraTreeNode)().Select(Function(n) n.Text).ToArray())
    End Sub

    <Fact>
    Public Sub MealMasterExportWritesTitleCategoriesYieldAndMappedUnits()
        Dim main As FormMain = program.OpenMain()
        ' A unit map row with an empty description must not match every unit.
        main.dsParameter.Param_MMUnit.Rows.Add("", "", "")
        main.gridRecipe.Rows(2).Activate()

        ProgramFolder.Run(main, "ExportMM", "Selected Recipe", "export.mmf")

        Assert.Equal({"Recipe CyveBex"}, program.Boxes)
        Dim lines As String() = File.ReadAllLines("export.mmf")
        Assert.Equal({
            "---------- Exported from Recipe CyveBex to Meal-Master (tm) format",
            " ",
            "      Title: Chicken with Tomatoes and Rice",
            " Categories: Italian, Main dish",
            "      Yield: 4 Servings",
            " ",
            "      1 lb chicken breast, cut in",
            "           -pieces",
            "      2 T  olive oil",
            "      1 c  onion, chopped",
            "      2    (clove) garlic, minced",
            "      2 c  tomatoes, chopped",
            "      1 c  long-grain rice",
            "      1 t  salt",
            "    1/2 t  black pepper",
            "      2 c  water",
            " "}, lines.Take(17).ToArray())
        Assert.Equal("-----", lines(lines.Length - 3))

        ' Read back, the wrapped description is whole again.
        ProgramFolder.Run(main, "ImportMM", "export.mmf")
        Assert.Equal("1|lb|chicken breast, cut in pieces|1", Ingredients(main, 6)(0))
    End Sub

    Private Shared Function Filing(ByVal main As FormMain, ByVal code As Integer) As String()
        Return main.dsRecipeTypeTree.Recipe_Type_Res.Select("Recipe_Cod = " & code, "Recipe_Grp, Recipe_Typ").Select(Function(r) String.Format("{0}/{1}", r("Recipe_Grp"), r("Recipe_Typ"))).ToArray()
    End Function

    <Fact>
    Public Sub XmlExportOfATypeReadBackByTheXmlImportGivesTheSameRecipes()
        Dim main As FormMain = program.OpenMain()
        Dim breakfast As UltraTreeNode = main.TreeRecipeType.GetNodeByKey("CourseBreakfast")
        main.TreeRecipeType.ActiveNode = breakfast
        breakfast.Selected = True
        ProgramFolder.Run(main, "ExportNB", "Selected Type", Path.Combine(program.Folder, "breakfast.xml"))
        Assert.Equal({"Recipe CyveBex"}, program.Boxes)
        program.CloseMain()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CyveBex.mdb"), "CyveBex.mdb", True)
        main = program.OpenMain()

        ProgramFolder.Run(main, "ImportNB", "Original Groups", "breakfast.xml")

        main = program.OpenMain()
        ' The fresh database holds codes 1 to 5, so the two recipes come in as 6 and 7.
        For Each pair As Integer() In {New Integer() {1, 6}, New Integer() {2, 7}}
            Dim original As Object() = main.dsRecipe.Recipe.Rows.Find(pair(0)).ItemArray
            Dim copy As Object() = main.dsRecipe.Recipe.Rows.Find(pair(1)).ItemArray
            copy(main.dsRecipe.Recipe.Columns("Recipe_Cod").Ordinal) = pair(0)
            Assert.Equal(original, copy)
            Assert.Equal(Ingredients(main, pair(0)), Ingredients(main, pair(1)))
            Assert.Equal(Filing(main, pair(0)), Filing(main, pair(1)))
        Next
        Assert.Equal(7, main.dsRecipe.Recipe.Rows.Count)
    End Sub

    Private Const ClashingRecipes As String =
        "<?xml version=""1.0"" standalone=""yes""?>" & vbCrLf &
        "<dsNB1XML>" & vbCrLf &
        "  <Recipe><Recipe_Cod>1</Recipe_Cod><Recipe>Lemonade</Recipe><Servings>6</Servings><Scaled>6</Scaled><Preparat>Stir.</Preparat></Recipe>" & vbCrLf &
        "  <Recipe><Recipe_Cod>9</Recipe_Cod><Recipe>Limeade</Recipe><Servings>4</Servings><Scaled>4</Scaled><Preparat>Stir.</Preparat></Recipe>" & vbCrLf &
        "  <Ingredient><Recipe_Cod>1</Recipe_Cod><Ingred_Cod>1</Ingred_Cod><Ingred_Num>1</Ingred_Num><Food_Code>0</Food_Code><Sequence>0</Sequence><Quantity>4</Quantity><Food_Descr>lemons</Food_Descr><Unit>large</Unit><Fraction>4</Fraction></Ingredient>" & vbCrLf &
        "  <Ingredient><Recipe_Cod>9</Recipe_Cod><Ingred_Cod>1</Ingred_Cod><Ingred_Num>1</Ingred_Num><Food_Code>0</Food_Code><Sequence>0</Sequence><Quantity>6</Quantity><Food_Descr>limes</Food_Descr><Unit>each</Unit><Fraction>6</Fraction></Ingredient>" & vbCrLf

    <Theory>
    <InlineData("Imported Recipe Group", True, "Imported Recipes/Import 1", "")>
    <InlineData("Imported Recipe Group", False, "Imported Recipes/Import 1", "")>
    <InlineData("Original Groups", True, "Drinks/Cold", "(None)|Cold")>
    Public Sub XmlImportFilesEachRecipeUnderItsTypeWhenCodesClash(ByVal xmlImport As String, ByVal fileHasFiling As Boolean, ByVal filed As String, ByVal drinksTypes As String)
        File.WriteAllText("drinks.xml", ClashingRecipes &
            If(fileHasFiling, "  <Recipe_Type_Res><Recipe_Grp>Drinks</Recipe_Grp><Recipe_Typ>Cold</Recipe_Typ><Recipe_Cod>1</Recipe_Cod></Recipe_Type_Res>" & vbCrLf &
                              "  <Recipe_Type_Res><Recipe_Grp>Drinks</Recipe_Grp><Recipe_Typ>Cold</Recipe_Typ><Recipe_Cod>9</Recipe_Cod></Recipe_Type_Res>" & vbCrLf, "") &
            "</dsNB1XML>" & vbCrLf)
        Dim main As FormMain = program.OpenMain()

        ProgramFolder.Run(main, "ImportNB", xmlImport, "drinks.xml")

        Assert.NotNull(main.TreeRecipeType.GetNodeByKey(filed.Replace("/", "")))
        main = program.OpenMain()
        ' The file's recipe 1 clashes with Pancakes and comes in as 6; its recipe 9 keeps its code.
        Assert.Equal("Pancakes", main.dsRecipe.Recipe.Rows.Find(1)("Recipe"))
        Assert.Equal({"Course/Breakfast", "Cuisine/American"}, Filing(main, 1))
        Assert.Equal("Lemonade", main.dsRecipe.Recipe.Rows.Find(6)("Recipe"))
        Assert.Equal({"4|large|lemons|4"}, Ingredients(main, 6))
        Assert.Equal({filed}, Filing(main, 6))
        Assert.Equal("Limeade", main.dsRecipe.Recipe.Rows.Find(9)("Recipe"))
        Assert.Equal({filed}, Filing(main, 9))
        ' A group the import creates gets its "(None)" type, as every new group does.
        Assert.Equal(drinksTypes, String.Join("|", main.dsRecipeTypeTree.Recipe_Type.Select("Recipe_Grp = 'Drinks'", "Recipe_Typ").Select(Function(r) CStr(r("Recipe_Typ")))))
    End Sub

    <Theory>
    <InlineData("crisp salad", "Recipes", "At Least One Word", "Carrot and Apple Salad|Apple Crisp")>
    <InlineData("crisp apple", "Recipes", "All Words", "Apple Crisp")>
    <InlineData("carrot apple", "Recipes", "Exact Phrase", "")>
    <InlineData("heat warm", "Comments", "At Least One Word", "French Omelette|Apple Crisp")>
    <InlineData("cinnamon syrup", "Ingredients", "At Least One Word", "Apple Crisp")>
    <InlineData("salt pepper", "Ingredients", "All Words", "French Omelette|Chicken with Tomatoes and Rice")>
    <InlineData("olive oil", "Ingredients", "Exact Phrase", "Chicken with Tomatoes and Rice|Carrot and Apple Salad")>
    <InlineData("griddle", "Preparations", "Exact Phrase", "Pancakes")>
    <InlineData("warm", "All", "At Least One Word", "French Omelette|Apple Crisp")>
    Public Sub SearchFindsTheMatchingVisibleRecipesInTurn(ByVal text As String, ByVal look As String, ByVal match As String, ByVal expected As String)
        Dim main As FormMain = program.OpenMain()
        ' As FormSearch stores its fields before the main window searches.
        main.dsParameter.Param_Search.Rows(0)("LastSearch") = text
        main.dsParameter.Param_Search.Rows(0)("LookVal") = look
        main.dsParameter.Param_Search.Rows(0)("MatchVal") = match

        Dim found As New List(Of String)
        ProgramFolder.Run(main, "SearchRecipe", 0)
        ' Search Next goes on from the row after the one found, until a message says there is no more.
        Do While program.Boxes.Count = 0 And found.Count < 5
            found.Add(CStr(main.gridRecipe.ActiveRow.Cells("Recipe").Value))
            ProgramFolder.Run(main, "SearchRecipe", main.gridRecipe.ActiveRow.VisibleIndex + 1)
        Loop

        Assert.Equal(expected, String.Join("|", found))
        Assert.Equal({"Search"}, program.Boxes)
    End Sub

End Class
