' Stand-in for System.Data.OleDb.OleDbConnection, which Mono does not implement: the Jet connection
' string's Data Source names the database file, which is an SQLite file opened with Mono.Data.Sqlite.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits DbConnection

        Private m_ConnectionString As String = ""

        Private m_Sqlite As SqliteConnection

        Public Overrides Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        Public Overrides ReadOnly Property Database() As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return JetDataSource(m_ConnectionString)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                Return Sqlite.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                If m_Sqlite Is Nothing Then Return ConnectionState.Closed
                Return m_Sqlite.State
            End Get
        End Property

        ''' <summary>
        ''' The open SQLite connection the commands run on.
        ''' </summary>
        Friend ReadOnly Property Sqlite() As SqliteConnection
            Get
                If m_Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
                Return m_Sqlite
            End Get
        End Property

        Public Overrides Sub Open()
            If m_Sqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim connection As New SqliteConnection(SqliteConnectionString(m_ConnectionString))
            connection.Open()
            m_Sqlite = connection
            OnStateChange(New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
        End Sub

        Public Overrides Sub Close()
            If m_Sqlite Is Nothing Then Return
            m_Sqlite.Dispose()
            m_Sqlite = Nothing
            OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException("A Jet connection has one database.")
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Throw New NotSupportedException("Transactions are not supported.")
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        ''' <summary>
        ''' An SQLite connection string for the file a Jet connection string names; like Jet, opening
        ''' it fails when the file does not exist.
        ''' </summary>
        Friend Shared Function SqliteConnectionString(ByVal jetConnectionString As String) As String
            Dim builder As New SqliteConnectionStringBuilder()
            builder.DataSource = JetDataSource(jetConnectionString)
            builder.FailIfMissing = True
            Return builder.ConnectionString
        End Function

        ''' <summary>
        ''' The file named by Data Source. Jet names are Windows names: backslashes, and any letter
        ''' case, so an existing file whose name differs only in case is taken.
        ''' </summary>
        Friend Shared Function JetDataSource(ByVal jetConnectionString As String) As String
            Dim jet As New DbConnectionStringBuilder()
            jet.ConnectionString = jetConnectionString
            Dim fullName As String = Path.GetFullPath(CStr(jet("Data Source")).Replace("\"c, Path.DirectorySeparatorChar))
            Dim folder As String = Path.GetDirectoryName(fullName)
            If Directory.Exists(folder) Then
                Dim entries() As String = Directory.GetFiles(folder)
                For Each comparison As StringComparison In New StringComparison() {StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase}
                    For Each entry As String In entries
                        If String.Equals(Path.GetFileName(entry), Path.GetFileName(fullName), comparison) Then Return entry
                    Next
                Next
            End If
            Return fullName
        End Function

    End Class

End Namespace
