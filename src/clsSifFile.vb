' Reads a line-based item file into memory and derives per-item and overall totals from it.
' LoadSifInfo drives the work: it turns each line's three-character prefix into a field of
' SifHeader, of the growing SifValue array or of SifTotal. It then builds a padded
' code/description column for each part and a sorted, de-duplicated list of every option code
' through SortOptions, SortRemoveDuplicates and RemoveDups, and finally calls CalculateTotalValue.
' The sort helpers pass their result through the SortedOptionArray and SortedOptionDescrArray
' fields, so each caller reads those fields right after its own sort call.
Imports SifDataBase.mDeclarePubVar
Imports SifDataBase.mComm
Imports SifDataBase.mSQL
Imports SifDataBase.mSort
Public Class clsSifFile
    ''' <summary>
    ''' Class-level subtotal buffers. DoOptionSubTotal declares local arrays with these same names,
    ''' so its work stays in those locals and leaves these fields untouched.
    ''' </summary>
    Dim sifOptionSubTotal()         As String
    Dim sifOptionDescrSubTotal()    As String
    Dim CurrentSubtotalRec          As Integer

    ''' <summary>
    ''' Shared output of the sort helpers. SortRemoveDuplicates fills these two arrays in step, so
    ''' index i of the code array pairs with index i of the description array. Each sort call
    ''' replaces both, so UnSortedTotalOptions and DoOptionSubTotal read them straight after their
    ''' own sort call.
    ''' </summary>
    Dim SortedOptionArray()         As String
    Dim SortedOptionDescrArray()    As String
    ''' <summary>
    ''' One element per part read by LoadSifInfo, grown with ReDim Preserve for each PN= line other
    ''' than SUBTOTAL. It stays Nothing when the file is missing or holds no part lines.
    ''' </summary>
    Public SifValue()               As SifInfo
    ''' <summary>
    ''' Overall totals: the TL=, TP=, TS=, TW= and TV= values read from the file, plus the margin,
    ''' discount and percent figures that CalculateTotalValue derives from them.
    ''' </summary>
    Public SifTotal                 As SifTotalInfo
    Public SifHeader                As SifHeaderInfo

    ''' <summary>
    ''' Highest valid index into SifValue, not a count: three parts give 2 and a file with no parts
    ''' gives -1. If the file does not exist, LoadSifInfo returns before setting it, so it keeps the
    ''' 0 assigned in New.
    ''' </summary>
    Public SifRecords               As Integer
    ''' <summary>
    ''' Number of PN=SUBTOTAL lines seen. LoadSifInfo only adds to it, so loading a second file on
    ''' the same instance starts from the earlier count.
    ''' </summary>
    Public sifSubTotalCount         As Integer
    ''' <summary>
    ''' Index of the last option across all parts, or -1 when there is none. Both ON= and AN= lines
    ''' advance it, and it sizes the running Total_ON and Total_OD arrays.
    ''' </summary>
    Public SifTotalOptionCnt        As Integer
    ''' <summary>
    ''' Name strings paired by suffix with SifInfo members, e.g. SIF_PN alongside SifInfo.SIF_PN,
    ''' which LoadSifInfo fills from the PN= line.
    ''' </summary>
    Public SIF_Item                 As String = "Line_Number"
    Public SIF_Record               As String = "Record_Number"
    Public SIF_PN                   As String = "Part_Number"
    Public SIF_PD                   As String = "Part_Description"
    Public SIF_EC                   As String = "Enterprise_Code"
    Public SIF_DE                   As String = "Enterprise_Description"
    Public SIF_MC                   As String = "Manufacturer_Code"
    Public SIF_QT                   As String = "Quantity"
    Public SIF_CG                   As String = "Generic_Code"
    Public SIF_CM                   As String = "CompletePicPath"
    Public SIF_WT                   As String = "Weight"
    Public SIF_VO                   As String = "Volume"
    Public SIF_VOE                  As String = "Extended_Volume"
    Public SIF_WTE                  As String = "Extended_Weight"
    Public SIF_QC                   As String = "Carton"
    Public SIF_T1                   As String = "Tag_1"
    Public SIF_T2                   As String = "Tag_2"
    Public SIF_T3                   As String = "Tag_3"
    Public SIF_T4                   As String = "Tag_4"
    Public SIF_T5                   As String = "Tag_5"

    Public SIF_SN                   As String = "Special_Number"
    Public SIF_NL                   As String = "SIF_Note"
    Public SIF_NE                   As String = "Report_Note"
    Public SIF_TC                   As String = "Table_of_Contents"
    Public SIF_PE                   As String = "Extended_Description"
    Public SIF_MD                   As String = "Model_Description"
    Public SIF_ED                   As String = "Expanded_Description"
    Public SIF_TA                   As String = "Taxable"
    Public SIF_PC                   As String = "Part_Classification"
    Public SIF_KW                   As String = "KeyNumber"
    Public SIF_AN                   As String = "Option_Note"
    Public SIF_AD                   As String = "Option_Note_Description"
    Public SIF_ON                   As String = "Option_Code"
    Public SIF_OD                   As String = "Option_Description"
    Public SIF_OG                   As String = "Option_Group"
    Public SIF_OL                   As String = "Option_List_Price"
    Public SIF_ON_OD                As String = "Option_Code_and_Description"
    Public SIF_IM                   As String = "ImageFile"
    Public SIF_LL                   As String = "LockedListPrice"
    Public SIF_TK                   As String = "TypePath"

    Public SIF_PL                   As String = "List_Price"
    Public SIF_DISC                 As String = "Customer_Discount"
    Public SIF_PZ                   As String = "Price_Zone"
    Public SIF_SM                   As String = "Sell_Percent"
    Public SIF_SP                   As String = "Sell_Price"
    Public SIF_PP                   As String = "Purchase_Percent"
    Public SIF_BP                   As String = "Purchase_Price"
    Public SIF_MP                   As String = "Margin_Percent"
    Public SIF_MG                   As String = "Margin_Dollars"
    Public SIF_PLE                  As String = "Extended_List_Price"
    Public SIF_MGE                  As String = "Extended_Margin_Dollars"
    Public SIF_BPE                  As String = "Extended_Purchase_Price"
    Public SIF_DISCE                As String = "Extended_Customer_Discount"
    Public SIF_SPE                  As String = "Extended_Sell_Price"

    'TOTAL value define
    Public SIF_TotalWT                As String = "Total_Weight"
    Public SIF_TotalVO                As String = "Total_Volume"
    Public SIF_TotalTL                As String = "Total_List_Price"
    Public SIF_TotalTS                As String = "Total_Sell_Price"
    Public SIF_TotalTS_Order          As String = "Total_Sell_Order_Price"
    Public Sif_TotalTP_Order          As String = "Total_Purchase_Order_Price"
    Public SIF_TotalTP                As String = "Total_Purchase_Price"
    Public SIF_TotalSM                As String = "Total_Sell_Percent"
    Public SIF_TotalPP                As String = "Total_Purchase_Percent"
    Public SIF_TotalMG                As String = "Total_Margin"
    Public SIF_TotalMP                As String = "Total_Margin_Percent"
    Public SIF_TotalDisc              As String = "Total_Sell_Discount"
    Public SIF_TotalAdd               As String = "Total_Additional_Charges"
    Public SIF_TotalOptions           As String = "Total_Options"
    Public SIF_TotalOptionDescr       As String = "Total_Option_Descr"


    ''' <summary>
    ''' Names for the SifHeaderInfo members, which New and LoadSifInfo fill from the ST=, DT= and
    ''' TM= lines, the company-name setting, the file name and the active path.
    ''' </summary>
    Public SIF_SF                   As String = "SPCFileName"
    Public SIF_ST                   As String = "File_Title"
    Public SIF_DT                   As String = "Saved_Date"
    Public SIF_TM                   As String = "Saved_Time"
    Public SIF_CNM                  As String = "Company_Name"
    Public SIF_FP                   As String = "File_Path"

    'XML file variable
    Public FW_PN                    As Integer = 100
    Public FW_PD                    As Integer = 255
    Public FW_PE                    As Integer = 42
    Public FW_ED                    As Integer = 255

    Public FW_T1                    As Integer = 25
    Public FW_T2                    As Integer = 25
    Public FW_T3                    As Integer = 25
    Public FW_T4                    As Integer = 25
    Public FW_T5                    As Integer = 25

    Public FW_MC                    As Integer = 3
    Public FW_QT                    As Integer = 4
    Public FW_WT                    As Integer = 8
    Public FW_VO                    As Integer = 8
    Public FW_PL                    As Integer = 30
    Public FW_LL                    As Integer = 1
    Public FW_SP                    As Integer = 30
    Public FW_BP                    As Integer = 30
    Public FW_SM                    As Integer = 30
    Public FW_PP                    As Integer = 30
    Public FW_MD                    As Integer = 60
    Public FW_PZ                    As Integer = 1
    Public FW_TA                    As Integer = 5
    Public FW_CM                    As Integer = 255
    Public FW_IM                    As Integer = 250
    Public FW_image                 As Integer = 205

    Public FW_PC                    As Integer = 15
    Public FW_CG                    As Integer = 50
    Public FW_TK                    As Integer = 255
    Public FW_TC                    As Integer = 20
    Public FW_EC                    As Integer = 20
    Public FW_DE                    As Integer = 40

    Public FW_SN                    As Integer = 20
    Public FW_NL                    As Integer = 40
    Public FW_NE                    As Integer = 255

    Public FW_ON                    As Integer = 25
    Public FW_ON_H                  As Integer = 255

    Public FW_OD                    As Integer = 50
    Public FW_OD_H                  As Integer = 255

    Public FW_OG                    As Integer = 50
    Public FW_OG_H                  As Integer = 255

    Public FW_OL                    As Integer = 20
    Public FW_ON_OD                 As Integer = 255

    Public FW_KW                    As Integer = 50

    Public FW_AN                    As Integer = 255
    Public FW_AN_H                  As Integer = 255

    Public FW_AD                    As Integer = 255
    Public FW_AD_H                  As Integer = 255

    Public FW_OD_V                  As Integer = 35
    Public FW_ON_V                  As Integer = 35
    Public FW_OG_V                  As Integer = 35
    Private FW_OL_V                 As Integer = 35
    Public FW_AN_V                  As Integer = 35
    Public FW_AD_V                  As Integer = 35

    Public FW_QC                    As Integer = 35
    Public FW_DP                    As Integer = 35
    Public FW_SD                    As Integer = 35
    Public FW_MP                    As Integer = 35
    Public FW_MG                    As Integer = 35
    Public FW_REC                   As Integer = 5
    Public FW_DISC                  As Integer = 35
    Public FW_WTE                   As Integer = 35
    Public FW_VOE                   As Integer = 35
    Public FW_SPE                   As Integer = 35
    Public FW_BPE                   As Integer = 35
    Public FW_PLE                   As Integer = 35
    Public FW_SDE                   As Integer = 35
    Public FW_MGE                   As Integer = 35
    Public FW_DISCE                 As Integer = 35

    Public FW_SF                    As Integer = 255
    Public FW_ST                    As Integer = 55
    Public FW_DT                    As Integer = 50
    Public FW_TM                    As Integer = 50
    Public FW_CNM                   As Integer = 255
    Public FW_FP                    As Integer = 255


    ''' <summary>
    ''' One part as read from the file. Scalar members hold the argument text, and some numeric ones
    ''' get "0.00" or "0" when their line has an empty argument. The option arrays SIF_ON, SIF_OD,
    ''' SIF_OG, SIF_OL, SIF_AN and SIF_AD are resized together so one index names one option, and
    ''' SifOptionCnt is the last valid index (-1 for none). The _H members join values with ", " and
    ''' the _V members join them with CRLF.
    ''' </summary>
    Structure SifInfo
        Public SifOptionCnt                         As Integer
        Public SIF_Item                             As Integer
        Public SIF_Opt_ID                           As Integer
        Public SIF_Record                           As String
        Public SIF_PN                               As String
        Public SIF_PC                               As String
        Public SIF_WT                               As String
        Public SIF_WTE                              As String
        Public SIF_VO                               As String
        Public SIF_VOE                              As String
        Public SIF_T1                               As String
        Public SIF_T2                               As String
        Public SIF_T3                               As String
        Public SIF_T4                               As String
        Public SIF_T5                               As String
        Public SIF_PD                               As String
        Public SIF_PE                               As String
        Public SIF_MD                               As String
        Public SIF_ED                               As String
        Public SIF_MC                               As String
        Public SIF_QT                               As String
        Public SIF_QC                               As String
        Public SIF_PL                               As String
        Public SIF_LL                               As String
        Public SIF_TK                               As String
        Public SIF_KW                               As String
        Public SIF_PLE                              As String
        Public SIF_DISC                             As String
        Public SIF_DISCE                            As String
        Public SIF_PZ                               As String
        Public SIF_SM                               As String
        Public SIF_SP                               As String
        Public SIF_SPE                              As String
        Public SIF_PP                               As String
        Public SIF_BP                               As String
        Public SIF_BPE                              As String
        Public SIF_TA                               As String
        Public SIF_AN()                             As String
        Public SIF_AD()                             As String
        Public SIF_AN_H                             As String
        Public SIF_AD_H                             As String
        Public SIF_AN_V                             As String
        Public SIF_AD_V                             As String
        Public SIF_ON()                             As String
        Public SIF_OD()                             As String
        Public SIF_OG()                             As String
        Public SIF_OL()                             As String
        Public SIF_ON_H                             As String
        Public SIF_OD_H                             As String
        Public SIF_OG_H                             As String
        Public SIF_OL_V                             As String
        Public SIF_OG_V                             As String
        Public SIF_ON_V                             As String
        Public SIF_OD_V                             As String
        Public SIF_ON_OD_V                          As String
        Public SIF_IM                               As String
        Public sif_image                            As System.Drawing.Image
        Public SIF_CM                               As String
        Public SIF_MP                               As String
        Public SIF_MG                               As String
        Public SIF_MGE                              As String

        'Extension fields
        Public SIF_CG                               As String
        Public SIF_SN                               As String
        Public SIF_NE                               As String
        Public SIF_NL                               As String
        Public SIF_TC                               As String
        Public SIF_EC                               As String
        Public SIF_DE                               As String

    End Structure
    ''' <summary>
    ''' TotalONs and TotalODs hold the sorted, de-duplicated option codes and their paired
    ''' descriptions as CRLF lists built by UnSortedTotalOptions; the other members come from total
    ''' lines or from CalculateTotalValue.
    ''' </summary>
    Structure SifTotalInfo
        Public SIF_TotalWT                            As String
        Public SIF_TotalVO                            As String
        Public SIF_TotalTL                            As String
        Public SIF_TotalTS                            As String
        Public SIF_TotalTP                            As String
        Public SIF_TotalSM                            As String
        Public SIF_TotalPP                            As String
        Public SIF_TotalMG                            As String
        Public SIF_TotalMP                            As String
        Public SIF_TotalDisc                          As String
        Public Sif_TotalAdd                           As String
        Public SIF_TotalONs                           As String
        Public SIF_TotalODs                           As String
        Public SIF_SubTotalONs                        As String
        Public SIF_SubTotalODs                        As String
    End Structure

    ''' <summary>
    ''' Only ST, DT and TM come from file lines. SIF_SF and SIF_CNM come from shared settings, and
    ''' SIF_FP is set in New from strActiveSifPath.
    ''' </summary>
    Structure SifHeaderInfo
        Public SIF_SF                                 As String
        Public SIF_ST                                 As String
        Public SIF_DT                                 As String
        Public SIF_TM                                 As String
        Public SIF_CNM                                As String
        Public SIF_FP                                 As String
    End Structure

    ''' <summary>
    ''' Loading runs before SIF_FP is set, and the stored path comes from the shared
    ''' strActiveSifPath rather than from sFilename, so the two can differ.
    ''' </summary>
    Public Sub New(ByVal sFilename As String)
        SifRecords = 0
        LoadSifInfo(sFilename)
        SifHeader.SIF_FP = mComm.ReplaceSingleQuotes(strActiveSifPath)
    End Sub
    ''' <summary>
    ''' Reads the file line by line: the first three characters, upper-cased, select a field and the
    ''' trimmed rest is its argument. Lines after a PN= line fill that part until the next PN=.
    ''' After PN=SUBTOTAL, per-part lines are ignored until a real part starts. After the read it
    ''' builds the padded column for each part, then the de-duplicated overall option list, then the
    ''' totals, in that order.
    ''' </summary>
    Public Sub LoadSifInfo(ByVal sFileName As String)
        ' Running lists of every option code and description in file order. AN= lines reserve a
        ' slot here without filling the code.
        Dim Total_ON(), Total_OD() As String

        ' A missing file leaves every field as it was, with SifValue still Nothing.
        If System.IO.File.Exists(sFileName) = False Then
            Exit Sub
        End If

        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(sFileName)
        Dim Command As String = ""
        Dim Arguments As String = ""

        ' Index of the part being filled; it stays -1 until the first real PN= line.
        Dim Record_idx As Integer = -1
        ' True after PN=SUBTOTAL, so the per-part lines that follow are skipped instead of landing
        ' in the previous part.
        Dim optionIsSubtotal As Boolean = False
        Dim optionRecordStart As Boolean = False

        'header info
        SifHeader.SIF_CNM = mComm.ReplaceSingleQuotes(cIniFile.GetString("User Preferences", "Company Name", ""))

        'Records info
        SifTotalOptionCnt = -1

        ' The header file name is taken from the shared strSifName, not from sFileName.
        Dim tmp_File As New clsFile
        SifHeader.SIF_SF = mComm.ReplaceSingleQuotes(tmp_File.FileName(strSifName))

        Try
            ' Peek returns -1 at the end of the stream, which ends the loop.
            While (sr.Peek <> -1)
                With sr
                    Dim sifRec As String = .ReadLine
                    ' A non-empty line shorter than three characters makes Substring(3) throw. The
                    ' Catch below then reports it, and reading stops with the parts read so far. A
                    ' line of exactly three characters gives an empty argument.
                    If sifRec.Length > 0 Then
                        Arguments = Trim(sifRec.Substring(3))
                        Command = sifRec.Substring(0, 3)
                        ' Only the prefix is upper-cased, so pn= matches PN= but the argument
                        ' keeps its case; the SUBTOTAL test below is therefore case-sensitive.
                        Command = UCase(Command)

                        If Arguments IsNot Nothing Then
                            Arguments = ReplaceSingleQuotes(Arguments)
                        End If
                    Else
                        ' Empty lines map to an empty command, which matches no Case and is
                        ' skipped.
                        Command = ""
                    End If

                    Select Case Command
                        'load header info
                        Case "ST="
                            SifHeader.SIF_ST = Arguments
                        Case "DT="
                            SifHeader.SIF_DT = Arguments
                        Case "TM="
                            SifHeader.SIF_TM = Arguments


                        Case "PN="
                            ' Compared before any upper-casing, so only the exact text SUBTOTAL
                            ' marks a subtotal.
                            If Arguments = "SUBTOTAL" Then
                                sifSubTotalCount += 1
                                optionIsSubtotal = True
                            Else
                                optionIsSubtotal = False

                                ' Example: the third real part gets Record_idx 2 and the 1-based
                                ' SIF_Item 3.
                                Record_idx += 1

                                'resize array as item added
                                ReDim Preserve SifValue(Record_idx)

                                SifValue(Record_idx).SIF_PN = UCase(Arguments)
                                SifValue(Record_idx).SIF_Item = Record_idx + 1

                                'initialize sif option count at first 1/8/07
                                SifValue(Record_idx).SifOptionCnt = -1
                            End If

                        ' Every per-part case below writes to SifValue(Record_idx), so it needs a
                        ' PN= line before it. While Record_idx is still -1 the indexing throws,
                        ' and the Catch ends the read.
                        Case "SN="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_SN = Arguments
                            End If

                        Case "NE="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_NE = Arguments
                            End If

                        Case "NL="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_NL = Arguments
                            End If

                        Case "TC="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_TC = Arguments
                            End If

                        Case "EC="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_EC = Arguments
                            End If

                        Case "DE="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_DE = Arguments
                            End If


                        Case "RN="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_Record = Arguments
                            End If

                        Case "PC="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_PC = Arguments
                            End If

                        ' Empty weight, volume, price and percent arguments become "0.00" so the
                        ' later CDec and CDbl calls have a number to parse. The default applies
                        ' only when the line is present.
                        Case "WT="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_WT = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        Case "VO="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_VO = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        Case "T1="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_T1 = Arguments
                            End If

                        ' TG= writes the same SIF_T1 member as T1=, so whichever comes later in a
                        ' part wins.
                        Case "TG="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_T1 = Arguments
                            End If

                        Case "T2="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_T2 = Arguments
                            End If

                        ' GC= likewise writes SIF_T2, sharing it with T2=.
                        Case "GC="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_T2 = Arguments
                            End If

                        Case "T3="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_T3 = Arguments
                            End If

                        Case "T4="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_T4 = Arguments
                            End If

                        Case "T5="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_T5 = Arguments
                            End If

                        Case "PD="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_PD = Arguments
                            End If

                        Case "PE="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_PE = Arguments
                            End If

                        Case "MD="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_MD = Arguments
                            End If

                        Case "ED="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_ED = Arguments
                            End If
                        Case "MC="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_MC = Arguments
                            End If

                        Case "QT="
                            If Not optionIsSubtotal Then
                                ' A blank quantity becomes "0", which zeroes every extended value
                                ' that CalculateTotalValue derives for the part.
                                SifValue(Record_idx).SIF_QT = IIf(Arguments <> "", Arguments, "0")
                            End If

                        Case "QC="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_QC = Arguments
                            End If

                        Case "PL="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_PL = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        Case "LL="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_LL = Arguments
                            End If

                        Case "TK="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_TK = Arguments
                            End If

                        Case "KW="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_KW = Arguments
                            End If

                        Case "PZ="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_PZ = Arguments
                            End If

                        ' The S-= prefix fills SIF_SM and P%= below fills SIF_PP; these two
                        ' prefixes do not follow the member suffixes.
                        Case "S-="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_SM = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        Case "SP="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_SP = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        Case "P%="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_PP = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        Case "BP="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_BP = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        Case "DD="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_DISC = IIf(Arguments <> "", Arguments, "0.00")
                            End If

                        ' Only the argument 1 gives "True"; anything else, including an empty
                        ' argument, gives "False".
                        Case "TA="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_TA = IIf(Arguments = "1", "True", "False")
                            End If
                        ' Opens a new option slot. All six option arrays grow together, so index
                        ' SifOptionCnt refers to one option in each, and the running Total arrays
                        ' grow with the file-wide count. Example: with two options earlier in the
                        ' file, a part's first ON= sets SifTotalOptionCnt to 2 and its second sets
                        ' it to 3, with SifOptionCnt 1.
                        Case "ON="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SifOptionCnt += 1
                                SifTotalOptionCnt += 1
                                ReDim Preserve SifValue(Record_idx).SIF_ON(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_OD(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_OG(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_OL(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_AN(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_AD(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve Total_ON(SifTotalOptionCnt)
                                ReDim Preserve Total_OD(SifTotalOptionCnt)

                                SifValue(Record_idx).SIF_ON(SifValue(Record_idx).SifOptionCnt) = Arguments
                                Total_ON(SifTotalOptionCnt) = Arguments

                                ' The _H form joins codes with ", " and passes the result through
                                ' TrimeOutExceedChar on each later append. The _V form below joins
                                ' with CRLF and does not go through that call.
                                If SifValue(Record_idx).SIF_ON_H = "" Then
                                    SifValue(Record_idx).SIF_ON_H = Arguments
                                Else
                                    SifValue(Record_idx).SIF_ON_H += ", " + Arguments
                                    SifValue(Record_idx).SIF_ON_H = mComm.TrimeOutExceedChar(SifValue(Record_idx).SIF_ON_H)
                                End If
                                If SifValue(Record_idx).SIF_ON_V = "" Then
                                    SifValue(Record_idx).SIF_ON_V = Arguments
                                Else
                                    SifValue(Record_idx).SIF_ON_V += Chr(13) + Chr(10) + Arguments
                                End If
                            End If

                        ' Fills the slot opened by the latest ON= or AN= line, so an OD= before
                        ' any option line in a part indexes -1 and throws. It also writes the
                        ' file-wide slot at SifTotalOptionCnt, keeping Total_OD aligned with
                        ' Total_ON.
                        Case "OD="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_OD(SifValue(Record_idx).SifOptionCnt) = Arguments
                                If SifValue(Record_idx).SIF_OD_H = "" Then
                                    SifValue(Record_idx).SIF_OD_H = Arguments
                                Else
                                    SifValue(Record_idx).SIF_OD_H += ", " + Arguments
                                    SifValue(Record_idx).SIF_OD_H = mComm.TrimeOutExceedChar(SifValue(Record_idx).SIF_OD_H)
                                End If

                                If SifValue(Record_idx).SIF_OD_V = "" Then
                                    SifValue(Record_idx).SIF_OD_V = Arguments
                                Else
                                    SifValue(Record_idx).SIF_OD_V += Chr(13) + Chr(10) + Arguments
                                End If
                                Total_OD(SifTotalOptionCnt) = Arguments
                            End If

                        ' An AN= line opens its own slot and shares the count with ON=. SIF_ON and
                        ' Total_ON stay Nothing at that index, so such a slot adds no code to the
                        ' padded column or to the total list.
                        Case "AN="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SifOptionCnt += 1
                                SifTotalOptionCnt += 1
                                ReDim Preserve SifValue(Record_idx).SIF_ON(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_OD(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_OG(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_OL(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_AN(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve SifValue(Record_idx).SIF_AD(SifValue(Record_idx).SifOptionCnt)
                                ReDim Preserve Total_ON(SifTotalOptionCnt)
                                ReDim Preserve Total_OD(SifTotalOptionCnt)
                                SifValue(Record_idx).SIF_AN(SifValue(Record_idx).SifOptionCnt) = Arguments
                                If SifValue(Record_idx).SIF_AN_H = "" Then
                                    SifValue(Record_idx).SIF_AN_H = Arguments
                                Else
                                    SifValue(Record_idx).SIF_AN_H += ", " + Arguments
                                    SifValue(Record_idx).SIF_AN_H = mComm.TrimeOutExceedChar(SifValue(Record_idx).SIF_AN_H)
                                End If

                                If SifValue(Record_idx).SIF_AN_V = "" Then
                                    SifValue(Record_idx).SIF_AN_V = Arguments
                                Else
                                    SifValue(Record_idx).SIF_AN_V += Chr(13) + Chr(10) + Arguments
                                End If
                            End If

                        ' Writes at the current option index, like OD=, so it expects an AN= or
                        ' ON= line earlier in the part.
                        Case "AD="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_AD(SifValue(Record_idx).SifOptionCnt) = Arguments
                                If SifValue(Record_idx).SIF_AD_H = "" Then
                                    SifValue(Record_idx).SIF_AD_H = Arguments
                                Else
                                    SifValue(Record_idx).SIF_AD_H += ", " + Arguments
                                    SifValue(Record_idx).SIF_AD_H = mComm.TrimeOutExceedChar(SifValue(Record_idx).SIF_AD_H)
                                End If

                                If SifValue(Record_idx).SIF_AD_V = "" Then
                                    SifValue(Record_idx).SIF_AD_V = Arguments
                                Else
                                    SifValue(Record_idx).SIF_AD_V += Chr(13) + Chr(10) + Arguments
                                End If
                            End If

                        Case "OG="
                            If Not optionIsSubtotal Then
                                'a group can come before any option of the record,
                                'then the option count is still -1
                                If SifValue(Record_idx).SifOptionCnt >= 0 Then
                                    SifValue(Record_idx).SIF_OG(SifValue(Record_idx).SifOptionCnt) = Arguments

                                    If SifValue(Record_idx).SIF_OG_H = "" Then
                                        SifValue(Record_idx).SIF_OG_H = Arguments
                                    Else
                                        SifValue(Record_idx).SIF_OG_H += ", " + Arguments
                                        SifValue(Record_idx).SIF_OG_H = mComm.TrimeOutExceedChar(SifValue(Record_idx).SIF_OG_H)
                                    End If

                                    If SifValue(Record_idx).SIF_OG_V = "" Then
                                        SifValue(Record_idx).SIF_OG_V = Arguments
                                    Else
                                        SifValue(Record_idx).SIF_OG_V += Chr(13) + Chr(10) + Arguments
                                    End If
                                End If
                            End If

                        Case "OL="
                            If Not optionIsSubtotal Then
                                'an option price can come before any option of the record,
                                'then the option count is still -1
                                If SifValue(Record_idx).SifOptionCnt >= 0 Then
                                    SifValue(Record_idx).SIF_OL(SifValue(Record_idx).SifOptionCnt) = Arguments

                                    ' Prices keep only a CRLF list; there is no comma-joined form
                                    ' for them.
                                    If SifValue(Record_idx).SIF_OL_V = "" Then
                                        SifValue(Record_idx).SIF_OL_V = Arguments
                                    Else
                                        SifValue(Record_idx).SIF_OL_V += Chr(13) + Chr(10) + Arguments
                                    End If
                                End If
                            End If

                        Case "IM="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_IM = Arguments
                            End If

                        Case "CM="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_CM = Arguments
                            End If

                        Case "CG="
                            If Not optionIsSubtotal Then
                                SifValue(Record_idx).SIF_CG = Arguments
                            End If


                        ' Total lines are read whatever the subtotal flag says, and a later line
                        ' of the same kind replaces an earlier one.
                        Case "TL="
                            SifTotal.SIF_TotalTL = IIf(Arguments <> "", Arguments, "0.00")
                        Case "TP="
                            SifTotal.SIF_TotalTP = IIf(Arguments <> "", Arguments, "0.00")
                        Case "TS="
                            SifTotal.SIF_TotalTS = IIf(Arguments <> "", Arguments, "0.00")
                        Case "TW="
                            SifTotal.SIF_TotalWT = IIf(Arguments <> "", Arguments, "0.00")
                        Case "TV="
                            SifTotal.SIF_TotalVO = IIf(Arguments <> "", Arguments, "0.00")

                    End Select
                End With

            End While

        Catch ex As Exception
            ' The error is shown rather than raised, and the code after the Try still runs on
            ' whatever was read before the failure.
            MsgBox(ex.Message + Chr(13) + ex.ToString, MsgBoxStyle.Information, "Load sif error")

        Finally
            ' Runs on success and on failure, so the reader is closed even when parsing stops
            ' early.
            sr.Close()
        End Try

        SifRecords = Record_idx

        Dim maxONLength As Integer = 0, maxODLength As Integer = 0, argLength As Integer = 0
        Dim ODdiv, ONDIVFormat, ODONDIVFormat As String

        Dim ONOD_Space As Integer = 5
        Dim arg As String
        ' This pass finds the longest option code across all parts and the next pass finds the
        ' longest description, so every part's column uses the same widths.
        For j As Integer = 0 To Record_idx
            If SifValue(j).SifOptionCnt >= 0 Then
                For k As Integer = 0 To SifValue(j).SifOptionCnt
                    arg = SifValue(j).SIF_ON(k)
                    If arg <> "" Then
                        argLength = arg.Length
                        If maxONLength < argLength Then maxONLength = argLength
                    End If
                Next
            End If
        Next
        argLength = 0
        For j1 As Integer = 0 To Record_idx
            If SifValue(j1).SifOptionCnt >= 0 Then
                For k1 As Integer = 0 To SifValue(j1).SifOptionCnt
                    arg = SifValue(j1).SIF_OD(k1)
                    If arg <> "" Then
                        argLength = arg.Length
                        If maxODLength < argLength Then maxODLength = argLength
                    End If
                Next
            End If
        Next


        ' Builds a left-aligned composite format with five spaces of slack per column. Example: a
        ' longest code of 6 and a longest description of 10 give "{0,-11}{1,-15}", so code AB and
        ' description Chrome become AB plus 9 spaces, then Chrome plus 9 spaces.
        ONDIVFormat = "{0,-" + (maxONLength + ONOD_Space).ToString + "}"
        ODdiv = "{1,-" + (maxODLength + ONOD_Space).ToString + "}"
        ODONDIVFormat = ONDIVFormat + ODdiv

        Dim ODONstr As String
        ' Writes each part's padded column into SIF_ON_OD_V, one CRLF-separated line per option,
        ' using the shared format so the columns align across parts.
        For j2 As Integer = 0 To Record_idx
            If SifValue(j2).SifOptionCnt >= 0 Then
                For k2 As Integer = 0 To SifValue(j2).SifOptionCnt

                    ODONstr = String.Format(ODONDIVFormat, SifValue(j2).SIF_ON(k2), SifValue(j2).SIF_OD(k2))

                    ' Options with neither a code nor a description, such as an AN= slot with no
                    ' OD=, add no line.
                    If (SifValue(j2).SIF_ON(k2) <> "") Or (SifValue(j2).SIF_OD(k2) <> "") Then
                        If SifValue(j2).SIF_ON_OD_V = "" Then
                            SifValue(j2).SIF_ON_OD_V = ODONstr
                        Else
                            SifValue(j2).SIF_ON_OD_V += Chr(13) + Chr(10) + ODONstr
                        End If
                    End If
                Next

            End If
        Next


        'keep unsorted total ON, OD
        If SifTotalOptionCnt >= 0 Then
            ' Total_ON is allocated only once SifTotalOptionCnt reaches 0, so the outer test keeps
            ' Length from being read on Nothing.
            If Total_ON.Length > 0 Then
                ' Adds one more empty slot at the end. The sort step turns empty entries into a
                ' single space and UnSortedTotalOptions skips blank codes, so the extra slot adds
                ' no line.
                ReDim Preserve Total_ON(SifTotalOptionCnt + 1)
                ReDim Preserve Total_OD(SifTotalOptionCnt + 1)

                UnSortedTotalOptions(Total_ON, Total_OD)
            End If
        End If

        ' Runs last because it relies on the numeric defaults set during parsing. With Record_idx
        ' at -1 the per-part loops do nothing and only the totals are computed.
        CalculateTotalValue(Record_idx)

    End Sub
    ''' <summary>
    ''' Derives per-part margin and extended values, then the overall figures. records is the
    ''' highest index to process, matching SifRecords.
    ''' </summary>
    Public Sub CalculateTotalValue(ByVal records As Integer)
        Dim QtyI As Double

        For i1 As Integer = 0 To records
            ' Margin is the sell price minus the purchase price, and the percent is margin over
            ' sell. Example: SP 100 and BP 60 give SIF_MG 40 and SIF_MP 40. A sell price of 0 or
            ' less sets SIF_MP to 100 instead of dividing.
            SifValue(i1).SIF_MG = CStr(CDec(SifValue(i1).SIF_SP) - CDec(SifValue(i1).SIF_BP))
            If CDec(SifValue(i1).SIF_SP) > 0 Then
                SifValue(i1).SIF_MP = CStr(((CDec(SifValue(i1).SIF_MG)) / CDec(SifValue(i1).SIF_SP)) * 100)
            Else
                SifValue(i1).SIF_MP = CStr(100)
            End If
        Next


        For j2 As Integer = 0 To records
            ' Each extended value is the unit value times the quantity. Example: QT 3 with PL
            ' 50.00 gives SIF_PLE 150, while QT 0 gives 0 for every extended field.
            QtyI = Convert.ToDouble(SifValue(j2).SIF_QT)
            SifValue(j2).SIF_PLE = CStr(CDec(SifValue(j2).SIF_PL) * QtyI)

            SifValue(j2).SIF_SPE = CStr(CDec(SifValue(j2).SIF_SP) * QtyI)
            ' An empty purchase price is defaulted here as well, since a part without a BP= line
            ' leaves it unset.
            If SifValue(j2).SIF_BP = "" Then SifValue(j2).SIF_BP = "0.00"
            SifValue(j2).SIF_BPE = CStr(CDec(SifValue(j2).SIF_BP) * QtyI)
            SifValue(j2).SIF_MGE = CStr(CDec(SifValue(j2).SIF_SPE) - CDbl(SifValue(j2).SIF_BPE))
            SifValue(j2).SIF_WTE = CStr(CDec(SifValue(j2).SIF_WT) * QtyI)
            SifValue(j2).SIF_VOE = CStr(CDec(SifValue(j2).SIF_VO) * QtyI)
            ' When no DD= line gave a discount, it is taken as list minus sell. Example: PL 120
            ' and SP 100 give SIF_DISC 20 and, with QT 3, SIF_DISCE 60.
            If SifValue(j2).SIF_DISC = "" Then
                SifValue(j2).SIF_DISC = (CDbl(SifValue(j2).SIF_PL) - CDbl(SifValue(j2).SIF_SP)).ToString
            End If
            SifValue(j2).SIF_DISCE = CStr(CDec(SifValue(j2).SIF_DISC) * QtyI)
        Next


        'Total MG, TL, TP, Mp, SM, PP
        SifTotal.SIF_TotalMG = CStr(CDbl(SifTotal.SIF_TotalTS) - CDbl(SifTotal.SIF_TotalTP))
        ' Totals come from the file's TL, TP and TS lines, not from summing the parts. Example: TL
        ' 1250, TS 1000 and TP 700 give TotalMG 300, TotalDisc 250 and TotalMP 30.
        SifTotal.SIF_TotalDisc = CStr(CDbl(SifTotal.SIF_TotalTL) - CDbl(SifTotal.SIF_TotalTS))
        If CDbl(SifTotal.SIF_TotalTS) > 0 Then
            SifTotal.SIF_TotalMP = CStr(((CDbl(SifTotal.SIF_TotalTS) - CDbl(SifTotal.SIF_TotalTP)) / CDbl(SifTotal.SIF_TotalTS)) * 100)
        Else
            SifTotal.SIF_TotalMP = CStr(100)
        End If


        ' Sell percent is the discount's share of list. Continuing the example, 250 / 1250 gives
        ' 20, and the purchase percent below gives (1250 - 700) / 1250 = 44. A list total of 0 or
        ' less gives "0.00" for both.
        If CDbl(SifTotal.SIF_TotalTL) > 0 Then
            SifTotal.SIF_TotalSM = CStr((CDbl(SifTotal.SIF_TotalDisc) / CDbl(SifTotal.SIF_TotalTL)) * 100)
        Else
            SifTotal.SIF_TotalSM = "0.00"
        End If

        If CDbl(SifTotal.SIF_TotalTL) > 0 Then
            SifTotal.SIF_TotalPP = CStr(((CDbl(SifTotal.SIF_TotalTL) - CDbl(SifTotal.SIF_TotalTP)) / CDbl(SifTotal.SIF_TotalTL)) * 100)
        Else
            SifTotal.SIF_TotalPP = "0.00"
        End If

    End Sub
    ''' <summary>
    ''' Sorts and de-duplicates the file-wide option codes through SortOptions, then joins each
    ''' non-blank code and its paired description into the CRLF lists in SifTotal. The blank test
    ''' looks only at the code, so a kept code with no description adds a single-space line to the
    ''' description list.
    ''' </summary>
    Private Sub UnSortedTotalOptions(ByVal tempTotalONs() As String, ByVal tempTotalODs() As String)
        SortOptions(tempTotalONs, tempTotalODs)

        SifTotal.SIF_TotalONs = ""
        SifTotal.SIF_TotalODs = ""
        For i As Integer = 0 To UBound(SortedOptionArray)
            If SortedOptionArray(i).Trim() <> "" Then
                If SifTotal.SIF_TotalONs = "" Then
                    SifTotal.SIF_TotalONs = SortedOptionArray(i)
                Else
                    SifTotal.SIF_TotalONs = SifTotal.SIF_TotalONs + Chr(13) + Chr(10) + SortedOptionArray(i)
                End If

                If SifTotal.SIF_TotalODs = "" Then
                    SifTotal.SIF_TotalODs = SortedOptionDescrArray(i)
                Else
                    SifTotal.SIF_TotalODs = SifTotal.SIF_TotalODs + Chr(13) + Chr(10) + SortedOptionDescrArray(i)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies both inputs into the shared sorted-array fields, then hands their upper bounds to
    ''' SortRemoveDuplicates, which sorts, de-duplicates and rewrites those fields.
    ''' </summary>
    Private Sub SortOptions(ByVal ONString() As String, _
                            ByVal ODString() As String)

        Dim ONlimit, ODLimit As Integer

        ONlimit = UBound(ONString)
        ReDim SortedOptionArray(ONlimit)

        ODLimit = UBound(ODString)
        ReDim SortedOptionDescrArray(ODLimit)

        Dim i As Integer

        For i = 0 To ONlimit
            SortedOptionArray(i) = ONString(i)
        Next i


        For i = 0 To ODLimit
            SortedOptionDescrArray(i) = ODString(i)
        Next i

        SortRemoveDuplicates(ONlimit, ODLimit)

    End Sub

    ''' <summary>
    ''' Works on copies in which empty codes and blank descriptions become a single space. It sorts
    ''' them with QuickSort, passing both arrays, removes repeated codes with RemoveDups, and writes
    ''' the pairs back into the shared fields at the de-duplicated length.
    ''' </summary>
    Private Sub SortRemoveDuplicates(ByVal m As Integer, ByVal n As Integer)
        Dim array1 As String()
        Dim array2 As String()
        ReDim array1(m)
        ReDim array2(n)
        Dim j2, i2 As Long
        For i2 = 0 To m
            If SortedOptionArray(i2) = "" Then
                array1(i2) = Space(1)
            Else
                array1(i2) = SortedOptionArray(i2)
            End If
        Next

        For j2 = 0 To n
            If Len(Trim(SortedOptionDescrArray(j2))) = 0 Or SortedOptionDescrArray(j2) = "" Then
                array2(j2) = Space(1)
            Else
                array2(j2) = SortedOptionDescrArray(j2)
            End If
        Next


        Call QuickSort(array1, array2, LBound(array1), UBound(array1))

        ' RemoveDups returns the shortened code array and also overwrites the leading elements of
        ' array2 with the matching descriptions, because the array object is shared even though it
        ' is passed ByVal. That is why array2(i4) below lines up with array1(i4).
        array1 = RemoveDups(array1, array2)

        ' Both fields take the de-duplicated length, and the copy reads only that many entries
        ' from array2, whose own length is unchanged.
        ReDim SortedOptionArray(UBound(array1))
        ReDim SortedOptionDescrArray(UBound(array1))


        For i4 As Long = 0 To UBound(array1)
            SortedOptionArray(i4) = array1(i4)
            SortedOptionDescrArray(i4) = array2(i4)

        Next

        array1 = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the first of each run of equal adjacent codes, together with that entry's description,
    ''' so it removes all repeats only when equal codes sit next to each other. Example: codes A, A,
    ''' B, B, C with descriptions d1 to d5 return A, B, C and leave d1, d3, d5 in the first three
    ''' description slots, while A, B, A stays three entries.
    ''' </summary>
    Public Function RemoveDups(ByVal strings() As String, ByVal descriptions() As String) As String()
        Dim newArray(UBound(strings)) As String
        Dim newArray2(UBound(strings)) As String
        Dim current, i As Integer

        ' Element 0 is read without a length check, so the input needs at least one entry.
        newArray(0) = strings(0)
        newArray2(0) = descriptions(0)
        current = 0

        For i = 1 To (UBound(strings))

            If newArray(current) <> strings(i) Then
                current = current + 1
                newArray(current) = strings(i)
                newArray2(current) = descriptions(i)
            End If

        Next i

        ReDim Preserve newArray(current)

        For i = 0 To UBound(descriptions)
            descriptions(i) = newArray2(i)
        Next

        ' Resizing the parameter affects only this method's reference. The caller's array keeps
        ' its length, with the new descriptions in its first current + 1 slots.
        ReDim Preserve descriptions(current)


        RemoveDups = newArray
    End Function

    ''' <summary>
    ''' Loads an image file, writes it again under NewFilename in DesiredFormat, then releases the
    ''' loaded image. Any failure from loading or saving is rethrown to the caller.
    ''' </summary>
    Public Sub ConvertImage(ByVal Filename As String, _
                            ByVal DesiredFormat As System.Drawing.Imaging.ImageFormat, _
                            ByVal NewFilename As String)
        Try

            Dim picImage As System.Drawing.Image = System.Drawing.Image.FromFile(Filename)
            picImage.Save(NewFilename, DesiredFormat)
            picImage.Dispose()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Scans the parts from index 1 and their options from index 1 to find the longest trimmed
    ''' option code, keeping its length and text in locals.
    ''' </summary>
    Private Sub SetOption()
        Dim len, l As Integer
        Dim maxONStr As String
        Dim s As String

        len = 0
        For record As Integer = 1 To SifRecords
            If SifValue(record).SifOptionCnt >= 0 Then
                For optionIndex As Integer = 1 To SifValue(record).SifOptionCnt
                    s = SifValue(record).SIF_ON(optionIndex)
                    l = Trim(s).Length
                    If l > len Then
                        len = l
                        maxONStr = s
                    End If
                Next
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns half of what is left of a 20-character span after the trimmed text, plus one, using
    ''' integer division. Example: ABCD leaves 16, giving 9; a 22-character string gives 0, and
    ''' longer ones can go negative.
    ''' </summary>
    Private Function SpaceOfONOD(ByVal s As String) As Integer
        Dim spaceLen As Integer

        Dim sTmp As String = Trim(s)
        Dim l As Integer = sTmp.Length
        spaceLen = (20 - l) \ 2 + 1
        Return spaceLen
    End Function


    ''' <summary>
    ''' Gathers SIF_ON_V(j) and SIF_OD_V(j) for each option index j of each part not numbered
    ''' SUBTOTAL into local buffers. When it meets a part numbered SUBTOTAL, it sorts and
    ''' de-duplicates what was gathered and appends it as CRLF lines to that part's SIF_ON_V and
    ''' SIF_OD_V. It then empties the buffers for the next group.
    ''' </summary>
    Private Sub DoOptionSubTotal()

        Dim i1 As Integer
        Dim NoOptionOption As Integer = -1
        Dim groupCnt As Integer = 0
        Dim sifOptionSubTotal() As String
        Dim sifOptionDescrSubTotal() As String

        ' Checks SifOptionCnt before the inner loop, so parts without options are passed over.
        For i As Integer = 0 To SifRecords
            If SifValue(i).SifOptionCnt >= 0 Then
                For j As Integer = 0 To SifValue(i).SifOptionCnt
                    'look for if option is a subtotal option
                    If SifValue(i).SIF_PN <> "SUBTOTAL" Then
                        ' in the option group, look for not subtotal then just add. 

                        NoOptionOption += 1 ' so subscript starts with zero in first option

                        ReDim Preserve sifOptionSubTotal(NoOptionOption)
                        ReDim Preserve sifOptionDescrSubTotal(NoOptionOption)

                        sifOptionSubTotal(NoOptionOption) = CStr(SifValue(i).SIF_ON_V(j))
                        sifOptionDescrSubTotal(NoOptionOption) = CStr(SifValue(i).SIF_OD_V(j))
                    Else
                        ' look for the first subtotal option after options not being subtotals.
                        groupCnt += 1
                        ' Groups beyond the number of SUBTOTAL lines counted during loading are
                        ' not processed.
                        If (groupCnt) <= sifSubTotalCount Then

                            'The top grouped section is for subtotal option assignment,
                            '  the lower section is for regular options
                            '----------------------------------------------------------------

                            'Sort the option group
                            SortOptions(sifOptionSubTotal, sifOptionDescrSubTotal)
                            ' Blank codes, including the single spaces the sort step puts in place
                            ' of empty ones, are left out of the appended lines.
                            For i1 = 0 To UBound(SortedOptionArray)
                                If SortedOptionArray(i1).Trim() <> "" Then
                                    If SifValue(i).SIF_ON_V = "" Then
                                        SifValue(i).SIF_ON_V = SortedOptionArray(i1)
                                    Else
                                        SifValue(i).SIF_ON_V = SifValue(i).SIF_ON_V + Chr(13) + Chr(10) + SortedOptionArray(i1)
                                    End If

                                    If SifValue(i).SIF_OD_V = "" Then
                                        SifValue(i).SIF_OD_V = SortedOptionDescrArray(i1)
                                    Else
                                        SifValue(i).SIF_OD_V = SifValue(i).SIF_OD_V + Chr(13) + Chr(10) + SortedOptionDescrArray(i1)
                                    End If

                                End If

                            Next i1

                            ' Resetting the index to -1 makes the next gathered entry land at 0
                            ' again, and ReDim without Preserve clears the old buffer contents.
                            NoOptionOption = -1
                            'empty subtotal option group array to reset for next subtotal option group
                            ReDim sifOptionSubTotal(0)
                            ReDim sifOptionDescrSubTotal(0)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes two texts, splits each on carriage-return characters into entries, and then follows
    ''' the same path as the array overload.
    ''' </summary>
    Private Sub SortOptions(ByVal ONString As String, _
                            ByVal ODString As String)
        Dim ONstr() As String
        Dim ODstr() As String
        ONstr = Split(ONString, Chr(13))
        ODstr = Split(ODString, Chr(13))
        Dim ONlimit, ODLimit As Integer

        ONlimit = UBound(ONstr)
        ReDim SortedOptionArray(ONlimit)

        ODLimit = UBound(ODstr)
        ReDim SortedOptionDescrArray(ODLimit)

        Dim i As Integer

        For i = 0 To ONlimit
            SortedOptionArray(i) = ONstr(i)
        Next i


        For i = 0 To ODLimit
            SortedOptionDescrArray(i) = ODstr(i)
        Next i

        SortRemoveDuplicates(ONlimit, ODLimit)

    End Sub

    Public Sub GetFieldLengthFromINI()
        Try

        Catch ex As Exception
            MsgBox(ex.Message + Chr(13) + Chr(13) + ex.ToString, MsgBoxStyle.Information, "Get Field Length...")
        End Try
    End Sub

End Class
