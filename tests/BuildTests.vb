''' <summary>
''' Job 1: clsMain.CreateSifDatabase, and job 5: the table builders it does not call, run on the
''' database it made.
''' </summary>
Public Class BuildTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets a fresh folder as TEMP, and
    ''' DbFile points at a database of its own.
    ''' </summary>
    Private ReadOnly dir As String = NewTemp()

    <Fact>
    Public Sub SampleDataFillsAllTwelveTables()
        Assert.True(Build(dir, Sample("sample.sif"), Sample("sample.cif")))

        ' Build writes ActiveDocument with a backslash, so File_Path keeps that form and SIF_Name
        ' is the bare file name. The ini's company name comes back with its quote turned into a
        ' typographic apostrophe.
        Assert.Equal({"1", "job", "Reception Area", "O’Brien Office Interiors", dir & "\job.sif"},
                     Rows("SELECT SIF_ID, SIF_Name, File_Title, Company_Name, File_Path FROM SifHead")(0))
        ' The columns are joined with '|' so that each row compares as one string, ordered by that
        ' string.
        Assert.Equal({"1|1001|DESK-72|2000|1200|True", "2|1002|CHAIR-TASK|2000|1300|False"},
                     Rows("SELECT Line_Number || '|' || Record_Number || '|' || Part_Number || '|' || Extended_List_Price || '|' || Extended_Sell_Price || '|' || Taxable FROM SifElement ORDER BY 1").Select(Function(r) r(0)))
        ' The codes of one element share a single SifMaster cell, one code per CRLF-separated
        ' line.
        Assert.Equal("FIN-W" & vbCrLf & "PUL-B", Cell("SELECT Option_Code FROM SifMaster WHERE Record_Number = '1001'"))
        ' ifnull turns a missing code or group into empty text, so each link's last row, which has
        ' neither, reads as the link number followed by '||'.
        Assert.Equal({"1|FIN-W|Finish", "1|PUL-B|Hardware", "1||", "2|ARM-A|", "2|FIN-W|", "2||"},
                     Rows("SELECT Link_ID || '|' || ifnull(Option_Code, '') || '|' || ifnull(Option_Group, '') FROM SifOption ORDER BY ID").Select(Function(r) r(0)))
        Assert.Equal("NOTE1", Cell("SELECT Option_Note FROM SifNote WHERE ID = 3"))
        Assert.Equal("ARM-A, FIN-W", Cell("SELECT Option_Code FROM SifLongOption WHERE Link_ID = 2"))
        Assert.Equal("Customer’s own fabric", Cell("SELECT Option_Note_Description FROM SifLongNote WHERE Link_ID = 2"))
        ' The order file's date comes out as MM-dd-yyyy, and the ship address lines are joined
        ' with CRLF.
        Assert.Equal({"PO-4471", "01-15-2027", "9 Dock Rd" & vbCrLf & "Bay 4" & vbCrLf & "Rear entrance"},
                     Rows("SELECT PO_Number, Ship_Date, Ship_Address FROM Cif")(0))
        ' Each charge is prefixed with '$', and the charges and their descriptions are kept as
        ' CRLF-joined lists in one row.
        Assert.Equal({"$125.00" & vbCrLf & "$80.00", "Delivery" & vbCrLf & "Installation", "Springfield, IL 62701"},
                     Rows("SELECT Additional_Charges, Add_Charge_Description, Sold_City_State_Zip FROM CifMaster")(0))
        Assert.Equal({"Ann Lee|S-101", "Bob Ruiz|S-102"}, Rows("SELECT Sales_Name || '|' || Sales_Number FROM CifSalesMan ORDER BY ID").Select(Function(r) r(0)))
        Assert.Equal({"Dealer One|D-201", "Dealer Two|D-202"}, Rows("SELECT Service_Name || '|' || Service_Number FROM CifDealer ORDER BY ID").Select(Function(r) r(0)))
        ' Total_Sell_Order_Price is the sell total plus the additional charges: 2500 + 205 = 2705.
        Assert.Equal({"4000.00", "2500.00", "24", "205", "2705", "2105", "ARM-A" & vbCrLf & "FIN-W" & vbCrLf & "PUL-B"},
                     Rows("SELECT Total_List_Price, Total_Sell_Price, Total_Margin_Percent, Total_Additional_Charges, Total_Sell_Order_Price, Total_Purchase_Order_Price, Total_Options FROM SifTotal")(0))
    End Sub

    <Fact>
    Public Sub ASecondBuildStartsFromAnEmptyDatabase()
        Assert.True(Build(dir, Sample("sample.sif"), Sample("sample.cif")))
        Assert.True(Build(dir, Sample("sample.sif"), Sample("sample.cif")))

        ' Two element rows rather than four, and 205 rather than 410, show that the second build
        ' replaces the first database and does not carry the charge total over.
        Assert.Equal("2", Cell("SELECT count(*) FROM SifElement"))
        Assert.Equal("205", Cell("SELECT Total_Additional_Charges FROM SifTotal"))
    End Sub

    <Fact>
    Public Sub AnActiveDocumentWithoutBackslashFindsTheOrderFileBesideIt()
        Dim sifPath As String = WriteLines(dir, "job.sif", Sample("sample.sif"))
        WriteLines(dir, "job.cif", Sample("sample.cif"))
        Dim ini As String = WriteLines(dir, "print.ini", "[Printer]", "ActiveDocument=" & sifPath)

        ' ActiveDocument is a path with this system's separators here. SIF_Name keeps the folder
        ' and drops only the extension, yet the order file beside the spec file is still read.
        Assert.True(New clsMain().CreateSifDatabase(ini, sifPath))
        Assert.Equal(IO.Path.Combine(dir, "job"), Cell("SELECT SIF_Name FROM SifHead"))
        Assert.Equal("PO-4471", Cell("SELECT PO_Number FROM Cif"))
    End Sub

    <Fact>
    Public Sub AMissingOrEmptySpecFileAnswersFalseAfterItsMessage()
        Dim answer As Boolean = True
        Dim ini As String = WriteLines(dir, "print.ini", "[Printer]", "ActiveDocument=" & dir & "\job.sif")

        ' No job.sif is written, so the build shows one message box with this title, answers False
        ' and leaves no database file.
        Assert.Equal({"Create sif database failed"}, TitlesOf(Sub() answer = New clsMain().CreateSifDatabase(ini, IO.Path.Combine(dir, "job.sif"))))
        Assert.False(answer)
        Assert.False(IO.File.Exists(DbFile()))

        answer = True
        ' An empty spec file with no order file fails the same way.
        Assert.Equal({"Create sif database failed"}, TitlesOf(Sub() answer = Build(dir, {}, Nothing)))
        Assert.False(answer)
        Assert.False(IO.File.Exists(DbFile()))
    End Sub

    <Fact>
    Public Sub AFailingStepAnswersFalseAndLeavesNoDatabase()
        Dim answer As Boolean = True
        ' The two elements repeat one RN value. The build stops at the element insert with this
        ' title, answers False and leaves no database file behind.
        Dim sif() As String = {"PN=A", "RN=7", "QT=1", "PN=B", "RN=7", "QT=1"}

        Assert.Equal({"Insert value into Sif Elements error"}, TitlesOf(Sub() answer = Build(dir, sif, Sample("sample.cif"))))
        Assert.False(answer)
        Assert.False(IO.File.Exists(DbFile()))
    End Sub

    <Fact>
    Public Sub TheTotalsInsertClosesTheDatabase()
        Assert.True(Build(dir, Sample("sample.sif"), Sample("sample.cif")))

        ' The totals row is there already, so a second one breaks the key.
        Assert.ThrowsAny(Of Exception)(Function() New clsCreateSifDataSet().InsertValueIntoSifTotalTable(strSifTotalTable))
        ' No handle to the database file stays open in this process, although the insert threw.
        Assert.Equal(0, OpenHandles(DbFile()))
    End Sub

    <Fact>
    Public Sub CatalogTableIsKeyedOnManufacturerCodeAndLinkedToTheHead()
        Assert.True(Build(dir, Sample("sample.sif"), Sample("sample.cif")))

        Assert.True(New clsCreateSifDataSet().CreateSifCatalogTable("SifCatalog"))
        Assert.Equal({"Link_ID|0", "Manufacturer_Code|1"}, Rows("SELECT name || '|' || pk FROM pragma_table_info('SifCatalog')").Select(Function(r) r(0)))
        ' The first foreign key links Link_ID to SifHead's SIF_ID.
        Assert.Equal({"SifHead", "Link_ID", "SIF_ID"}, Rows("SELECT ""table"", ""from"", ""to"" FROM pragma_foreign_key_list('SifCatalog')")(0))
    End Sub

    <Fact>
    Public Sub AddChargeRowsHoldOneChargeEach()
        Assert.True(Build(dir, Sample("sample.sif"), Sample("sample.cif")))
        Dim cCreate As New clsCreateSifDataSet

        Assert.True(cCreate.CreateCifAddChargeTable("CifAddCharge"))
        Assert.True(cCreate.InsertValueIntoCifAddChargeTable("CifAddCharge"))
        ' The two CRLF-joined charges of CifMaster become two rows holding one charge each, both
        ' with Link_ID 1.
        Assert.Equal({"1|1|$125.00|Delivery", "2|1|$80.00|Installation"},
                     Rows("SELECT ID || '|' || Link_ID || '|' || Additional_Charges || '|' || Add_Charge_Description FROM CifAddCharge ORDER BY ID").Select(Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub InsertImageStoresThePictureBytesAndAnswersTrue()
        Dim picture As String = IO.Path.Combine(dir, "desk.png")
        Dim bytes() As Byte = {137, 80, 78, 71, 0, 1, 2, 255}
        IO.File.WriteAllBytes(picture, bytes)
        ' The IM line of the spec file names the picture file.
        Assert.True(Build(dir, {"PN=DESK", "RN=1", "QT=1", "IM=" & picture}, Sample("sample.cif")))

        Assert.True(New clsCreateSifDataSet().insertImage(strSIFMasterTable))
        ' The picture file must be closed again once insertImage has read it.
        Assert.Equal(0, OpenHandles(picture))
        ' A direct connection reads the blob as bytes, where Rows would turn it into text.
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & DbFile())
            conn.Open()
            Dim stored = New Mono.Data.Sqlite.SqliteCommand("SELECT Pictures FROM SifMaster WHERE Record_Number IS NULL", conn).ExecuteScalar()
            Assert.Equal(bytes, CType(stored, Byte()))
        End Using
    End Sub

    <Fact>
    Public Sub CopiedElementRowsEqualTheElementTable()
        Assert.True(Build(dir, Sample("sample.sif"), Sample("sample.cif")))
        ' A second table made by CreateSifElementTable would repeat its relationship's name.
        Rows("CREATE TABLE SifElementCopy AS SELECT * FROM SifElement WHERE 0")

        ' The copy is filled from the built data, and every column of every row must equal
        ' SifElement's.
        Assert.True(New clsCreateSifDataSet().Copy_InsertValueIntoSIFElementTable("SifElementCopy"))
        Dim copied = Rows("SELECT * FROM SifElementCopy ORDER BY Line_Number")
        Assert.Equal(2, copied.Count)
        Assert.Equal(Rows("SELECT * FROM SifElement ORDER BY Line_Number"), copied)
    End Sub
End Class
