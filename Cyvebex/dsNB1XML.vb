Option Strict Off
Option Explicit On

''' <summary>
''' The program's recipe export file: the Recipe and Ingredient tables of dsRecipe and the
''' Recipe_Type_Res table of dsRecipeTypeTree, with the same names and column types, so that rows
''' merge both ways. WriteXml puts the root element dsNB1XML on the file's second line, which
''' ImportNB looks for.
''' </summary>
Public Class dsNB1XML
    Inherits System.Data.DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsNB1XML"
        MyBase.Tables.Add(New dsRecipe.RecipeDataTable)
        MyBase.Tables.Add(New dsRecipe.IngredientDataTable)
        MyBase.Tables.Add(dsRecipeTypeTree.NewRecipe_Type_ResTable)
    End Sub

End Class
