Option Strict Off
Option Explicit On

''' <summary>
''' The nutrient database, read only: the nutrients the program totals, the daily values per age
''' group, and the foods with their groups and weights. Only the columns the code reads are typed
''' here; Fill adds the rest (the nutrient amounts per 100 g of each food, and one daily value
''' column per nutrient that has one) as the database holds them.
''' </summary>
Public Class dsFood
    Inherits System.Data.DataSet

    Private tableNutrient As DataTable

    Private tableDaily_Values As DataTable

    Private tableFood_Group As DataTable

    Private tableFood As DataTable

    Private tableWeight As DataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsFood"
        Me.tableNutrient = MyBase.Tables.Add("Nutrient")
        With Me.tableNutrient.Columns
            ' dvNutrient sorts on Nutr_Code; FormMain reads the nutrients by their position in it.
            Me.tableNutrient.PrimaryKey = New DataColumn() {.Add("Nutr_Code", GetType(System.Int32))}
            .Add("Nutr_Num", GetType(System.Int32))
            .Add("Field", GetType(System.String))
            .Add("AvailableField", GetType(System.String))
            .Add("Abbrev", GetType(System.String))
            .Add("Unit", GetType(System.String))
            .Add("DailyValue", GetType(System.Single))
        End With
        Me.tableDaily_Values = MyBase.Tables.Add("Daily_Values")
        With Me.tableDaily_Values.Columns
            Me.tableDaily_Values.PrimaryKey = New DataColumn() {.Add("DV_Code", GetType(System.Int32))}
            .Add("Age", GetType(System.String))
        End With
        Me.tableFood_Group = MyBase.Tables.Add("Food_Group")
        With Me.tableFood_Group.Columns
            Me.tableFood_Group.PrimaryKey = New DataColumn() {.Add("FdGrp_Code", GetType(System.String))}
            .Add("Food_Group", GetType(System.String))
        End With
        Me.tableFood = MyBase.Tables.Add("Food")
        With Me.tableFood.Columns
            Me.tableFood.PrimaryKey = New DataColumn() {.Add("Food_Code", GetType(System.Int32))}
            .Add("FdGrp_Code", GetType(System.String))
            .Add("Food", GetType(System.String))
        End With
        Me.tableWeight = MyBase.Tables.Add("Weight")
        With Me.tableWeight.Columns
            Me.tableWeight.PrimaryKey = New DataColumn() {.Add("Food_Code", GetType(System.Int32)), .Add("Sequence", GetType(System.Int32))}
            .Add("Descript", GetType(System.String))
            .Add("Gm_Weight", GetType(System.Single))
        End With
    End Sub

    Public ReadOnly Property Nutrient() As DataTable
        Get
            Return Me.tableNutrient
        End Get
    End Property

    Public ReadOnly Property Daily_Values() As DataTable
        Get
            Return Me.tableDaily_Values
        End Get
    End Property

    Public ReadOnly Property Food_Group() As DataTable
        Get
            Return Me.tableFood_Group
        End Get
    End Property

    Public ReadOnly Property Food() As DataTable
        Get
            Return Me.tableFood
        End Get
    End Property

    Public ReadOnly Property Weight() As DataTable
        Get
            Return Me.tableWeight
        End Get
    End Property

End Class
