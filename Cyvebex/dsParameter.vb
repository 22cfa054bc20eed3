Option Strict Off
Option Explicit On

''' <summary>
''' The program's settings: general options, the last search and the mail settings with their
''' history (row 0 of each holds the settings), and the map between Meal-Master unit codes and the
''' program's unit names.
''' </summary>
Public Class dsParameter
    Inherits System.Data.DataSet

    Private tableParam_General As DataTable

    Private tableParam_Search As DataTable

    Private tableParam_MMUnit As Param_MMUnitDataTable

    Private tableParam_Mail As DataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "dsParameter"
        Me.tableParam_General = MyBase.Tables.Add("Param_General")
        With Me.tableParam_General.Columns
            .Add("SpellCheckOnSave", GetType(System.Boolean))
            .Add("DBCompactOnClose", GetType(System.Boolean))
            .Add("showToAddress", GetType(System.Int16))
        End With
        Me.tableParam_Search = MyBase.Tables.Add("Param_Search")
        With Me.tableParam_Search.Columns
            .Add("LastSearch", GetType(System.String))
            .Add("LookVal", GetType(System.String))
            .Add("MatchVal", GetType(System.String))
        End With
        Me.tableParam_MMUnit = New Param_MMUnitDataTable
        MyBase.Tables.Add(Me.tableParam_MMUnit)
        Me.tableParam_Mail = MyBase.Tables.Add("Param_Mail")
        With Me.tableParam_Mail.Columns
            Me.tableParam_Mail.PrimaryKey = New DataColumn() {.Add("LogNum", GetType(System.Int32))}
            .Add("FromAddress", GetType(System.String))
            .Add("MailServer", GetType(System.String))
            .Add("ToAddress", GetType(System.String))
            .Add("ToLog", GetType(System.String))
        End With
    End Sub

    Public ReadOnly Property Param_General() As DataTable
        Get
            Return Me.tableParam_General
        End Get
    End Property

    Public ReadOnly Property Param_Search() As DataTable
        Get
            Return Me.tableParam_Search
        End Get
    End Property

    Public ReadOnly Property Param_MMUnit() As Param_MMUnitDataTable
        Get
            Return Me.tableParam_MMUnit
        End Get
    End Property

    Public ReadOnly Property Param_Mail() As DataTable
        Get
            Return Me.tableParam_Mail
        End Get
    End Property

    ''' <summary>
    ''' Unit codes differ only in case ("t" teaspoon, "T" tablespoon), so the table has no key.
    ''' </summary>
    Public Class Param_MMUnitDataTable
        Inherits DataTable

        Private columnMMUnit As DataColumn

        Private columnNBUnit As DataColumn

        Private columnMMDescr As DataColumn

        Friend Sub New()
            MyBase.New("Param_MMUnit")
            Me.columnMMUnit = Me.Columns.Add("MMUnit", GetType(System.String))
            Me.columnNBUnit = Me.Columns.Add("NBUnit", GetType(System.String))
            Me.columnMMDescr = Me.Columns.Add("MMDescr", GetType(System.String))
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Param_MMUnitRow
            Get
                Return CType(Me.Rows(index), Param_MMUnitRow)
            End Get
        End Property

        Friend ReadOnly Property MMUnitColumn() As DataColumn
            Get
                Return Me.columnMMUnit
            End Get
        End Property

        Friend ReadOnly Property NBUnitColumn() As DataColumn
            Get
                Return Me.columnNBUnit
            End Get
        End Property

        Friend ReadOnly Property MMDescrColumn() As DataColumn
            Get
                Return Me.columnMMDescr
            End Get
        End Property

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New Param_MMUnitRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(Param_MMUnitRow)
        End Function

    End Class

    Public Class Param_MMUnitRow
        Inherits DataRow

        Private tableParam_MMUnit As Param_MMUnitDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableParam_MMUnit = CType(Me.Table, Param_MMUnitDataTable)
        End Sub

        Public ReadOnly Property MMUnit() As String
            Get
                Try
                    Return CType(Me(Me.tableParam_MMUnit.MMUnitColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
        End Property

        Public ReadOnly Property NBUnit() As String
            Get
                Try
                    Return CType(Me(Me.tableParam_MMUnit.NBUnitColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
        End Property

        Public ReadOnly Property MMDescr() As String
            Get
                Try
                    Return CType(Me(Me.tableParam_MMUnit.MMDescrColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value because it is DBNull.", e)
                End Try
            End Get
        End Property

    End Class

End Class
