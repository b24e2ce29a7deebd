Imports System.Drawing
Imports System.Drawing.Imaging

''' <summary>
''' Job 2: New clsSifFile(path), and job 6: clsSifFile.ConvertImage.
''' </summary>
Public Class SifFileTests
    ''' <summary>
    ''' The bundled sample holds two items, but SifRecords reads 1; in each test here SifRecords is
    ''' one less than the number of SifValue entries.
    ''' </summary>
    <Fact>
    Public Sub SampleSpecReadsItemsOptionsHeaderAndTotals()
        Dim sif As clsSifFile = LoadSif(Sample("sample.sif"))

        Assert.Equal(1, sif.SifRecords)
        Assert.Equal({"DESK-72", "CHAIR-TASK"}, sif.SifValue.Select(Function(v) v.SIF_PN))
        ' The option array has a third slot left Nothing, so its length can exceed the number of
        ' options read.
        Assert.Equal({"FIN-W", "PUL-B", Nothing}, sif.SifValue(0).SIF_ON)
        Assert.Equal("Deliver before noon", sif.SifValue(0).SIF_AD(2))
        Assert.Equal("Customer’s own fabric", sif.SifValue(1).SIF_AD_H)
        Assert.Equal({"job", "Reception Area", "12/15/2026", "Acme"},
                     {sif.SifHeader.SIF_SF, sif.SifHeader.SIF_ST, sif.SifHeader.SIF_DT, sif.SifHeader.SIF_CNM})
        Assert.Equal({"4000.00", "2500.00", "1900.00", "380", "108"},
                     {sif.SifTotal.SIF_TotalTL, sif.SifTotal.SIF_TotalTS, sif.SifTotal.SIF_TotalTP, sif.SifTotal.SIF_TotalWT, sif.SifTotal.SIF_TotalVO})
    End Sub

    <Fact>
    Public Sub SubtotalLinesMakeNoItemAndPartNumbersAreUpperCased()
        ' The mid-file PN=SUBTOTAL makes no item and drops its QT=9 and PD=dropped, so A1 keeps QT
        ' 2 and no PD; the trailing lowercase one still comes back upper-cased as item 3.
        Dim sif As clsSifFile = LoadSif("PN=a1", "QT=2", "PN=SUBTOTAL", "QT=9", "PD=dropped", "PN=b2", "QT=3", "PN=subtotal")

        Assert.Equal(2, sif.SifRecords)
        Assert.Equal(1, sif.sifSubTotalCount)
        Assert.Equal({"A1", "B2", "SUBTOTAL"}, sif.SifValue.Select(Function(v) v.SIF_PN))
        Assert.Equal({1, 2, 3}, sif.SifValue.Select(Function(v) v.SIF_Item))
        Assert.Equal({"2", "3"}, {sif.SifValue(0).SIF_QT, sif.SifValue(1).SIF_QT})
        Assert.Null(sif.SifValue(0).SIF_PD)
    End Sub

    <Fact>
    Public Sub BlankLinesRunNoLineAgain()
        ' Blank lines add no item or option: only the two PN= lines become items, and A reports no
        ' options even though an ON= line follows it.
        Dim sif As clsSifFile = LoadSif("PN=A", "", "ON=C1", "", "OD=D1", "PN=B", "")

        Assert.Equal({"A", "B"}, sif.SifValue.Select(Function(v) v.SIF_PN))
        Assert.Equal(0, sif.SifValue(0).SifOptionCnt)
    End Sub

    <Fact>
    Public Sub EmptyValuesTakeTheirDefaultsAndOnlyTA1IsTaxable()
        ' Empty numeric fields fall back to "0" for QT and "0.00" for the rest, and an empty DD=
        ' leaves the discount at "0.00". TA is "True" only for the exact value 1, so "yes" and
        ' empty give "False".
        Dim sif As clsSifFile = LoadSif("PN=A", "WT=", "QT=", "PL=", "SP=", "BP=", "DD=", "TA=", "PN=B", "TA=1", "PN=C", "TA=yes")
        Dim v As clsSifFile.SifInfo = sif.SifValue(0)

        Assert.Equal({"0.00", "0", "0.00", "0.00", "0.00", "0.00"}, {v.SIF_WT, v.SIF_QT, v.SIF_PL, v.SIF_SP, v.SIF_BP, v.SIF_DISC})
        Assert.Equal({"False", "True", "False"}, sif.SifValue.Select(Function(x) x.SIF_TA))
    End Sub

    <Fact>
    Public Sub OptionsAndNotesShareOneSlotIndex()
        ' OG and OL before any ON= are not kept. AN= takes its own slot, so C2 lands at index 2,
        ' yet SifOptionCnt counts only the two ON= lines.
        Dim sif As clsSifFile = LoadSif("PN=A", "OG=early", "OL=9", "ON=C1", "OD=D1", "AN=N1", "AD=note", "ON=C2", "OG=G2", "OL=5")
        Dim v As clsSifFile.SifInfo = sif.SifValue(0)

        Assert.Equal(2, v.SifOptionCnt)
        Assert.Equal(2, sif.SifTotalOptionCnt)
        Assert.Equal({"C1", Nothing, "C2"}, v.SIF_ON)
        Assert.Equal({Nothing, "N1", Nothing}, v.SIF_AN)
        Assert.Equal({Nothing, "note", Nothing}, v.SIF_AD)
        Assert.Equal({Nothing, Nothing, "G2"}, v.SIF_OG)
        Assert.Equal({"G2", "5"}, {v.SIF_OG_H, v.SIF_OL_V})
    End Sub

    <Fact>
    Public Sub HorizontalTextIsCutAt255Characters()
        ' The forty codes joined by ", " come to 72 + 279 + 78 = 429 characters. The horizontal
        ' text is cut to 255, and the vertical list keeps OPTION-40.
        Dim lines As New List(Of String) From {"PN=A"}
        For i As Integer = 1 To 40
            lines.Add("ON=OPTION-" & i)
        Next
        Dim v As clsSifFile.SifInfo = LoadSif(lines.ToArray()).SifValue(0)

        Assert.Equal(255, v.SIF_ON_H.Length)
        Assert.StartsWith("OPTION-1, OPTION-2, ", v.SIF_ON_H)
        Assert.EndsWith("OPTION-40", v.SIF_ON_V)
    End Sub

    <Fact>
    Public Sub CodeAndDescriptionColumnsShareTheLongestWidthsPlusFive()
        ' Widths come from the longest code and description in the whole file: "ABCDEFGH" 8 + 5 =
        ' 13 and "A longer description" 20 + 5 = 25. Item B pads its one-letter cells to these
        ' widths too, and the AN= line adds no row.
        Dim sif As clsSifFile = LoadSif("PN=A", "ON=AB", "OD=Short", "AN=N1", "ON=ABCDEFGH", "OD=A longer description", "PN=B", "ON=X", "OD=Y")

        Assert.Equal("AB".PadRight(13) & "Short".PadRight(25) & vbCrLf & "ABCDEFGH".PadRight(13) & "A longer description".PadRight(25),
                     sif.SifValue(0).SIF_ON_OD_V)
        Assert.Equal("X".PadRight(13) & "Y".PadRight(25), sif.SifValue(1).SIF_ON_OD_V)
    End Sub

    <Fact>
    Public Sub ExtendedValuesAndMarginsFollowQuantityAndSellPrice()
        ' A traced: margin 80 − 60 = 20, margin percent 20 / 80 = 25.00, and extended values are
        ' each field times QT 3. B's zero sell price makes MP "100", and its DD=5 is taken as the
        ' discount.
        Dim sif As clsSifFile = LoadSif("PN=A", "QT=3", "PL=100", "SP=80", "BP=60", "WT=2.5", "VO=1.5",
                                        "PN=B", "QT=1", "PL=50", "SP=0", "BP=10", "DD=5")
        Dim a As clsSifFile.SifInfo = sif.SifValue(0)
        Dim b As clsSifFile.SifInfo = sif.SifValue(1)

        Assert.Equal({"20", "25.00", "300", "240", "180", "60", "7.5", "4.5"},
                     {a.SIF_MG, a.SIF_MP, a.SIF_PLE, a.SIF_SPE, a.SIF_BPE, a.SIF_MGE, a.SIF_WTE, a.SIF_VOE})
        ' No DD= line: the discount is list minus sell.
        Assert.Equal({"20", "60"}, {a.SIF_DISC, a.SIF_DISCE})
        Assert.Equal({"100", "5"}, {b.SIF_MP, b.SIF_DISC})
    End Sub

    <Fact>
    Public Sub OrderTotalsGiveMarginDiscountAndPercents()
        ' Margin 600 − 450 = 150, discount 1000 − 600 = 400, MP 150 / 600 = 25%, SM 400 / 1000 =
        ' 40% and PP (1000 − 450) / 1000 = 55%. All-zero totals give MP "100" and "0.00" for the
        ' other two percents.
        Dim t As clsSifFile.SifTotalInfo = LoadSif("TL=1000", "TS=600", "TP=450").SifTotal
        Assert.Equal({"150", "400", "25", "40", "55"}, {t.SIF_TotalMG, t.SIF_TotalDisc, t.SIF_TotalMP, t.SIF_TotalSM, t.SIF_TotalPP})

        t = LoadSif("TL=0", "TS=0", "TP=0").SifTotal
        Assert.Equal({"100", "0.00", "0.00"}, {t.SIF_TotalMP, t.SIF_TotalSM, t.SIF_TotalPP})
    End Sub

    <Fact>
    Public Sub OrderOptionsAreSortedWithoutDuplicatesEachCodeKeepingItsDescription()
        ' ZED appears in both items but is listed once, in sorted order. BETA has no OD=, so its
        ' description line is a single space, and the AN= note is left out.
        Dim t As clsSifFile.SifTotalInfo = LoadSif("PN=A", "ON=ZED", "OD=Zed desc", "ON=ALPHA", "OD=Alpha desc", "AN=N1",
                                                   "PN=B", "ON=ZED", "OD=Zed desc", "ON=MID", "OD=Mid desc", "ON=BETA").SifTotal

        Assert.Equal("ALPHA" & vbCrLf & "BETA" & vbCrLf & "MID" & vbCrLf & "ZED", t.SIF_TotalONs)
        Assert.Equal("Alpha desc" & vbCrLf & " " & vbCrLf & "Mid desc" & vbCrLf & "Zed desc", t.SIF_TotalODs)
    End Sub

    <Fact>
    Public Sub ABadLineEndsTheLoadWithItsMessageKeepingTheItemsBefore()
        Dim sif As clsSifFile = Nothing

        ' An OD= with no open ON= stops the load under the title "Load sif error". Item A stays
        ' with QT 2 and item B is never read.
        Assert.Equal({"Load sif error"}, TitlesOf(Sub() sif = LoadSif("PN=A", "QT=2", "OD=orphan", "PN=B")))
        Assert.Equal(0, sif.SifRecords)
        Assert.Equal("2", sif.SifValue(0).SIF_QT)

        ' A line with no "=" fails the same way, and A's extended sell price 10 × 2 = 20 is
        ' already set when the load stops.
        Assert.Equal({"Load sif error"}, TitlesOf(Sub() sif = LoadSif("PN=A", "SP=10", "QT=2", "X", "PN=B")))
        Assert.Equal(0, sif.SifRecords)
        Assert.Equal("20", sif.SifValue(0).SIF_SPE)
    End Sub

    <Fact>
    Public Sub ConvertImageWritesThePictureInTheFormatAsked()
        ' A 3×2 PNG with one red pixel is re-saved as BMP. Both formats are lossless, so the exact
        ' ARGB check at (1,1) holds.
        Dim dir As String = NewTemp()
        Dim png As String = IO.Path.Combine(dir, "desk.png")
        Using bmp As New Bitmap(3, 2)
            bmp.SetPixel(1, 1, Color.Red)
            bmp.Save(png, ImageFormat.Png)
        End Using

        ' A one-item load only supplies an instance; ConvertImage works from the paths and format
        ' passed in.
        LoadSif("PN=A").ConvertImage(png, ImageFormat.Bmp, IO.Path.Combine(dir, "desk.bmp"))
        Using converted As Image = Image.FromFile(IO.Path.Combine(dir, "desk.bmp"))
            Assert.Equal(ImageFormat.Bmp.Guid, converted.RawFormat.Guid)
            Assert.Equal(Color.Red.ToArgb(), CType(converted, Bitmap).GetPixel(1, 1).ToArgb())
        End Using
    End Sub
End Class
