' Stand-in for the ADODB COM interop types (Mono has no COM): a connection to the SQLite file behind a Jet connection string.
Imports Mono.Data.Sqlite

Namespace ADODB
    Public Class Connection
        Friend Sqlite As SqliteConnection

        Public Sub Open(ByVal connectionString As String)
            Sqlite = JetFile.Open(connectionString)
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
            Sqlite = Nothing
        End Sub
    End Class
End Namespace
