' Stand-in for System.Data.OleDb.OleDbDataAdapter, which Mono does not implement: the framework's
' DbDataAdapter fills and updates through its OleDbCommands, after its TableMappings.
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

    End Class

End Namespace
