' Does the print program's part: builds the print database from an ini file and a spec file.
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim bDone As Boolean = New SifDataBase.clsMain().CreateSifDatabase(args(0), args(1))
        Console.WriteLine("CreateSifDatabase: " & bDone)
        Console.WriteLine("Database: " & New SifDataBase.clsFile().MDBPath())
        Return If(bDone, 0, 1)
    End Function
End Module
