' Stand-in for JRO.JetEngine (Jet and Replication Objects, a COM library): compacts the SQLite file
' that the OleDb stand-in opens for a Jet connection string.
Imports System.Data.OleDb
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.JRO

    Public Class JetEngine

        ''' <summary>
        ''' Writes a compacted copy of the source database to the destination. As with Jet, it fails
        ''' when the source is missing or not a database, or when the destination exists.
        ''' </summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim destination As String = OleDbConnection.JetDataSource(Destconnection)
            If File.Exists(destination) Then Throw New IOException("The database " & destination & " already exists.")
            Try
                Using source As New SqliteConnection(OleDbConnection.SqliteConnectionString(SourceConnection))
                    source.Open()
                    Using command As New SqliteCommand("VACUUM INTO ?", source)
                        command.Parameters.Add(New SqliteParameter(DbType.String, CObj(destination)))
                        command.ExecuteNonQuery()
                    End Using
                End Using
            Catch
                If File.Exists(destination) Then File.Delete(destination)
                Throw
            End Try
        End Sub

    End Class

End Namespace
