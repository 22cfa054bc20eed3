' Stand-in for System.Data.OleDb.OleDbCommand, which Mono does not implement: runs its SQL on the
' SQLite file of its OleDbConnection, binding the parameters by position to the ? marks as OleDb does.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Inherits DbCommand

        Private m_CommandText As String = ""

        Private m_CommandTimeout As Integer = 30

        Private m_Connection As OleDbConnection

        Private ReadOnly m_Parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            m_CommandText = cmdText
            m_Connection = connection
        End Sub

        Public Overrides Property CommandText() As String
            Get
                Return m_CommandText
            End Get
            Set(ByVal value As String)
                m_CommandText = value
            End Set
        End Property

        Public Overrides Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal value As Integer)
                m_CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType() As CommandType
            Get
                Return CommandType.Text
            End Get
            Set(ByVal value As CommandType)
                If value <> CommandType.Text Then Throw New NotSupportedException("Only SQL text commands are supported.")
            End Set
        End Property

        Public Overrides Property DesignTimeVisible() As Boolean = True

        Public Overrides Property UpdatedRowSource() As UpdateRowSource = UpdateRowSource.Both

        Protected Overrides Property DbConnection() As DbConnection
            Get
                Return m_Connection
            End Get
            Set(ByVal value As DbConnection)
                m_Connection = CType(value, OleDbConnection)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction() As DbTransaction
            Get
                Return Nothing
            End Get
            Set(ByVal value As DbTransaction)
                If value IsNot Nothing Then Throw New NotSupportedException("Transactions are not supported.")
            End Set
        End Property

        Public Overrides Sub Cancel()
            Throw New NotSupportedException("A command runs to its end.")
        End Sub

        Public Overrides Sub Prepare()
            Throw New NotSupportedException("Commands are not prepared.")
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return SqliteCommandFor().ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using command As SqliteCommand = SqliteCommandFor()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using command As SqliteCommand = SqliteCommandFor()
                Return command.ExecuteScalar()
            End Using
        End Function

        Private Function SqliteCommandFor() As SqliteCommand
            If m_Connection Is Nothing Then Throw New InvalidOperationException("The command has no connection.")
            Dim command As New SqliteCommand(m_CommandText, m_Connection.Sqlite)
            command.CommandTimeout = m_CommandTimeout
            ' Nameless SQLite parameters bind in order to the ? marks, as OleDb parameters do.
            For Each parameter As DbParameter In m_Parameters
                Dim bound As New SqliteParameter()
                bound.Value = parameter.Value
                command.Parameters.Add(bound)
            Next
            Return command
        End Function

    End Class

End Namespace
