' Stand-in for the Jet database engine: a Jet connection string's Data Source names a SQLite file here.
Imports System.IO
Imports Mono.Data.Sqlite

Friend Module JetFile
    ' The file named by "Data Source=", with Windows "\" separators turned into this system's.
    Function PathOf(ByVal connectionString As String) As String
        For Each part As String In connectionString.Split(";"c)
            Dim pair() As String = part.Split(New Char() {"="c}, 2)
            If pair.Length = 2 AndAlso pair(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                Return pair(1).Trim().Replace("\"c, Path.DirectorySeparatorChar)
            End If
        Next
        Throw New ArgumentException("No Data Source in the connection string.")
    End Function

    ' Opens an existing database file, with foreign keys enforced as Jet enforces its relations.
    Function Open(ByVal connectionString As String) As SqliteConnection
        Dim conn As New SqliteConnection("Data Source=" & PathOf(connectionString) & ";FailIfMissing=True")
        conn.Open()
        Run(conn, "PRAGMA foreign_keys = ON")
        Return conn
    End Function

    Sub Run(ByVal conn As SqliteConnection, ByVal sql As String)
        Using cmd As New SqliteCommand(sql, conn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Function Quote(ByVal name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function
End Module
