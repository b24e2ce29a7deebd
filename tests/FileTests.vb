''' <summary>
''' Job 4: the path helpers of clsFile over clsIniFile.
''' </summary>
Public Class FileTests
    Private ReadOnly dir As String = NewTemp()

    <Fact>
    Public Sub PathsComeFromTheIniAndTemp()
        ' The key still matches with spaces around '=', and its value is trimmed.
        cIniFile = New clsIniFile(WriteLines(dir, "print.ini", "[Printer]", "ActiveDocument = C:\Specs\job.sif", "TempPrintDocument=C:\Temp\print.sif"))
        Dim f As New clsFile
        Dim old As String = WriteLines(dir, "SpecPrint.mdb", "old")

        Assert.Equal({"C:\Specs\job.sif", "C:\Temp\print.sif"}, {f.ActiveSifPath(), f.TempSifPath()})
        ' Only the last extension is dropped.
        Assert.Equal({"job", "a.b"}, {f.FileName("job.sif"), f.FileName("a.b.sif")})
        ' MDBPath joins TEMP and the name with a backslash, and the name is SpecPrint.mdb by
        ' default.
        Assert.Equal({dir & "\SpecPrint.mdb", dir & "\other.mdb"}, {f.MDBPath(), f.MDBPath("other.mdb")})
        ' FileDelete removes an existing file and answers True.
        Assert.True(f.FileDelete(old))
        Assert.False(IO.File.Exists(old))
    End Sub

    <Fact>
    Public Sub NamesWithoutDotAndMissingFilesAreAnsweredPlainly()
        Dim f As New clsFile

        ' A name with no dot comes back whole, an empty one gives Nothing, and deleting a missing
        ' file still answers True.
        Assert.Equal("job", f.FileName("job"))
        Assert.Null(f.FileName(""))
        Assert.True(f.FileDelete(IO.Path.Combine(dir, "missing.mdb")))
    End Sub

    <Fact>
    Public Sub AbsentFileSectionOrKeyGivesTheDefault()
        Dim ini As String = WriteLines(dir, "print.ini", "[Printer]", "ActiveDocument=job.sif", "[Other]", "Name=x")

        Assert.Equal("none", New clsIniFile(IO.Path.Combine(dir, "missing.ini")).GetString("Printer", "ActiveDocument", "none"))
        ' A missing section gives the default, and so does a key that lies only in another
        ' section.
        Assert.Equal("none", New clsIniFile(ini).GetString("Missing", "ActiveDocument", "none"))
        Assert.Equal("none", New clsIniFile(ini).GetString("Printer", "Name", "none"))
    End Sub
End Class
