Imports System.Collections.Generic
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test works in a fresh folder holding a fresh copy of the shipped database, as the
''' program's working folder: the program names its files relative to it.
''' </summary>
Public Class DataTests
    Implements IDisposable

    Private ReadOnly previousFolder As String = Environment.CurrentDirectory
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "cyvebex-" & Guid.NewGuid().ToString("N"))

    Private Shared ReadOnly Tables() As String = {"Recipe_Group", "Recipe_Type", "Recipe_Type_Res", "Recipe", "Ingredient",
        "Nutrient", "Daily_Values", "Food_Group", "Food", "Weight", "Param_General", "Param_Search", "Param_MMUnit", "Param_Mail"}

    Public Sub New()
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CyveBex.mdb"), Path.Combine(folder, "CyveBex.mdb"))
        Environment.CurrentDirectory = folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = previousFolder
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Fills the tables of the database file into the data set, as the program's adapters do.
    ''' </summary>
    Private Shared Function Load(ByVal data As DataSet, ByVal ParamArray names() As String) As DataSet
        Using connection As New SqliteConnection("Data Source=CyveBex.mdb;FailIfMissing=True")
            For Each name As String In names
                Using adapter As New SqliteDataAdapter("SELECT * FROM " & name, connection)
                    adapter.TableMappings.Add("Table", name)
                    adapter.Fill(data)
                End Using
            Next
        End Using
        Return data
    End Function

    <Fact>
    Public Sub DatabaseCompactLeavesTheSameRowsUnderTheOriginalName()
        Dim before As String = Load(New DataSet(), Tables).GetXml()

        Assert.True(General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb"))

        Assert.Equal({Path.Combine(folder, "CyveBex.mdb")}, Directory.GetFiles(folder))
        Dim after As String = Load(New DataSet(), Tables).GetXml()
        Assert.Contains("<Recipe>Pancakes</Recipe>", after)
        Assert.Equal(before, after)
    End Sub

    <Fact>
    Public Sub DatabaseCompactFailsOnAFileThatIsNoDatabase()
        File.WriteAllText("CyveBex.mdb", "This is a text file, not a database." & New String("-"c, 200))

        Assert.False(General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb"))

        Assert.StartsWith("This is a text file", File.ReadAllText("CyveBex.mdb"))
        Assert.False(File.Exists("TempDB.mdb"))
    End Sub

    <Fact>
    Public Sub ExportedRecipesReadBackTheSame()
        Dim recipes As dsRecipe = CType(Load(New dsRecipe(), "Recipe", "Ingredient"), dsRecipe)
        Dim filing As dsRecipeTypeTree = CType(Load(New dsRecipeTypeTree(), "Recipe_Group", "Recipe_Type", "Recipe_Type_Res"), dsRecipeTypeTree)

        ' As ExportNB and WriteNB write every recipe.
        Dim export As New dsNB1XML()
        For Each recipe As DataRow In recipes.Recipe.Rows
            export.Merge(recipes.Recipe.Select("Recipe_Cod = '" & recipe("Recipe_Cod") & "'"))
            export.Merge(filing.Recipe_Type_Res.Select("Recipe_Cod = '" & recipe("Recipe_Cod") & "'"))
            export.Merge(recipes.Ingredient.Select("Recipe_Cod = '" & recipe("Recipe_Cod") & "'"))
        Next
        export.AcceptChanges()
        export.WriteXml("Export.xml", XmlWriteMode.IgnoreSchema)

        ' ImportNB takes only a file whose second line holds the root element.
        Assert.Equal(2, InStr(File.ReadAllLines("Export.xml")(1), "dsNB1XML"))
        Dim import As New dsNB1XML()
        import.ReadXml("Export.xml")

        For Each source As DataTable In New DataTable() {recipes.Recipe, recipes.Ingredient, filing.Recipe_Type_Res}
            Dim copy As DataTable = import.Tables(source.TableName)
            Assert.Equal(source.Rows.Count, copy.Rows.Count)
            For i As Integer = 0 To source.Rows.Count - 1
                Assert.Equal(source.Rows(i).ItemArray, copy.Rows(i).ItemArray)
            Next
        Next
    End Sub

End Class
