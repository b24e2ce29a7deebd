Imports System.Windows.Forms
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a folder of their own as TEMP, the files that the print program writes,
''' the rows of the database built, and the titles of the message boxes shown.
''' </summary>
Friend Module Helpers
    Private ReadOnly titles As New List(Of String)
    Private watcher As Threading.Thread

    ''' <summary>
    ''' A new folder, made TEMP so that clsFile.MDBPath points into it.
    ''' </summary>
    Function NewTemp() As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "sifdb-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("TEMP", dir)
        Return dir
    End Function

    Function WriteLines(ByVal dir As String, ByVal name As String, ByVal ParamArray lines() As String) As String
        Dim path As String = IO.Path.Combine(dir, name)
        IO.File.WriteAllLines(path, lines)
        Return path
    End Function

    Function Sample(ByVal name As String) As String()
        Return IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name))
    End Function

    ''' <summary>
    ''' The print program's part: writes the ini naming dir\job.sif, then builds the database.
    ''' </summary>
    Function Build(ByVal dir As String, ByVal sif() As String, ByVal cif() As String) As Boolean
        Dim sifPath As String = WriteLines(dir, "job.sif", sif)
        If cif IsNot Nothing Then WriteLines(dir, "job.cif", cif)
        Dim ini As String = WriteLines(dir, "print.ini", "[Printer]", "ActiveDocument=" & dir & "\job.sif",
                                       "[User Preferences]", "Company Name=O'Brien Office Interiors")
        Return New clsMain().CreateSifDatabase(ini, sifPath)
    End Function

    ''' <summary>
    ''' Reads a spec file as CreateSifDatabase does, with the ini and the names it sets first.
    ''' </summary>
    Function LoadSif(ByVal ParamArray lines() As String) As clsSifFile
        Dim dir As String = NewTemp()
        Dim path As String = WriteLines(dir, "job.sif", lines)
        cIniFile = New clsIniFile(WriteLines(dir, "print.ini", "[User Preferences]", "Company Name=Acme"))
        strActiveSifPath = path
        strSifName = "job.sif"
        Return New clsSifFile(path)
    End Function

    ''' <summary>
    ''' Reads an order file as CreateSifDatabase does, after the spec file.
    ''' </summary>
    Function LoadCif(ByVal ParamArray lines() As String) As clsCifFile
        cSif = LoadSif(Sample("sample.sif"))
        Return New clsCifFile(WriteLines(NewTemp(), "job.cif", lines))
    End Function

    Function DbFile() As String
        Return New clsFile().MDBPath().Replace("\"c, "/"c)
    End Function

    ''' <summary>
    ''' The rows of a query on the database built, each value as text ("" for NULL).
    ''' </summary>
    Function Rows(ByVal sql As String) As List(Of String())
        Dim result As New List(Of String())
        Using conn As New SqliteConnection("Data Source=" & DbFile() & ";FailIfMissing=True")
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn), reader As SqliteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As String
                    For i As Integer = 0 To reader.FieldCount - 1
                        row(i) = Convert.ToString(reader.GetValue(i), Globalization.CultureInfo.InvariantCulture)
                    Next
                    result.Add(row)
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' How many of this process's open files are the file at path (read from /proc).
    ''' </summary>
    Function OpenHandles(ByVal path As String) As Integer
        Dim find As New ProcessStartInfo("find", "/proc/" & Process.GetCurrentProcess().Id & "/fd -lname " & path) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(find)
            Return p.StandardOutput.ReadToEnd().Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Length
        End Using
    End Function

    Function Cell(ByVal sql As String) As String
        Return Rows(sql)(0)(0)
    End Function

    ''' <summary>
    ''' Runs action; each message box it opens is closed from another thread, and its title kept.
    ''' </summary>
    Function TitlesOf(ByVal action As Action) As List(Of String)
        SyncLock titles
            titles.Clear()
            If watcher Is Nothing Then
                watcher = New Threading.Thread(AddressOf CloseBoxes) With {.IsBackground = True}
                watcher.Start()
            End If
        End SyncLock
        action()
        SyncLock titles
            Return New List(Of String)(titles)
        End SyncLock
    End Function

    Private Sub CloseBoxes()
        Dim closing As New HashSet(Of Form)
        Do
            Try
                For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If box.IsHandleCreated AndAlso closing.Add(box) Then
                        SyncLock titles
                            titles.Add(box.Text)
                        End SyncLock
                        box.BeginInvoke(New Action(AddressOf box.Close))
                    End If
                Next
            Catch ex As InvalidOperationException
            End Try
            Threading.Thread.Sleep(50)
        Loop
    End Sub
End Module
