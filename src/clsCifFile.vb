' Reads a key=value text file into the CIFInfo structure held in cifValue. It also keeps counts of
' sales, dealer and charge entries and a running charge total. The constructor calls LoadCIF only
' when the path exists. LoadCIF first has CheckVersion4 look for a trimmed "[CIF V4]" line
' anywhere in the file, then reads the file again from the top and dispatches each line after that
' marker by its upper-cased code, so lines before the marker are ignored. Repeating codes fill
' parallel arrays plus CrLf-joined texts, and a pass after the read builds the joined charge
' lists.
Imports System.IO
Public Class clsCifFile
    ''' <summary>
    ''' Holds one loaded file's values. The array members keep each repeated entry by position and
    ''' the matching _X members hold the same entries joined by CrLf. CIF_D234 and CIF_P234 join the
    ''' three address lines kept in CIF_DX and CIF_PX.
    ''' </summary>
    Public Structure CIFInfo
        Dim CIF_AX As String()
        Dim CIF_AXN As String()
        Dim CIF_AXS As String()
        Dim CIF_AX_X As String
        Dim CIF_AXN_X As String
        Dim CIF_AXS_X As String
        Dim CIF_CO As String
        Dim CIF_PA As String
        Dim CIF_OT As String
        Dim CIF_DB As String
        Dim CIF_AB As String
        Dim CIF_CP As String
        Dim CIF_PT As String 'PO_Type

        Dim CIF_PR As String ' Contract_Revision_Number
        Dim CIF_RD As String
        Dim CIF_RI As String
        Dim CIF_KX() As String
        Dim CIF_LX() As String
        Dim CIF_KX_X As String
        Dim CIF_LX_X As String
        Dim CIF_UX() As String
        Dim CIF_VX() As String
        Dim CIF_UX_X As String
        Dim CIF_VX_X As String
        Dim CIF_DC As String
        Dim CIF_D1 As String
        Dim CIF_DX() As String
        Dim CIF_D234 As String
        Dim CIF_D5 As String
        Dim CIF_D6 As String
        Dim CIF_D7 As String
        Dim CIF_D8 As String
        Dim CIF_D9 As String
        Dim CIF_DP As String
        Dim CIF_DF As String
        Dim CIF_PC As String
        Dim CIF_P1 As String
        Dim CIF_PX() As String
        Dim CIF_P234 As String
        Dim CIF_P5 As String
        Dim CIF_P6 As String
        Dim CIF_P7 As String
        Dim CIF_P8 As String
        Dim CIF_P9 As String
        Dim CIF_PP As String
        Dim CIF_PF As String
        Dim CIF_TN As String
        Dim CIF_SN As String
    End Structure

    ''' <summary>
    ''' Filled by LoadCIF. When the constructor is given a path that does not exist, it stays at its
    ''' default, with every string and array Nothing.
    ''' </summary>
    Public cifValue As CIFInfo


    ''' <summary>
    ''' SalesManCnt and DealerCnt are the last index used in CIF_KX/LX and CIF_UX/VX, and
    ''' AddChargeCnt is the number on the last charge line that set it. LoadCIF starts all three at
    ''' -1, so -1 means none was seen, while an object whose file did not exist keeps them at 0.
    ''' </summary>
    Public SalesManCnt As Integer
    Public DealerCnt As Integer
    Public AddChargeCnt As Integer


    ''' <summary>
    ''' Integer values that pair by suffix with the CIF_ names below, such as FW_CO with CIF_CO. The
    ''' trailing comments give the field each one is kept for, and a few such as FW_HP, FW_RSD,
    ''' FW_DPH, FW_SPC and FW_PPH use a suffix that no CIF_ name shares.
    ''' </summary>
    Public FW_HP As Integer = 50
    Public FW_AX As Integer = 30   '  numeric
    Public FW_CO As Integer = 255   '  PO number alphanumeric
    Public FW_PA As Integer = 255   '  Contract_Number alphanumeric
    Public FW_OT As Integer = 50  '' Order_Type   alphanumeric
    Public FW_DB As Integer = 32   ''  Bill_Type alphanumeric
    Public FW_AB As Integer = 255   ''  Authorized_By all char
    Public FW_CP As Integer = 255  '' Customer_PO   all char
    Public FW_PT As Integer = 255  '' PO_Type   all char
    Public FW_PR As Integer = 255  '' Contract_Revision_Number   all char
    Public FW_RSD As Integer = 32  '' Ship_Date
    Public FW_RI As Integer = 32  '' Install_Date
    Public FW_TN As Integer = 255  '' Comments  'all char
    Public FW_DC As Integer = 50 '' 'Sold_Code  all char
    Public FW_D1 As Integer = 255  '' Sold_Company all char
    Public FW_D2 As Integer = 255  '' Sold_Address all char
    Public FW_D5 As Integer = 255  '' Sold_City all char
    Public FW_D6 As Integer = 30 '' Sold_State
    Public FW_D7 As Integer = 20 '' Sold_Zip
    Public FW_D8 As Integer = 20 '' Sold_Country   all char
    Public FW_D9 As Integer = 50 '' Sold_Cont_Name
    Public FW_DPH As Integer = 50
    Public FW_DF As Integer = 50   '' fax
    Public FW_DP As Integer = 50 '' Sold_Phone
    Public FW_SPC As Integer = 50
    ' Shipping section
    Public FW_P1 As Integer = 255 '' Ship_Company all char
    Public FW_P2 As Integer = 255 '' Ship_Address all char
    Public FW_P5 As Integer = 255  '' Ship_City all char
    Public FW_P6 As Integer = 30 '' Ship_State
    Public FW_P7 As Integer = 20 '' Ship_Zip
    Public FW_P8 As Integer = 20 '' Ship_Country all char
    Public FW_P9 As Integer = 50 '' Ship_Name all char, the shipping contact name
    Public FW_PPH As Integer = 50
    Public FW_PF As Integer = 50   '' fax
    Public FW_KX As Integer = 255  '' Sales_Name all char
    Public FW_LX As Integer = 32  '' Sales_Number
    Public FW_UX As Integer = 255  '' Service_Name all char
    Public FW_VX As Integer = 32 '' Service_Number
    Public FW_RD As Integer = 30
    Public FW_DX As Integer = 250 '' Sold_Address
    Public FW_PX As Integer = 250 '' Ship_Address
    Public FW_PP As Integer = 50
    Public FW_SN As Integer = 255

    Public FW_PC As Integer = 50

    ''' <summary>
    ''' Field-name strings matched by suffix to the CIFInfo members. Two pairs share one text:
    ''' CIF_DX and CIF_D234 are both "Sold_Address", and CIF_PX and CIF_P234 are both
    ''' "Ship_Address", so the array form and the joined form carry the same name.
    ''' </summary>
    Public CIF_AX As String = "Additional_Charges"
    Public CIF_AXN As String = "Add_Charge_Description"
    Public CIF_AXS As String = "Add_Charge_Selections"

    Public CIF_TotalAddedChrg As String = "TotalAdditionalCharges"

    Public CIF_TotalCustOrders As String = "TotalCustOrder"

    Public CIF_TotalDealerOrders As String = "TotalDealOrder"

    Public CIF_CO As String = "PO_Number"
    Public CIF_PT As String = "PO_Type"

    Public CIF_PA As String = "Contract_Number"

    Public CIF_PR As String = "Contract_Revision_Number"

    Public CIF_OT As String = "Order_Type"

    Public CIF_AB As String = "Authorized_By"

    Public CIF_CP As String = "Customer_PO"

    ' Return or ship date

    Public CIF_RD As String = "Ship_Date"
    Public CIF_RI As String = "Install_Date"

    Public CIF_DB As String = "Bill_Type"

    Public CIF_KX As String = "Sales_Name"
    Public CIF_LX As String = "Sales_Number"
    Public CIF_UX As String = "Service_Name"
    Public CIF_VX As String = "Service_Number"

    Public CIF_DC As String = "Sold_Code"
    Public CIF_D1 As String = "Sold_Company"

    Public CIF_DX As String = "Sold_Address"
    Public CIF_D234 As String = "Sold_Address"
    Public CIF_D5 As String = "Sold_City"
    Public CIF_D6 As String = "Sold_State"

    Public CIF_D7 As String = "Sold_Zip"
    Public CIF_D8 As String = "Sold_Country"
    Public CIF_D9 As String = "Sold_ContactName"
    Public CIF_DP As String = "Sold_ContactPhone" 'changed from Sold_Phone
    Public CIF_DF As String = "Sold_Fax"
    ' shipping
    Public CIF_PC As String = "Ship_Code"
    Public CIF_P1 As String = "Ship_Company"

    Public CIF_PX As String = "Ship_Address"
    Public CIF_P234 As String = "Ship_Address"
    Public CIF_P5 As String = "Ship_City"
    Public CIF_P6 As String = "Ship_State"

    Public CIF_P7 As String = "Ship_Zip"
    Public CIF_P8 As String = "Ship_Country"
    Public CIF_P9 As String = "Ship_Name"
    Public CIF_PP As String = "Ship_Phone" ' Changed from Ship_Contact_Phone
    Public CIF_PF As String = "Ship_Fax"


    Public CIF_TN As String = "Comments"
    Public CIF_SN As String = "Shipping_Notes"


    ''' <summary>
    ''' A path that does not exist leaves the object unloaded rather than throwing; cifValue and the
    ''' counts then keep their defaults.
    ''' </summary>
    Sub New(ByVal sCifFile As String)
        If IO.File.Exists(sCifFile) Then
            LoadCIF(sCifFile)
        End If
    End Sub

    ''' <summary>
    ''' Only lines after the trimmed "[CIF V4]" line are parsed. A parse error stops the load, shows a
    ''' message box and keeps whatever was filled before it.
    ''' </summary>
    Sub LoadCIF(ByVal sCifFile As String)
        ' The existence test is repeated here, so a direct call with a missing path also returns
        ' without reading or resetting anything.
        If IO.File.Exists(sCifFile) Then
            Dim bCIFVersion4 As Boolean

            Dim iPointer As Integer
            Dim sCode As String
            Dim sCompleteLine As String, sInputValue As String
            Dim sDay As String
            Dim sYear As String, sMonth As String
            Dim iCNT As Integer
            ' This reader walks the file line by line for the parse. ReadAllLines and
            ' CheckVersion4 open the same file separately, and Finally closes this one on every
            ' path out of the Try, including the early Exit Sub.
            Dim sr As New StreamReader(sCifFile)
            sCode = ""
            sInputValue = ""

            iCNT = -1                    'used for address field counter
            ' Each count starts at -1, so the first K or U line increments it to index 0, and a
            ' charge line replaces it with the line's own number.
            SalesManCnt = -1
            DealerCnt = -1               'used to end access for multiple sales and dealer contacts
            AddChargeCnt = -1            'keep track of additional charges
            ' The running total is reset here and summed from every charge amount line; it is
            ' written out as text after the read loop.
            totalAdditionalCharge = 0
            ' Sold and ship addresses get exactly three slots, indexes 0 to 2, filled by the D2-D4
            ' and P2-P4 lines; the other arrays are grown as entries arrive.
            ReDim cifValue.CIF_DX(2)
            ReDim cifValue.CIF_PX(2)

            Try
                ' Read in full only to count lines; the parse itself uses sr.
                Dim sCIFLines() As String = IO.File.ReadAllLines(sCifFile)
                Dim iLineCnt As Integer = sCIFLines.GetLength(0)
                ' An empty file gets today's date as short date text in the current culture's
                ' format for both dates, not the month-day-year form built from RD and RI lines.
                If iLineCnt = 0 Then
                    cifValue.CIF_RD = Date.Today.ToString("d")
                    cifValue.CIF_RI = Date.Today.ToString("d")
                    Exit Sub
                End If

                ' A file with no "[CIF V4]" line skips both the loop and the charge total
                ' write-out, leaving only the resets and address arrays above.
                If CheckVersion4(sCifFile) Then
                    While sr.Peek <> -1
                        sCompleteLine = sr.ReadLine()
                        ' Blank lines are skipped. Once the marker is seen, bCIFVersion4 stays
                        ' True for the rest of the file, so a later "[CIF V4]" line changes
                        ' nothing.
                        If sCompleteLine.Length > 0 Then
                            ' The line is trimmed, as in CheckVersion4.
                            If Trim(sCompleteLine) = "[CIF V4]" Then
                                bCIFVersion4 = True
                            End If
                            If bCIFVersion4 Then
                                ' InStr is 1-based, so iPointer equals the count of characters up
                                ' to and including the first "=". A line with no "=" gives 0 and
                                ' is ignored, which also covers the marker line itself.
                                iPointer = InStr(sCompleteLine, "=")

                                If iPointer > 0 Then
                                    ' The code keeps its "=" and is upper-cased but not trimmed.
                                    ' For example, "d1=Acme Co" gives iPointer 3, code "D1=" and
                                    ' value "Acme Co", while " D1=x" with a leading space matches
                                    ' no code below. Only the first "=" splits the line, so a
                                    ' value may itself contain "=".
                                    sCode = UCase(sCompleteLine.Substring(0, iPointer))
                                    sInputValue = Trim(sCompleteLine.Substring(iPointer))
                                    ' Screen out all the single quotations that break SQL.
                                    If sInputValue IsNot Nothing Then
                                        sInputValue = ReplaceSingleQuotes(sInputValue)
                                    End If

                                    ' K, L, U, V and A are matched by their first letter and a
                                    ' digit in the second place; every other code must match
                                    ' whole, "=" included.
                                    If sCode.Substring(0, 1) = "K" Then

                                        ' The digit after K only triggers the branch: the entry
                                        ' goes to the next free index, so K0= then K5= land at
                                        ' indexes 0 and 1. KX and LX are grown together so that
                                        ' each sales name has a number slot.
                                        If IsNumeric(sCode.Substring(1, 1)) Then
                                            SalesManCnt += 1
                                            ReDim Preserve cifValue.CIF_KX(SalesManCnt)
                                            ReDim Preserve cifValue.CIF_LX(SalesManCnt)
                                            'lx & kx go hand in hand 0-? & must begin w/ K0=
                                            cifValue.CIF_KX(SalesManCnt) = sInputValue
                                            If cifValue.CIF_KX_X = "" Then
                                                cifValue.CIF_KX_X = sInputValue
                                            Else
                                                cifValue.CIF_KX_X = cifValue.CIF_KX_X & vbCrLf & sInputValue
                                            End If
                                        End If
                                    ElseIf sCode.Substring(0, 1) = "L" Then

                                        ' An L line fills the slot of the latest K line, so its
                                        ' digit is ignored too. An L line with no K line before it
                                        ' has no valid slot and throws, ending the load through
                                        ' the Catch.
                                        If IsNumeric(sCode.Substring(1, 1)) Then
                                            'lx & kx go hand in hand 0-? & must begin w/ K0=
                                            cifValue.CIF_LX(SalesManCnt) = sInputValue
                                            If cifValue.CIF_LX_X = "" Then
                                                cifValue.CIF_LX_X = sInputValue
                                            Else
                                                cifValue.CIF_LX_X = cifValue.CIF_LX_X & vbCrLf & sInputValue
                                            End If

                                        End If
                                    ElseIf sCode.Substring(0, 1) = "U" Then

                                        ' Dealer entries follow the same scheme as sales: U claims
                                        ' the next index in both UX and VX, and V writes into that
                                        ' latest slot.
                                        If IsNumeric(sCode.Substring(1, 1)) Then
                                            DealerCnt += 1
                                            ReDim Preserve cifValue.CIF_UX(DealerCnt)
                                            ReDim Preserve cifValue.CIF_VX(DealerCnt)

                                            cifValue.CIF_UX(DealerCnt) = sInputValue
                                            If cifValue.CIF_UX_X = "" Then
                                                cifValue.CIF_UX_X = sInputValue
                                            Else
                                                cifValue.CIF_UX_X = cifValue.CIF_UX_X & vbCrLf & sInputValue
                                            End If

                                        End If
                                    ElseIf sCode.Substring(0, 1) = "V" Then

                                        ' As with L, a V line with no earlier U line throws and
                                        ' stops the load.
                                        If IsNumeric(sCode.Substring(1, 1)) Then

                                            cifValue.CIF_VX(DealerCnt) = sInputValue
                                            If cifValue.CIF_VX_X = "" Then
                                                cifValue.CIF_VX_X = sInputValue
                                            Else
                                                cifValue.CIF_VX_X = cifValue.CIF_VX_X & vbCrLf & sInputValue
                                            End If
                                        End If
                                    ElseIf sCode.Substring(0, 1) = "A" Then

                                        ' Charge codes take one or two digits: A1= and A12= carry
                                        ' an amount, and A1N= and A12N= carry a description. Other
                                        ' letters after the digits store nothing, and a bare "A="
                                        ' line is too short for Substring(1, 2) and throws into
                                        ' the Catch.
                                        If sCode = "AB=" Then
                                            cifValue.CIF_AB = sInputValue
                                        ElseIf IsNumeric(sCode.Substring(1, 2)) Then
                                            'AXN is NOT A code...the new CIF version actually has a value

                                            If sCode.Substring(3, 1) = "=" Then
                                                ' An empty amount counts as 0.00. The arrays are
                                                ' resized to the line's number, so A12=5 gives
                                                ' indexes 0 to 12 with "$5" at 12 and adds 5 to the
                                                ' total. A later line with a smaller number shrinks
                                                ' the arrays and drops the higher entries, and a
                                                ' non-numeric amount makes CDbl throw.
                                                sInputValue = IIf(sInputValue.Length > 0, sInputValue, "0.00")
                                                AddChargeCnt = CInt(sCode.Substring(1, 2))
                                                ReDim Preserve cifValue.CIF_AX(AddChargeCnt)
                                                ReDim Preserve cifValue.CIF_AXN(AddChargeCnt)
                                                ReDim Preserve cifValue.CIF_AXS(AddChargeCnt)
                                                totalAdditionalCharge += CDbl(sInputValue)
                                                sInputValue = "$" & sInputValue
                                                cifValue.CIF_AX(AddChargeCnt) = sInputValue
                                            ElseIf AddChargeCnt >= 10 And sCode.Substring(3, 1) = "N" Then  'leaving out the XN because we will check if  any other info and then 
                                                'include the Charge Description and the Charge Selections. If there is no additional information for both of these, then
                                                'we will not include them.
                                                AddChargeCnt = CInt(sCode.Substring(1, 2))
                                                ' A two-digit description is kept only when the
                                                ' previous charge number is 10 or more. It then
                                                ' resizes AXN alone to its own number, so AX can end
                                                ' up shorter than AddChargeCnt.
                                                ReDim Preserve cifValue.CIF_AXN(AddChargeCnt)
                                                cifValue.CIF_AXN(AddChargeCnt) = sInputValue
                                            End If
                                        ElseIf IsNumeric(sCode.Substring(1, 1)) Then
                                            'AXN is NOT A code...the new CIF version actually has a value

                                            If sCode.Substring(2, 1) = "=" Then
                                                ' Same as the two-digit case with one digit: A3=
                                                ' with no value stores "$0.00" at index 3 and adds
                                                ' nothing to the total.
                                                sInputValue = IIf(sInputValue.Length > 0, sInputValue, "0.00")
                                                AddChargeCnt = CInt(sCode.Substring(1, 1))
                                                ReDim Preserve cifValue.CIF_AX(AddChargeCnt)
                                                ReDim Preserve cifValue.CIF_AXN(AddChargeCnt)
                                                ReDim Preserve cifValue.CIF_AXS(AddChargeCnt)
                                                totalAdditionalCharge += CDbl(sInputValue)
                                                sInputValue = "$" & sInputValue
                                                cifValue.CIF_AX(AddChargeCnt) = sInputValue
                                            ElseIf AddChargeCnt >= 1 And AddChargeCnt <= 9 And sCode.Substring(2, 1) = "N" Then  'leaving out the XN because we will check if  any other info and then 
                                                'include the Charge Description and the Charge Selections. If there is no additional information for both of these, then
                                                'we will not include them.
                                                AddChargeCnt = CInt(sCode.Substring(1, 1))
                                                ' A one-digit description needs the previous charge
                                                ' number to be 1 to 9, so after A0= or a two-digit
                                                ' line it is dropped. A3=12.50 followed by
                                                ' A3N=Freight puts Freight in AXN(3).
                                                ReDim Preserve cifValue.CIF_AXN(AddChargeCnt)
                                                cifValue.CIF_AXN(AddChargeCnt) = sInputValue
                                            End If
                                        End If
                                    ElseIf (sCode = "DC=") Then

                                        cifValue.CIF_DC = sInputValue
                                    ElseIf (sCode = "D1=") Then

                                        cifValue.CIF_D1 = sInputValue
                                    ElseIf sCode = "D2=" Then
                                        ' D2 starts the joined address and D3 and D4 append with
                                        ' CrLf, so D2=1 Main St then D3=Suite 4 gives two lines. A
                                        ' repeated D2 overwrites slot 0 and restarts the joined
                                        ' text, and a D3 or D4 with no D2 before it leaves the
                                        ' joined text starting with a line break.
                                        cifValue.CIF_DX(0) = sInputValue
                                        cifValue.CIF_D234 = sInputValue
                                    ElseIf sCode = "D3=" Then
                                        cifValue.CIF_DX(1) = sInputValue
                                        cifValue.CIF_D234 = cifValue.CIF_D234 & vbCrLf & sInputValue
                                    ElseIf sCode = "D4=" Then
                                        cifValue.CIF_DX(2) = sInputValue
                                        cifValue.CIF_D234 = cifValue.CIF_D234 & vbCrLf & sInputValue
                                    ElseIf (sCode = "D5=") Then

                                        cifValue.CIF_D5 = sInputValue
                                    ElseIf (sCode = "D6=") Then

                                        cifValue.CIF_D6 = sInputValue
                                    ElseIf (sCode = "D7=") Then

                                        cifValue.CIF_D7 = sInputValue

                                    ElseIf (sCode = "D8=") Then

                                        cifValue.CIF_D8 = sInputValue
                                    ElseIf (sCode = "D9=") Then

                                        cifValue.CIF_D9 = sInputValue
                                    ElseIf sCode = "DP=" Then
                                        cifValue.CIF_DP = sInputValue
                                    ElseIf sCode = "DF=" Then
                                        cifValue.CIF_DF = sInputValue
                                    ElseIf (sCode = "PC=") Then

                                        cifValue.CIF_PC = sInputValue
                                    ElseIf (sCode = "P1=") Then

                                        cifValue.CIF_P1 = sInputValue
                                    ElseIf sCode = "P2=" Then
                                        ' Ship address lines follow the same rules as D2-D4, into
                                        ' CIF_PX and CIF_P234.
                                        cifValue.CIF_PX(0) = sInputValue
                                        cifValue.CIF_P234 = sInputValue
                                    ElseIf sCode = "P3=" Then
                                        cifValue.CIF_PX(1) = sInputValue
                                        cifValue.CIF_P234 = cifValue.CIF_P234 & vbCrLf & sInputValue
                                    ElseIf sCode = "P4=" Then
                                        cifValue.CIF_PX(2) = sInputValue
                                        cifValue.CIF_P234 = cifValue.CIF_P234 & vbCrLf & sInputValue
                                    ElseIf (sCode = "P5=") Then
                                        cifValue.CIF_P5 = sInputValue
                                    ElseIf (sCode = "P6=") Then
                                        cifValue.CIF_P6 = sInputValue

                                    ElseIf (sCode = "P7=") Then

                                        cifValue.CIF_P7 = sInputValue
                                    ElseIf (sCode = "P8=") Then

                                        cifValue.CIF_P8 = sInputValue
                                    ElseIf (sCode = "P9=") Then

                                        cifValue.CIF_P9 = sInputValue
                                    ElseIf sCode = "PP=" Then
                                        cifValue.CIF_PP = sInputValue
                                    ElseIf sCode = "PF=" Then
                                        cifValue.CIF_PF = sInputValue
                                    ElseIf sCode = "CO=" Then
                                        cifValue.CIF_CO = sInputValue
                                    ElseIf sCode = "PA=" Then
                                        cifValue.CIF_PA = sInputValue
                                    ElseIf sCode = "OT=" Then
                                        cifValue.CIF_OT = sInputValue
                                    ElseIf sCode = "DB=" Then
                                        cifValue.CIF_DB = sInputValue
                                    ElseIf sCode = "AB=" Then
                                        cifValue.CIF_AB = sInputValue
                                    ElseIf sCode = "CP=" Then
                                        cifValue.CIF_CP = sInputValue
                                    ElseIf sCode = "PT=" Then
                                        cifValue.CIF_PT = sInputValue
                                    ElseIf sCode = "PR=" Then
                                        cifValue.CIF_PR = sInputValue

                                    ElseIf sCode = "RD=" Then
                                        ' The value is cut by position as yyyyMMdd, four
                                        ' characters of year then two of month and two of day, and
                                        ' rebuilt as MM-dd-yyyy. A value shorter than eight
                                        ' characters throws into the Catch, and the parts are not
                                        ' checked as digits.
                                        sYear = sInputValue.Substring(0, 4)
                                        sMonth = sInputValue.Substring(4, 2)
                                        sDay = sInputValue.Substring(6, 2)
                                        cifValue.CIF_RD = sMonth & "-" & sDay & "-" & sYear
                                    ElseIf sCode = "RI=" Then


                                        ' Same rebuild as RD, for the install date.
                                        sYear = sInputValue.Substring(0, 4)
                                        sMonth = sInputValue.Substring(4, 2)
                                        sDay = sInputValue.Substring(6, 2)
                                        cifValue.CIF_RI = sMonth & "-" & sDay & "-" & sYear


                                    ElseIf sCode = "TN=" Then
                                        ' Non-empty TN lines are appended with a trailing space,
                                        ' so several lines become one space-separated text; an
                                        ' empty TN line clears what was gathered before it.
                                        If sInputValue = "" Then
                                            cifValue.CIF_TN = sInputValue
                                        Else
                                            cifValue.CIF_TN = cifValue.CIF_TN & sInputValue & " "
                                        End If
                                    ElseIf sCode = "SN=" Then
                                        ' Every SN line appends its value and a space, so an empty
                                        ' SN line adds only a space.
                                        cifValue.CIF_SN = cifValue.CIF_SN & sInputValue & " "
                                    End If
                                End If
                            End If
                        End If
                    End While
                    ' The sum of every amount line, including index 0 and entries later dropped by
                    ' a shrink, is assigned as current-culture text to cSif.SifTotal.Sif_TotalAdd.
                    cSif.SifTotal.Sif_TotalAdd = totalAdditionalCharge.ToString
                    ' Index 0 is never listed, because the loop runs from 1 to the last charge
                    ' number. A file whose last charge number is 0, or that has no charge lines,
                    ' builds no charge list at all.
                    If AddChargeCnt > 0 Then
                        ' If a description line raised AddChargeCnt past the last amount line's
                        ' number, AX(i) is out of range here and throws into the Catch after the
                        ' total has already been written.
                        For i As Integer = 1 To AddChargeCnt
                            ' A number with no amount line counts as an empty amount.
                            Dim sAdditionalCharge As String = If(cifValue.CIF_AX(i), "$0.00")
                            ' The amount text without the "$": "$12.50" gives "12.50".
                            Dim sAdditionalChargeAmount As String = sAdditionalCharge.Substring(1).Trim
                            Dim dAdditionalCharge As Double = CDbl(sAdditionalCharge)
                            ' Only charges with text after the "$" and a value that is not zero
                            ' are joined. With AX(1)="$0.00" and AX(2)="$12.50", only "$12.50" and
                            ' AXN(2) enter the _X texts, and a missing description joins as an
                            ' empty line.
                            If sAdditionalChargeAmount <> "" And dAdditionalCharge <> 0.0 Then
                                If cifValue.CIF_AX_X = "" Then
                                    cifValue.CIF_AX_X = sAdditionalCharge
                                    cifValue.CIF_AXN_X = cifValue.CIF_AXN(i)
                                Else
                                    cifValue.CIF_AX_X = cifValue.CIF_AX_X & vbCrLf & sAdditionalCharge
                                    cifValue.CIF_AXN_X = cifValue.CIF_AXN_X & vbCrLf & cifValue.CIF_AXN(i)
                                End If
                            End If
                        Next
                    End If

                End If
            Catch ex As Exception
                ' Shows the full exception text. A failure inside the loop also leaves
                ' Sif_TotalAdd unset and the charge lists unbuilt.
                MsgBox(ex.Message & vbCr & ex.ToString, MsgBoxStyle.Information, "Load CIF error")
            Finally
                sr.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as a trimmed line equals "[CIF V4]"; reaching the end without a match
    ''' falls out of the function, which returns False. It opens its own reader, so LoadCIF then
    ''' reads the file again from the start.
    ''' </summary>
    Private Function CheckVersion4(ByVal sCIFFile As String) As Boolean
        Dim sCompleteLine As String

        Dim reader As New StreamReader(sCIFFile)
        While reader.Peek <> -1
            With reader
                sCompleteLine = .ReadLine().Trim
                ' Only an upper-case "[CIF V4]" line matches.
                If sCompleteLine = "[CIF V4]" Then
                    reader.Close()
                    Return True
                End If
            End With
        End While
        reader.Close()

    End Function

End Class
