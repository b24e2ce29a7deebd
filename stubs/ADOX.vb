' Stand-in for the ADOX COM interop types (Mono has no COM): a catalog that makes and alters the SQLite file behind a Jet connection string.
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADOX
    Public Enum DataTypeEnum
        adInteger
        adDouble
        adCurrency
        adVarWChar
        adLongVarWChar
        adLongVarBinary
    End Enum

    Public Enum KeyTypeEnum
        adKeyPrimary
        adKeyForeign
    End Enum

    Public Class Catalog
        Public Property ActiveConnection As ADODB.Connection

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(ActiveConnection.Sqlite)
            End Get
        End Property

        ' Makes an empty database file; like Jet, refuses a file that exists or can't be made.
        Public Sub Create(ByVal connectionString As String)
            Dim file As String = JetFile.PathOf(connectionString)
            If IO.File.Exists(file) Then Throw New COMException("Database already exists: " & file)
            Try
                ' Only the file is made here. ADOX's Create also leaves ActiveConnection open on
                ' the new database, while this stub leaves it as it was, so it must be set before
                ' Tables is read.
                SqliteConnection.CreateFile(file)
            Catch ex As Exception
                Throw New COMException(ex.Message)
            End Try
        End Sub
    End Class

    Public Class CatalogClass
        Inherits Catalog
    End Class

    Public Class Tables
        Implements IEnumerable

        Private ReadOnly conn As SqliteConnection

        Friend Sub New(ByVal conn As SqliteConnection)
            Me.conn = conn
        End Sub

        ''' <summary>
        ''' Each Table listed here carries only its Name, where ADOX also fills in its columns, keys
        ''' and type.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Table)
            Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table'", conn)
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        list.Add(New Table With {.Name = reader.GetString(0)})
                    End While
                End Using
            End Using
            Return list.GetEnumerator()
        End Function

        Public Sub Delete(ByVal name As String)
            JetFile.Run(conn, "DROP TABLE " & JetFile.Quote(name))
        End Sub

        ' The table reaches the file here, with its columns, primary key and foreign keys.
        Public Sub Append(ByVal table As Table)
            Dim parts As New List(Of String)
            For Each col As Column In table.Columns
                parts.Add(JetFile.Quote(col.Name) & " " & col.SqlType())
            Next
            For Each k As Key In table.Keys
                ' Jet keeps one relationship of a name in a database.
                If k.Type = KeyTypeEnum.adKeyForeign AndAlso RelationExists(k.Name) Then Throw New COMException("Relationship '" & k.Name & "' already exists.")
                parts.Add(k.Constraint())
            Next
            JetFile.Run(conn, "CREATE TABLE " & JetFile.Quote(table.Name) & " (" & String.Join(", ", parts) & ")")
        End Sub

        Private Function RelationExists(ByVal name As String) As Boolean
            Using cmd As New SqliteCommand("SELECT count(*) FROM sqlite_master WHERE sql LIKE ?", conn)
                cmd.Parameters.Add(New SqliteParameter With {.Value = "%CONSTRAINT " & JetFile.Quote(name) & " FOREIGN KEY%"})
                Return CLng(cmd.ExecuteScalar()) > 0
            End Using
        End Function
    End Class

    Public Class Table
        Public Property Name As String
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property Keys As New Keys
    End Class

    Public Class Column
        Public Property Name As String
        Public Property RelatedColumn As String
        Friend Type As DataTypeEnum
        Friend DefinedSize As Integer

        Friend Function SqlType() As String
            Select Case Type
                Case DataTypeEnum.adInteger : Return "INTEGER"
                Case DataTypeEnum.adDouble : Return "DOUBLE"
                Case DataTypeEnum.adCurrency : Return "CURRENCY"
                Case DataTypeEnum.adVarWChar : Return "VARCHAR(" & DefinedSize & ")"
                Case DataTypeEnum.adLongVarBinary : Return "BLOB"
                Case Else : Return "TEXT"
            End Select
        End Function
    End Class

    Public Class Columns
        Implements IEnumerable(Of Column)

        Private ReadOnly list As New List(Of Column)

        Public Sub Append(ByVal name As String, Optional ByVal type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal definedSize As Integer = 0)
            list.Add(New Column With {.Name = name, .Type = type, .DefinedSize = definedSize})
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Column
            Get
                ' A name not in the list throws InvalidOperationException from First, where ADOX
                ' raises a COM error.
                Return list.First(Function(c) c.Name = name)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Column) Implements IEnumerable(Of Column).GetEnumerator
            Return list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Key
        Public Property Name As String
        Public Property Type As KeyTypeEnum
        Public Property RelatedTable As String
        Public ReadOnly Property Columns As New Columns

        Friend Function Constraint() As String
            Dim own As String = String.Join(", ", Columns.Select(Function(c) JetFile.Quote(c.Name)))
            If Type = KeyTypeEnum.adKeyPrimary Then Return "PRIMARY KEY (" & own & ")"
            Dim related As String = String.Join(", ", Columns.Select(Function(c) JetFile.Quote(c.RelatedColumn)))
            Return "CONSTRAINT " & JetFile.Quote(Name) & " FOREIGN KEY (" & own & ") REFERENCES " & JetFile.Quote(RelatedTable) & " (" & related & ")"
        End Function
    End Class

    Public Class Keys
        Implements IEnumerable

        Private ReadOnly list As New List(Of Key)

        Public Sub Append(ByVal key As Key)
            list.Add(key)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' An empty class, with none of the members of the ADOX Index.
    ''' </summary>
    Public Class Index
    End Class
End Namespace
