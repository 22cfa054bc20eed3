Option Strict Off
Option Explicit On

''' <summary>
''' The recipe groups, the types within each group and the filing of recipes under them. The
''' relations' foreign keys carry a renamed, moved or deleted group or type on to its child rows in
''' memory; DatabaseUpdate then writes the tables parent first.
''' </summary>
Public Class dsRecipeTypeTree
    Inherits System.Data.DataSet

    Private tableRecipe_Group As Recipe_GroupDataTable

    Private tableRecipe_Type As DataTable

    Private tableRecipe_Type_Res As DataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsRecipeTypeTree"
        Me.tableRecipe_Group = New Recipe_GroupDataTable
        MyBase.Tables.Add(Me.tableRecipe_Group)
        Me.tableRecipe_Type = New DataTable("Recipe_Type")
        Me.tableRecipe_Type.PrimaryKey = New DataColumn() {Me.tableRecipe_Type.Columns.Add("Recipe_Grp", GetType(System.String)), Me.tableRecipe_Type.Columns.Add("Recipe_Typ", GetType(System.String))}
        MyBase.Tables.Add(Me.tableRecipe_Type)
        Me.tableRecipe_Type_Res = NewRecipe_Type_ResTable()
        MyBase.Tables.Add(Me.tableRecipe_Type_Res)
        Me.Relations.Add(New DataRelation("Recipe_GroupRecipe_Type", Me.tableRecipe_Group.PrimaryKey, New DataColumn() {Me.tableRecipe_Type.Columns("Recipe_Grp")}))
        Me.Relations.Add(New DataRelation("Recipe_TypeRecipe_Type_Res", Me.tableRecipe_Type.PrimaryKey, New DataColumn() {Me.tableRecipe_Type_Res.Columns("Recipe_Grp"), Me.tableRecipe_Type_Res.Columns("Recipe_Typ")}))
    End Sub

    ''' <summary>
    ''' The table of recipe filings, here and in the export file's dsNB1XML.
    ''' </summary>
    Friend Shared Function NewRecipe_Type_ResTable() As DataTable
        Dim table As New DataTable("Recipe_Type_Res")
        table.PrimaryKey = New DataColumn() {table.Columns.Add("Recipe_Grp", GetType(System.String)), table.Columns.Add("Recipe_Typ", GetType(System.String)), table.Columns.Add("Recipe_Cod", GetType(System.Int32))}
        Return table
    End Function

    Public ReadOnly Property Recipe_Group() As Recipe_GroupDataTable
        Get
            Return Me.tableRecipe_Group
        End Get
    End Property

    Public ReadOnly Property Recipe_Type() As DataTable
        Get
            Return Me.tableRecipe_Type
        End Get
    End Property

    Public ReadOnly Property Recipe_Type_Res() As DataTable
        Get
            Return Me.tableRecipe_Type_Res
        End Get
    End Property

    Public Class Recipe_GroupDataTable
        Inherits DataTable

        Friend Sub New()
            MyBase.New("Recipe_Group")
            Me.PrimaryKey = New DataColumn() {Me.Columns.Add("Recipe_Grp", GetType(System.String))}
        End Sub

        Public Function AddRecipe_GroupRow(ByVal Recipe_Grp As String) As DataRow
            Return Me.Rows.Add(Recipe_Grp)
        End Function

    End Class

End Class
