' Stand-in for the Jet OLE DB provider behind System.Data.OleDb (Mono's throws "not implemented"): commands run on the SQLite file.
Imports Mono.Data.Sqlite

Namespace OleDb
    Public Enum OleDbType
        Binary
    End Enum

    Public Class OleDbConnection
        Private ReadOnly connectionString As String
        Friend ReadOnly Jet As New ADODB.Connection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.connectionString = connectionString
        End Sub

        Public Sub Open()
            Jet.Open(connectionString)
        End Sub

        Public Sub Close()
            Jet.Close()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Implements IEnumerable

        Private ReadOnly list As New List(Of OleDbParameter)

        ' The name plays no part: OleDb binds each "?" by position.
        Public Function AddWithValue(ByVal name As String, ByVal value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.Value = value}
            list.Add(p)
            Return p
        End Function

        ''' <summary>
        ''' Type and size are dropped here: the parameter starts as Nothing and its value reaches
        ''' SQLite untyped, unlike OleDb, which sends it as the given type.
        ''' </summary>
        Public Function Add(ByVal name As String, ByVal type As OleDbType, ByVal size As Integer) As OleDbParameter
            Return AddWithValue(name, Nothing)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class OleDbCommand
        Private ReadOnly sql As String
        Private ReadOnly connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Me.sql = sql
            Me.connection = connection
        End Sub

        ' SQLite binds unnamed parameters to its "?" placeholders in order, as OleDb does.
        Public Function ExecuteNonQuery() As Integer
            Using cmd As New SqliteCommand(sql, connection.Jet.Sqlite)
                For Each p As OleDbParameter In Parameters
                    cmd.Parameters.Add(New SqliteParameter With {.Value = p.Value})
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class
End Namespace
