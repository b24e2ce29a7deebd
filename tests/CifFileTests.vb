''' <summary>
''' Job 3: New clsCifFile(path), read after the spec file as CreateSifDatabase reads it.
''' </summary>
Public Class CifFileTests
    <Fact>
    Public Sub SampleOrderReadsValuesSalesmenDealersAndCharges()
        ' LoadCif loads sample.sif into cSif first, because reading the order file writes its
        ' charge total into cSif.SifTotal.
        Dim cif As clsCifFile = LoadCif(Sample("sample.cif"))
        Dim v As clsCifFile.CIFInfo = cif.cifValue

        Assert.Equal({"PO-4471", "Pat O’Neil", "Acme Corp", "Acme Warehouse", "Dan Moss"}, {v.CIF_CO, v.CIF_AB, v.CIF_D1, v.CIF_P1, v.CIF_P9})
        Assert.Equal({"Ann Lee", "Bob Ruiz"}, v.CIF_KX)
        Assert.Equal({"D-201", "D-202"}, v.CIF_VX)
        ' With two salesmen and two dealers these counts read 1, while two charges give
        ' AddChargeCnt 2.
        Assert.Equal({1, 1, 2}, {cif.SalesManCnt, cif.DealerCnt, cif.AddChargeCnt})
        Assert.Equal({"$125.00" & vbCrLf & "$80.00", "Delivery" & vbCrLf & "Installation"}, {v.CIF_AX_X, v.CIF_AXN_X})
        Assert.Equal("205", cSif.SifTotal.Sif_TotalAdd)
    End Sub

    <Fact>
    Public Sub OnlyLinesAfterAnUpperCaseMarkerAreRead()
        ' Lines before the '[CIF V4]' marker are skipped. A lowercase marker starts nothing, so
        ' even the charge total stays Nothing.
        Dim v As clsCifFile.CIFInfo = LoadCif("CO=before", "[CIF V4]", "OT=after").cifValue
        Assert.Equal({Nothing, "after"}, {v.CIF_CO, v.CIF_OT})

        v = LoadCif("[cif v4]", "CO=PO-1", "A1=5").cifValue
        Assert.Null(v.CIF_CO)
        Assert.Null(cSif.SifTotal.Sif_TotalAdd)
    End Sub

    <Fact>
    Public Sub CodesMatchInAnyCaseAndPairsStayAligned()
        ' Codes match in any case and a code with no number is ignored. K0 and K5 fill slots 0 and
        ' 1, each beside its matching L entry.
        Dim cif As clsCifFile = LoadCif("[CIF V4]", "co=po-1", "k0=Ann", "l0=S-1", "K=ignored", "K5=Bob", "L5=S-2", "u1=Dee", "v1=V-1")
        Dim v As clsCifFile.CIFInfo = cif.cifValue

        Assert.Equal("po-1", v.CIF_CO)
        Assert.Equal({"Ann", "Bob"}, v.CIF_KX)
        Assert.Equal({"S-1", "S-2"}, v.CIF_LX)
        Assert.Equal({"Ann" & vbCrLf & "Bob", "S-1" & vbCrLf & "S-2"}, {v.CIF_KX_X, v.CIF_LX_X})
        Assert.Equal({"Dee", "V-1"}, {v.CIF_UX(0), v.CIF_VX(0)})
        ' A single dealer gives DealerCnt 0, where the sample's two gave 1.
        Assert.Equal(0, cif.DealerCnt)
    End Sub

    <Fact>
    Public Sub AddressLinesAreJoinedAndDatesRewritten()
        ' D2 to D4 and P2 to P3 are joined with CRLF, and eight-digit yyyyMMdd values become
        ' MM-dd-yyyy.
        Dim v As clsCifFile.CIFInfo = LoadCif("[CIF V4]", "D2=1 Main", "D3=Suite 2", "D4=Attn: AP", "P2=9 Dock", "P3=Bay 4", "RD=20270115", "RI=20270218").cifValue

        Assert.Equal({"1 Main", "Suite 2", "Attn: AP"}, v.CIF_DX)
        Assert.Equal("1 Main" & vbCrLf & "Suite 2" & vbCrLf & "Attn: AP", v.CIF_D234)
        Assert.Equal("9 Dock" & vbCrLf & "Bay 4", v.CIF_P234)
        Assert.Equal({"01-15-2027", "02-18-2027"}, {v.CIF_RD, v.CIF_RI})
    End Sub

    <Fact>
    Public Sub ChargesAreTotalledAndListedWithoutZeroAmounts()
        Dim v As clsCifFile.CIFInfo = Nothing

        ' A zero charge is left out of both lists, and the total is 7.5 + 12.50 = 20. Amounts keep
        ' their written text after '$', and A3's missing description leaves a trailing CRLF.
        Assert.Empty(TitlesOf(Sub() v = LoadCif("[CIF V4]", "A1=0.00", "A1N=Free", "A2=7.5", "A2N=Stairs", "A3=12.50").cifValue))
        Assert.Equal("20", cSif.SifTotal.Sif_TotalAdd)
        Assert.Equal("$7.5" & vbCrLf & "$12.50", v.CIF_AX_X)
        Assert.Equal("Stairs" & vbCrLf, v.CIF_AXN_X)

        ' A charge number left out is no charge.
        Assert.Empty(TitlesOf(Sub() v = LoadCif("[CIF V4]", "A1=5", "A1N=Freight", "A3=7", "A3N=Crating").cifValue))
        ' 5 + 7 = 12, and no gap is left in the lists where A2 is missing.
        Assert.Equal("12", cSif.SifTotal.Sif_TotalAdd)
        Assert.Equal({"$5" & vbCrLf & "$7", "Freight" & vbCrLf & "Crating"}, {v.CIF_AX_X, v.CIF_AXN_X})
    End Sub

    <Fact>
    Public Sub CommentsAppendAndAnEmptyLineClearsThem()
        Dim v As clsCifFile.CIFInfo = LoadCif("[CIF V4]", "TN=one", "TN=", "TN=two", "TN=three", "SN=", "SN=dock").cifValue

        ' An empty TN clears what came before, and each later value is appended with a trailing
        ' space. An empty SN followed by SN=dock leaves ' dock ', with a space on each side.
        Assert.Equal("two three ", v.CIF_TN)
        Assert.Equal(" dock ", v.CIF_SN)
    End Sub

    <Fact>
    Public Sub AnEmptyFileGivesTodaysDate()
        Dim v As clsCifFile.CIFInfo = LoadCif().cifValue

        ' With no RD or RI line, both fall back to today's date in the current culture's short
        ' format.
        Assert.Equal({Date.Today.ToString("d"), Date.Today.ToString("d")}, {v.CIF_RD, v.CIF_RI})
        Assert.Null(v.CIF_CO)
    End Sub
End Class
