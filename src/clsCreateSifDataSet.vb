' Builds a set of linked tables in the database named by strDbSource and fills them from the
' in-memory cSif and cCif objects. Each Create method opens a fresh ADODB connection and ADOX
' catalog through OpenADOConnection, drops any table of the same name, defines columns plus a
' primary key and a foreign key, appends the table and closes the connection in Finally. Each
' Insert method opens its own OleDbConnection, builds an INSERT with ? placeholders into SQLstr,
' creates the shared OleDbComm and binds values in placeholder order through AddValueParameter.
' Foreign keys point at strSifHeadTable, strElementTable or strCifTable, so those tables have to
' be created, and their rows written, before the tables that refer to them. Most methods report
' failure as False with the text in strErr, but insertImage and InsertValueIntoSifTotalTable let
' exceptions reach the caller.
Imports System.IO

Public Class clsCreateSifDataSet
    ''' <summary>
    ''' Receives the affected-row count from each ExecuteNonQuery in the insert methods. Every call
    ''' overwrites it, so after a loop it holds only the count of the last statement, which is 1 for
    ''' a single-row INSERT ... VALUES.
    ''' </summary>
    Dim iCount As Integer
    ''' <summary>
    ''' Holds the text of the statement being built. Every insert method rebuilds it before creating
    ''' OleDbComm, inside the loops as well as in the single-row inserts, so its value never carries
    ''' over from one method to the next.
    ''' </summary>
    Dim SQLstr As String

    ''' <summary>
    ''' Prepares the shared ADO objects that every Create method works on: a new connection opened
    ''' on strDbSource, a new catalog bound to it, and fresh Key and Index objects. It returns True
    ''' when the open succeeds. On any exception it calls CloseADOConnection, shows the full
    ''' exception text in a message box and returns False, and the calling Create method then does
    ''' nothing else.
    ''' </summary>
    Public Function OpenADOConnection() As Boolean
        Try
            ' Each call replaces the previous connection object, so no open connection is carried
            ' from one Create call to the next.
            adodbConnection = New ADODB.Connection
            adoCAT = New ADOX.Catalog()
            ' The first With adoKey block in each Create method sets up this new Key as the
            ' primary key. Without it, that block would work on the foreign-key object the
            ' previous Create call had already appended to another table.
            adoKey = New ADOX.Key

            adoIndex = New ADOX.Index

            adodbConnection.Open(strDbSource)
            ' Binding the catalog to the open connection is what lets TableExists, Tables.Delete
            ' and Tables.Append act on the database at strDbSource.
            adoCAT.ActiveConnection = adodbConnection


        Catch ex As Exception
            CloseADOConnection()
            ' The message box is modal, so the calling Create method does not go on until the user
            ' closes it; the caller then gets False and strErr is left unchanged.
            MsgBox(ex.ToString, MsgBoxStyle.Information, "Failed to open the connection")

            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' The counterpart of OpenADOConnection: closes the ADODB connection and lets go of the
    ''' catalog.
    ''' </summary>
    Public Sub CloseADOConnection()
        adodbConnection.Close()
        adoCAT = Nothing
    End Sub
    ''' <summary>
    ''' Compares each catalog table name with tblName using the = operator and returns True at the
    ''' first match. When nothing matches, the loop ends and the function returns the Boolean
    ''' default, False. It relies on adoCAT having been bound by OpenADOConnection, so it is only
    ''' called inside the Create methods after a successful open.
    ''' </summary>
    Private Function TableExists(ByVal tblName As String) As Boolean
        For Each tbl As ADOX.Table In adoCAT.Tables
            If tbl.Name = tblName Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Recreates the catalog table with an integer Link_ID and a SIF_MC text column sized FW_MC.
    ''' The primary key on SIF_MC allows each value only once, and the foreign key ties Link_ID to
    ''' SIF_ID in strSifHeadTable. It returns True once the table is appended and False with strErr
    ''' set on an exception. When the connection cannot be opened, the If has no Else, so the
    ''' function returns the Boolean default, False.
    ''' </summary>
    Public Function CreateSifCatalogTable(ByVal tblNM As String) As Boolean
        ' If the open fails, OpenADOConnection has already shown its message and closed up, so
        ' nothing below runs and strErr keeps whatever it held before.
        If OpenADOConnection() = True Then
            Try
                ' Dropping an existing table of the same name discards its rows, so every run
                ' starts with an empty table and the insert methods can number IDs from 1.
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                ' adoTable is replaced on each call. The columns exist only in memory until
                ' Tables.Append writes the table to the database.
                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    ' Link_ID is an integer so that it can match the integer SIF_ID column of the
                    ' header table it is related to.
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append(cSif.SIF_MC, ADOX.DataTypeEnum.adVarWChar, cSif.FW_MC)

                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyOpt"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append(cSif.SIF_MC, ADOX.DataTypeEnum.adVarWChar)
                End With
                ' The primary key has to be appended to the table before adoKey is pointed at a
                ' new object, because the next block reuses the same variable for the foreign key.
                adoTable.Keys.Append(adoKey)
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyCatalog"
                    .Type = ADOX.KeyTypeEnum.adKeyForeign
                    ' The related table is resolved by name when the table is appended, so
                    ' strSifHeadTable must already exist at that point; CreateSifHeadTable is the
                    ' method that makes it.
                    .RelatedTable = strSifHeadTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    ' RelatedColumn pairs Link_ID here with SIF_ID in the header table. With the
                    ' relationship in place, a row whose Link_ID has no matching header row cannot
                    ' be inserted.
                    .Columns("Link_ID").RelatedColumn = "SIF_ID"
                End With

                adoTable.Keys.Append(adoKey)
                ' Appending is the single step that writes the table to the database. If it
                ' throws, no new table exists, and a same-named table that was deleted above stays
                ' deleted.
                adoCAT.Tables.Append(adoTable)

                bAns = True

            Catch ex As Exception

                ' Joins the short message and the full exception text with a carriage return, so
                ' the caller can show both from strErr.
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                ' Finally runs on success and on failure, so the connection opened at the top is
                ' always released before the result is returned.
                CloseADOConnection()

            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the header table keyed by SIF_ID, with a long-text SIF_Name column and five more
    ''' columns named and sized from cSif. It has no foreign key of its own, but every other SIF and
    ''' CIF table except the option, note, salesman and dealer tables points at it, so it has to be
    ''' created first.
    ''' </summary>
    Public Function CreateSifHeadTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adInteger, 10)
                    ' InsertValueIntoHeadTable fills this column from SifHeader.SIF_SF, not from a
                    ' field named SIF_Name.
                    .Columns.Append("SIF_Name", ADOX.DataTypeEnum.adLongVarWChar, 255)
                    .Columns.Append(cSif.SIF_ST, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_ST)
                    .Columns.Append(cSif.SIF_DT, ADOX.DataTypeEnum.adVarWChar, cSif.FW_DT)
                    .Columns.Append(cSif.SIF_TM, ADOX.DataTypeEnum.adVarWChar, cSif.FW_TM)
                    .Columns.Append(cSif.SIF_CNM, ADOX.DataTypeEnum.adVarWChar, cSif.FW_CNM)
                    .Columns.Append(cSif.SIF_FP, ADOX.DataTypeEnum.adVarWChar, cSif.FW_FP)
                End With

                '// Create a new Key object.
                With adoKey
                    ' The primary key on SIF_ID allows one header row per ID. The insert writes
                    ' the literal '1', so a second header insert into the same table fails on this
                    ' key.
                    .Name = "PrimaryKeyHD"

                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    '// As this Key is a Primary Key (and therefore also a Unique Key)
                    '// the Related Table and Related Column properties are left at the
                    '// default empty string value.

                    '// Then add the Columns to the new Key object.
                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)


                adoCAT.Tables.Append(adoTable)

                bAns = True

            Catch ex As Exception

                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()

            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the wide master table that keeps every SIF item field in one row: the vertical and
    ''' horizontal option columns, the note columns and two binary columns, Pictures and Complete.
    ''' SIF_Record is the primary key, and SIF_ID is related to the header's SIF_ID, so master rows
    ''' can only be written after header row 1 exists.
    ''' </summary>
    Public Function CreateSifMasterTable(ByVal tblNm As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNm) Then
                    adoCAT.Tables.Delete(tblNm)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNm
                    ' SIF_Item and SIF_ID are integers, the money-like fields below use
                    ' adCurrency, SIF_QT is the only adDouble column, and the rest are text,
                    ' either adVarWChar sized from cSif or adLongVarWChar.
                    .Columns.Append(cSif.SIF_Item, ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adInteger, 10)

                    ' SIF_Record is text of width 10 and is this table's primary key, so each
                    ' record's SIF_Record value has to be distinct.
                    .Columns.Append(cSif.SIF_Record, ADOX.DataTypeEnum.adVarWChar, 10)
                    .Columns.Append(cSif.SIF_PN, ADOX.DataTypeEnum.adVarWChar, cSif.FW_PN)
                    .Columns.Append(cSif.SIF_PD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_PD)
                    .Columns.Append(cSif.SIF_PC, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_PC)
                    .Columns.Append(cSif.SIF_QT, ADOX.DataTypeEnum.adDouble, cSif.FW_QT)

                    .Columns.Append(cSif.SIF_ON, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_ON)
                    .Columns.Append(cSif.SIF_OD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_OD)
                    .Columns.Append(cSif.SIF_ON_OD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_ON_OD)

                    ' These two fixed-name columns receive SIF_ON_H and SIF_OD_H from
                    ' InsertValueIntoSIFMasterTable, next to the vertical option values bound to
                    ' the cSif-named columns above.
                    .Columns.Append("Option_Code_Horizontal", ADOX.DataTypeEnum.adLongVarWChar, 255)
                    .Columns.Append("Option_Description_Horizontal", ADOX.DataTypeEnum.adLongVarWChar, 255)


                    .Columns.Append(cSif.SIF_OG, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_OG)
                    .Columns.Append(cSif.SIF_OL, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_OL)
                    .Columns.Append(cSif.SIF_AN, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_AN)
                    .Columns.Append(cSif.SIF_AD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_AD)

                    .Columns.Append(cSif.SIF_WT, ADOX.DataTypeEnum.adVarWChar, cSif.FW_WT)
                    .Columns.Append(cSif.SIF_WTE, ADOX.DataTypeEnum.adVarWChar, cSif.FW_WTE)
                    .Columns.Append(cSif.SIF_VO, ADOX.DataTypeEnum.adVarWChar, cSif.FW_VO)
                    .Columns.Append(cSif.SIF_VOE, ADOX.DataTypeEnum.adVarWChar, cSif.FW_VOE)
                    .Columns.Append(cSif.SIF_T1, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T1)
                    .Columns.Append(cSif.SIF_T2, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T2)
                    .Columns.Append(cSif.SIF_T3, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T3)
                    .Columns.Append(cSif.SIF_T4, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T4)
                    .Columns.Append(cSif.SIF_T5, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T5)
                    .Columns.Append(cSif.SIF_PE, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_PE)
                    .Columns.Append(cSif.SIF_MD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_MD)
                    .Columns.Append(cSif.SIF_ED, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_ED)
                    .Columns.Append(cSif.SIF_MC, ADOX.DataTypeEnum.adVarWChar, cSif.FW_MC)
                    .Columns.Append(cSif.SIF_QC, ADOX.DataTypeEnum.adVarWChar, cSif.FW_QC)
                    .Columns.Append(cSif.SIF_PL, ADOX.DataTypeEnum.adCurrency, cSif.FW_PL)
                    .Columns.Append(cSif.SIF_PLE, ADOX.DataTypeEnum.adCurrency, cSif.FW_PLE)
                    ' Both discount columns take their size from FW_PLE, the same constant as the
                    ' column above them.
                    .Columns.Append(cSif.SIF_DISC, ADOX.DataTypeEnum.adCurrency, cSif.FW_PLE)
                    .Columns.Append(cSif.SIF_DISCE, ADOX.DataTypeEnum.adCurrency, cSif.FW_PLE)


                    .Columns.Append(cSif.SIF_PZ, ADOX.DataTypeEnum.adVarWChar, cSif.FW_PZ)
                    .Columns.Append(cSif.SIF_SM, ADOX.DataTypeEnum.adVarWChar, cSif.FW_SM)
                    .Columns.Append(cSif.SIF_SP, ADOX.DataTypeEnum.adCurrency, cSif.FW_SP)
                    .Columns.Append(cSif.SIF_SPE, ADOX.DataTypeEnum.adCurrency, cSif.FW_SPE)
                    .Columns.Append(cSif.SIF_PP, ADOX.DataTypeEnum.adVarWChar, cSif.FW_PP)
                    .Columns.Append(cSif.SIF_BP, ADOX.DataTypeEnum.adCurrency, cSif.FW_BP)
                    .Columns.Append(cSif.SIF_BPE, ADOX.DataTypeEnum.adCurrency, cSif.FW_BPE)
                    .Columns.Append(cSif.SIF_TA, ADOX.DataTypeEnum.adVarWChar, cSif.FW_TA)

                    ' Pictures and Complete are long binary columns. insertImage writes file bytes
                    ' into Pictures, while InsertValueIntoSIFMasterTable puts the literal '1' into
                    ' both.
                    .Columns.Append("Pictures", ADOX.DataTypeEnum.adLongVarBinary, cSif.FW_image)


                    .Columns.Append(cSif.SIF_IM, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_IM)
                    .Columns.Append(cSif.SIF_CM, ADOX.DataTypeEnum.adVarWChar, cSif.FW_CM)


                    .Columns.Append("Complete", ADOX.DataTypeEnum.adLongVarBinary, cSif.FW_image)
                    .Columns.Append(cSif.SIF_MP, ADOX.DataTypeEnum.adVarWChar, cSif.FW_MP)
                    .Columns.Append(cSif.SIF_MG, ADOX.DataTypeEnum.adCurrency, cSif.FW_MG)
                    .Columns.Append(cSif.SIF_MGE, ADOX.DataTypeEnum.adCurrency, cSif.FW_MGE)
                    .Columns.Append(cSif.SIF_CG, ADOX.DataTypeEnum.adVarWChar, cSif.FW_CG)
                    .Columns.Append(cSif.SIF_LL, ADOX.DataTypeEnum.adVarWChar, cSif.FW_LL)
                    .Columns.Append(cSif.SIF_TK, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_TK)
                    .Columns.Append(cSif.SIF_KW, ADOX.DataTypeEnum.adVarWChar, cSif.FW_KW)
                    .Columns.Append(cSif.SIF_SN, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_SN)
                    .Columns.Append(cSif.SIF_NL, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_NL)
                    .Columns.Append(cSif.SIF_NE, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_NE)
                    .Columns.Append(cSif.SIF_TC, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_TC)
                    .Columns.Append(cSif.SIF_EC, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_EC)
                    .Columns.Append(cSif.SIF_DE, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_DE)


                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeySIFMaster"

                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    '// As this Key is a Primary Key (and therefore also a Unique Key)
                    '// the Related Table and Related Column properties are left at the
                    '// default empty string value.

                    '// Then add the Columns to the new Key object.
                    .Columns.Append(cSif.SIF_Record, ADOX.DataTypeEnum.adVarWChar)
                End With

                ' Once this key is in place, a repeated SIF_Record in cSif makes
                ' InsertValueIntoSIFMasterTable stop at the second row with that value.
                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeySIFMaster"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    .RelatedTable = strSifHeadTable

                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adVarWChar)
                    ' SIF_ID here is related to SIF_ID in the header table, and every master row
                    ' carries the literal '1', so the header row with ID 1 has to be inserted
                    ' first.
                    .Columns("SIF_ID").RelatedColumn = "SIF_ID"
                End With

                adoTable.Keys.Append(adoKey)

                adoCAT.Tables.Append(adoTable)

                bAns = True

            Catch ex As Exception

                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()

            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the element table: the master's item fields without the option, note and binary
    ''' columns, keyed by SIF_Item, with Link_ID related to the header's SIF_ID. The option, note,
    ''' long-option and long-note tables relate their Link_ID to this table's SIF_Item, so it must
    ''' exist before they are created and its rows before theirs are inserted.
    ''' </summary>
    Public Function CreateSifElementTable(ByVal tblNm As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNm) Then
                    adoCAT.Tables.Delete(tblNm)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNm
                    .Columns.Append(cSif.SIF_Item, ADOX.DataTypeEnum.adInteger, 10)

                    ' Link_ID takes the place of the master's SIF_ID column and receives the
                    ' literal '1' from the insert.
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append(cSif.SIF_Record, ADOX.DataTypeEnum.adVarWChar, 10)
                    .Columns.Append(cSif.SIF_PN, ADOX.DataTypeEnum.adVarWChar, cSif.FW_PN)
                    .Columns.Append(cSif.SIF_PD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_PD)
                    .Columns.Append(cSif.SIF_PC, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_PC)
                    .Columns.Append(cSif.SIF_QT, ADOX.DataTypeEnum.adDouble, cSif.FW_QT)

                    .Columns.Append(cSif.SIF_WT, ADOX.DataTypeEnum.adVarWChar, cSif.FW_WT)
                    .Columns.Append(cSif.SIF_WTE, ADOX.DataTypeEnum.adVarWChar, cSif.FW_WTE)
                    .Columns.Append(cSif.SIF_VO, ADOX.DataTypeEnum.adVarWChar, cSif.FW_VO)
                    .Columns.Append(cSif.SIF_VOE, ADOX.DataTypeEnum.adVarWChar, cSif.FW_VOE)
                    .Columns.Append(cSif.SIF_T1, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T1)
                    .Columns.Append(cSif.SIF_T2, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T2)
                    .Columns.Append(cSif.SIF_T3, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T3)
                    .Columns.Append(cSif.SIF_T4, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T4)
                    .Columns.Append(cSif.SIF_T5, ADOX.DataTypeEnum.adVarWChar, cSif.FW_T5)
                    .Columns.Append(cSif.SIF_PE, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_PE)
                    .Columns.Append(cSif.SIF_MD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_MD)
                    .Columns.Append(cSif.SIF_ED, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_ED)
                    .Columns.Append(cSif.SIF_MC, ADOX.DataTypeEnum.adVarWChar, cSif.FW_MC)
                    .Columns.Append(cSif.SIF_QC, ADOX.DataTypeEnum.adVarWChar, cSif.FW_QC)
                    .Columns.Append(cSif.SIF_PL, ADOX.DataTypeEnum.adCurrency, cSif.FW_PL)
                    .Columns.Append(cSif.SIF_PLE, ADOX.DataTypeEnum.adCurrency, cSif.FW_PLE)
                    .Columns.Append(cSif.SIF_DISC, ADOX.DataTypeEnum.adCurrency, cSif.FW_PLE)
                    .Columns.Append(cSif.SIF_DISCE, ADOX.DataTypeEnum.adCurrency, cSif.FW_PLE)


                    .Columns.Append(cSif.SIF_PZ, ADOX.DataTypeEnum.adVarWChar, cSif.FW_PZ)
                    .Columns.Append(cSif.SIF_SM, ADOX.DataTypeEnum.adVarWChar, cSif.FW_SM)
                    .Columns.Append(cSif.SIF_SP, ADOX.DataTypeEnum.adCurrency, cSif.FW_SP)
                    .Columns.Append(cSif.SIF_SPE, ADOX.DataTypeEnum.adCurrency, cSif.FW_SPE)
                    .Columns.Append(cSif.SIF_PP, ADOX.DataTypeEnum.adVarWChar, cSif.FW_PP)
                    .Columns.Append(cSif.SIF_BP, ADOX.DataTypeEnum.adCurrency, cSif.FW_BP)
                    .Columns.Append(cSif.SIF_BPE, ADOX.DataTypeEnum.adCurrency, cSif.FW_BPE)
                    .Columns.Append(cSif.SIF_TA, ADOX.DataTypeEnum.adVarWChar, cSif.FW_TA)
                    .Columns.Append(cSif.SIF_IM, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_IM)
                    .Columns.Append(cSif.SIF_CM, ADOX.DataTypeEnum.adVarWChar, cSif.FW_CM)
                    .Columns.Append(cSif.SIF_MP, ADOX.DataTypeEnum.adVarWChar, cSif.FW_MP)
                    .Columns.Append(cSif.SIF_MG, ADOX.DataTypeEnum.adCurrency, cSif.FW_MG)
                    .Columns.Append(cSif.SIF_MGE, ADOX.DataTypeEnum.adCurrency, cSif.FW_MGE)
                    .Columns.Append(cSif.SIF_CG, ADOX.DataTypeEnum.adVarWChar, cSif.FW_CG)
                    .Columns.Append(cSif.SIF_LL, ADOX.DataTypeEnum.adVarWChar, cSif.FW_LL)
                    .Columns.Append(cSif.SIF_TK, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_TK)
                    .Columns.Append(cSif.SIF_KW, ADOX.DataTypeEnum.adVarWChar, cSif.FW_KW)
                    .Columns.Append(cSif.SIF_SN, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_SN)
                    .Columns.Append(cSif.SIF_NL, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_NL)
                    .Columns.Append(cSif.SIF_NE, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_NE)
                    .Columns.Append(cSif.SIF_TC, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_TC)
                    .Columns.Append(cSif.SIF_EC, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_EC)
                    .Columns.Append(cSif.SIF_DE, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_DE)


                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeySIF"

                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    '// As this Key is a Primary Key (and therefore also a Unique Key)
                    '// the Related Table and Related Column properties are left at the
                    '// default empty string value.

                    '// Then add the Columns to the new Key object.
                    .Columns.Append(cSif.SIF_Item, ADOX.DataTypeEnum.adVarWChar)
                End With

                ' With SIF_Item as the key, each item number has to be unique across cSif's
                ' records. The option and note inserts copy that same number into their Link_ID.
                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeySIF"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    .RelatedTable = strSifHeadTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    ' Link_ID is related to the header's SIF_ID, so element rows also depend on
                    ' header row 1.
                    .Columns("Link_ID").RelatedColumn = "SIF_ID"
                End With

                adoTable.Keys.Append(adoKey)

                adoCAT.Tables.Append(adoTable)

                bAns = True

            Catch ex As Exception

                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()

            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the short-option table with an integer ID key, an integer Link_ID and four option
    ''' columns named from cSif. The foreign key relates Link_ID to SIF_Item in strElementTable, so
    ''' each option row has to point at an existing element row.
    ''' </summary>
    Public Function CreateSifOptionTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    ' ID is the primary key. InsertValueIntoOptionTable fills it from a running
                    ' counter so that it stays unique across all records.
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    ' Here SIF_ON is adVarWChar sized FW_ON, while the long-option table keeps a
                    ' column of the same name as long text sized FW_ON_H.
                    .Columns.Append(cSif.SIF_ON, ADOX.DataTypeEnum.adVarWChar, cSif.FW_ON)
                    .Columns.Append(cSif.SIF_OD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_OD)
                    .Columns.Append(cSif.SIF_OG, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_OG)
                    ' This column gets a fixed size of 20 rather than a width from cSif.
                    .Columns.Append(cSif.SIF_OL, ADOX.DataTypeEnum.adLongVarWChar, 20)
                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyOpt"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyOpt"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    ' The related table is strElementTable, not the header, so the element table
                    ' has to be created before this one.
                    .RelatedTable = strElementTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    ' The related column's name comes from cSif.SIF_Item, so it follows whatever
                    ' name CreateSifElementTable used for its key column.
                    .Columns("Link_ID").RelatedColumn = cSif.SIF_Item
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the short-note table with an integer ID key, an integer Link_ID related to
    ''' SIF_Item in strElementTable, and two note columns named and sized from cSif.
    ''' </summary>
    Public Function CreateSifNoteTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    ' ID is filled by InsertValueIntoNoteTable from a counter that runs across all
                    ' records, which keeps the primary key unique.
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append(cSif.SIF_AN, ADOX.DataTypeEnum.adVarWChar, cSif.FW_AN)
                    .Columns.Append(cSif.SIF_AD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_AD)

                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyNT"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyNT"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    ' Like the option table, notes hang off element rows, so strElementTable must
                    ' already exist.
                    .RelatedTable = strElementTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("Link_ID").RelatedColumn = cSif.SIF_Item
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the totals table with an ID key, a SIF_ID related to the header, and fifteen total
    ''' columns. Thirteen of them are text of width 30 and the two option summaries are long text,
    ''' so totals are stored as text, and InsertValueIntoSifTotalTable turns its two computed sums
    ''' into text before binding them.
    ''' </summary>
    Public Function CreateSifTotalTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    ' This table uses the column name SIF_ID, like the master, rather than
                    ' Link_ID, and it is related to SIF_ID in the header below.
                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adInteger, 10)

                    ' A width of 30 caps each stored total at 30 characters, which is ample for a
                    ' formatted number such as "123456.78".
                    .Columns.Append(cSif.SIF_TotalVO, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalWT, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalTL, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalDisc, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalTS, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalSM, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalTP, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalPP, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalMG, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalMP, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalAdd, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.SIF_TotalTS_Order, ADOX.DataTypeEnum.adVarWChar, 30)
                    .Columns.Append(cSif.Sif_TotalTP_Order, ADOX.DataTypeEnum.adVarWChar, 30)
                    ' The option code and description summaries are long text because they can
                    ' hold more than a single value.
                    .Columns.Append(cSif.SIF_TotalOptions, ADOX.DataTypeEnum.adLongVarWChar, 255)
                    .Columns.Append(cSif.SIF_TotalOptionDescr, ADOX.DataTypeEnum.adLongVarWChar, 255)

                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyTT"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyTT"
                    .Type = ADOX.KeyTypeEnum.adKeyForeign
                    ' The totals row links to the header's SIF_ID, so header row 1 has to be
                    ' inserted before the totals row.
                    .RelatedTable = strSifHeadTable

                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("SIF_ID").RelatedColumn = "SIF_ID"
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the long-option table, shaped like the option table but without its fourth option
    ''' column. Its three option columns are long text sized by the _H widths from cSif.
    ''' InsertValueIntoLongOptionTable writes one row per element that has a horizontal option code,
    ''' and the foreign key relates Link_ID to SIF_Item in strElementTable.
    ''' </summary>
    Public Function CreateSifLongOptionTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    ' The _H widths size these columns; they hold the horizontal option values
                    ' bound by InsertValueIntoLongOptionTable.
                    .Columns.Append(cSif.SIF_ON, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_ON_H)
                    .Columns.Append(cSif.SIF_OD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_OD_H)
                    .Columns.Append(cSif.SIF_OG, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_OG_H)

                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyLOP"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyLOP"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    ' As with the short-option table, rows here must point at an existing element
                    ' SIF_Item.
                    .RelatedTable = strElementTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("Link_ID").RelatedColumn = cSif.SIF_Item
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the long-note table: an ID key, a Link_ID related to SIF_Item in strElementTable,
    ''' and two long-text note columns sized by the _H widths, filled by
    ''' InsertValueIntoLongNoteTable from SIF_AN_H and SIF_AD_H.
    ''' </summary>
    Public Function CreateSifLongNoteTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    ' The same cSif column names as the short-note table, but long text with the
                    ' _H widths.
                    .Columns.Append(cSif.SIF_AN, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_AN_H)
                    .Columns.Append(cSif.SIF_AD, ADOX.DataTypeEnum.adLongVarWChar, cSif.FW_AD_H)


                End With
                '// Create a new Key object.

                With adoKey
                    .Name = "PrimaryKeyLNT"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    '// As this Key is a Primary Key (and therefore also a Unique Key)
                    '// the Related Table and Related Column properties are left at the
                    '// default empty string value.

                    '// Then add the Columns to the new Key object.
                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyLNT"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    .RelatedTable = strElementTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("Link_ID").RelatedColumn = cSif.SIF_Item
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the single-row CIF master table with a CIF_ID key, a SIF_ID related to the header,
    ''' every cCif field, and two combined columns, Sold_City_State_Zip and Ship_City_State_Zip. The
    ''' add-charge, salesman and dealer fields that also have their own tables are stored here as
    ''' long-text columns, which receive the _X values from InsertValueIntoCifMasterTable.
    ''' </summary>
    Public Function CreateCifMasterTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    ' CIF_ID is the primary key and receives the literal '1' on insert, so this
                    ' table holds one row per run.
                    .Columns.Append("CIF_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append(cCif.CIF_CO, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_CO)
                    .Columns.Append(cCif.CIF_PT, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PT)
                    .Columns.Append(cCif.CIF_PA, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PA)
                    .Columns.Append(cCif.CIF_PR, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PR)
                    .Columns.Append(cCif.CIF_OT, ADOX.DataTypeEnum.adVarWChar, cCif.FW_OT)

                    .Columns.Append(cCif.CIF_AB, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_AB)
                    .Columns.Append(cCif.CIF_CP, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_CP)
                    .Columns.Append(cCif.CIF_RD, ADOX.DataTypeEnum.adVarWChar, cCif.FW_RD)
                    .Columns.Append(cCif.CIF_RI, ADOX.DataTypeEnum.adVarWChar, cCif.FW_RI)
                    .Columns.Append(cCif.CIF_DB, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DB)
                    .Columns.Append(cCif.CIF_AX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_AX)
                    ' AX, AXN and AXS all take their width from FW_AX.
                    .Columns.Append(cCif.CIF_AXN, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_AX)

                    .Columns.Append(cCif.CIF_AXS, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_AX)
                    .Columns.Append(cCif.CIF_KX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_KX)
                    .Columns.Append(cCif.CIF_LX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_LX)
                    .Columns.Append(cCif.CIF_UX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_UX)
                    .Columns.Append(cCif.CIF_VX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_VX)


                    .Columns.Append(cCif.CIF_DC, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DC)
                    .Columns.Append(cCif.CIF_D1, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_D1)
                    ' Here the column is named by CIF_D234, while CreateCifTable names its
                    ' matching column CIF_DX; both are sized by FW_DX.
                    .Columns.Append(cCif.CIF_D234, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_DX)
                    .Columns.Append(cCif.CIF_D5, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_D5)
                    .Columns.Append(cCif.CIF_D6, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D6)
                    .Columns.Append(cCif.CIF_D7, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D7)
                    ' The insert fills this fixed-name column with D5, D6 and D7 joined into one
                    ' string rather than from a single cCif field.
                    .Columns.Append("Sold_City_State_Zip", ADOX.DataTypeEnum.adLongVarWChar, 255)

                    .Columns.Append(cCif.CIF_D8, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D8)
                    .Columns.Append(cCif.CIF_D9, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D9)
                    .Columns.Append(cCif.CIF_DP, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DP)
                    .Columns.Append(cCif.CIF_DF, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DF)
                    .Columns.Append(cCif.CIF_PC, ADOX.DataTypeEnum.adVarWChar, cCif.FW_PC)
                    .Columns.Append(cCif.CIF_P1, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_P1)
                    .Columns.Append(cCif.CIF_P234, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PX)
                    .Columns.Append(cCif.CIF_P5, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_P5)
                    .Columns.Append(cCif.CIF_P6, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P6)
                    .Columns.Append(cCif.CIF_P7, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P7)

                    ' Filled the same way as Sold_City_State_Zip, but from P5, P6 and P7.
                    .Columns.Append("Ship_City_State_Zip", ADOX.DataTypeEnum.adLongVarWChar, 255)

                    .Columns.Append(cCif.CIF_P8, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P8)
                    .Columns.Append(cCif.CIF_P9, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P9)
                    .Columns.Append(cCif.CIF_PP, ADOX.DataTypeEnum.adVarWChar, cCif.FW_PP)
                    .Columns.Append(cCif.CIF_PF, ADOX.DataTypeEnum.adVarWChar, cCif.FW_PF)
                    .Columns.Append(cCif.CIF_TN, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_TN)
                    .Columns.Append(cCif.CIF_SN, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_SN)


                End With
                '// Create a new Key object.
                With adoKey
                    ' The primary key on CIF_ID allows only one row per ID, and the insert always
                    ' uses '1'.
                    .Name = "PrimaryKeyCIFMaster"

                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    '// As this Key is a Primary Key (and therefore also a Unique Key)
                    '// the Related Table and Related Column properties are left at the
                    '// default empty string value.

                    '// Then add the Columns to the new Key object.
                    .Columns.Append("CIF_ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyCIFMaster"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    ' The master links to the header through SIF_ID, so header row 1 must exist
                    ' before InsertValueIntoCifMasterTable runs.
                    .RelatedTable = strSifHeadTable

                    .Columns.Append("SIF_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("SIF_ID").RelatedColumn = "SIF_ID"
                End With

                adoTable.Keys.Append(adoKey)

                adoCAT.Tables.Append(adoTable)

                bAns = True

            Catch ex As Exception

                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()

            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the CIF table: like the CIF master but without the add-charge, salesman, dealer
    ''' and combined-address columns, with ID as the key and Link_ID related to the header's SIF_ID.
    ''' The salesman and dealer tables relate their Link_ID to this table's ID, so this table has to
    ''' be created and filled before them.
    ''' </summary>
    Public Function CreateCifTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append(cCif.CIF_CO, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_CO)
                    .Columns.Append(cCif.CIF_PT, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PT)
                    .Columns.Append(cCif.CIF_PA, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PA)
                    .Columns.Append(cCif.CIF_PR, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PR)
                    .Columns.Append(cCif.CIF_OT, ADOX.DataTypeEnum.adVarWChar, cCif.FW_OT)

                    .Columns.Append(cCif.CIF_AB, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_AB)
                    .Columns.Append(cCif.CIF_CP, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_CP)
                    .Columns.Append(cCif.CIF_RD, ADOX.DataTypeEnum.adVarWChar, cCif.FW_RD)
                    .Columns.Append(cCif.CIF_RI, ADOX.DataTypeEnum.adVarWChar, cCif.FW_RI)
                    .Columns.Append(cCif.CIF_DB, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DB)

                    .Columns.Append(cCif.CIF_DC, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DC)
                    .Columns.Append(cCif.CIF_D1, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_D1)
                    ' The column name comes from CIF_DX; InsertValueIntoCifTable binds the
                    ' CIF_D234 value into it. The same holds for CIF_PX and CIF_P234 further down.
                    .Columns.Append(cCif.CIF_DX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_DX)
                    .Columns.Append(cCif.CIF_D5, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_D5)
                    .Columns.Append(cCif.CIF_D6, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D6)
                    .Columns.Append(cCif.CIF_D7, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D7)
                    .Columns.Append(cCif.CIF_D8, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D8)
                    .Columns.Append(cCif.CIF_D9, ADOX.DataTypeEnum.adVarWChar, cCif.FW_D9)
                    .Columns.Append(cCif.CIF_DP, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DP)
                    .Columns.Append(cCif.CIF_DF, ADOX.DataTypeEnum.adVarWChar, cCif.FW_DF)
                    .Columns.Append(cCif.CIF_PC, ADOX.DataTypeEnum.adVarWChar, cCif.FW_PC)
                    .Columns.Append(cCif.CIF_P1, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_P1)
                    .Columns.Append(cCif.CIF_PX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_PX)
                    .Columns.Append(cCif.CIF_P5, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_P5)
                    .Columns.Append(cCif.CIF_P6, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P6)
                    .Columns.Append(cCif.CIF_P7, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P7)
                    .Columns.Append(cCif.CIF_P8, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P8)
                    .Columns.Append(cCif.CIF_P9, ADOX.DataTypeEnum.adVarWChar, cCif.FW_P9)
                    .Columns.Append(cCif.CIF_PP, ADOX.DataTypeEnum.adVarWChar, cCif.FW_PP)
                    .Columns.Append(cCif.CIF_PF, ADOX.DataTypeEnum.adVarWChar, cCif.FW_PF)
                    .Columns.Append(cCif.CIF_TN, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_TN)
                    .Columns.Append(cCif.CIF_SN, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_SN)


                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyCIF"

                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    '// As this Key is a Primary Key (and therefore also a Unique Key)
                    '// the Related Table and Related Column properties are left at the
                    '// default empty string value.

                    '// Then add the Columns to the new Key object.
                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyCIF"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    ' Like the CIF master, rows here link to the header's SIF_ID.
                    .RelatedTable = strSifHeadTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("Link_ID").RelatedColumn = "SIF_ID"
                End With

                adoTable.Keys.Append(adoKey)

                adoCAT.Tables.Append(adoTable)

                bAns = True

            Catch ex As Exception

                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()

            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the salesman table with an ID key, a Link_ID related to ID in strCifTable, and the
    ''' CIF_KX and CIF_LX columns. Each row written by InsertValueIntoCifsalesmanTable carries
    ''' Link_ID '1', so it needs CIF table row 1.
    ''' </summary>
    Public Function CreateCifSalesManTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append(cCif.CIF_KX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_KX)
                    ' In the CIF master CIF_LX is long text; here it is adVarWChar with the same
                    ' FW_LX width.
                    .Columns.Append(cCif.CIF_LX, ADOX.DataTypeEnum.adVarWChar, cCif.FW_LX)


                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyCSales"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyCSales"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    ' The related table is strCifTable, the detail table, not the CIF master.
                    .RelatedTable = strCifTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("Link_ID").RelatedColumn = "ID"
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function
    ''' <summary>
    ''' Recreates the dealer table with the same layout and relation as the salesman table, holding
    ''' the CIF_UX and CIF_VX columns, with Link_ID related to ID in strCifTable.
    ''' </summary>
    Public Function CreateCifDealerTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)

                    .Columns.Append(cCif.CIF_UX, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_UX)
                    .Columns.Append(cCif.CIF_VX, ADOX.DataTypeEnum.adVarWChar, cCif.FW_VX)


                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyCDealer"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyCDealer"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    ' Dealer rows, like salesman rows, depend on CIF table row 1 through this
                    ' relation.
                    .RelatedTable = strCifTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("Link_ID").RelatedColumn = "ID"
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function

    ''' <summary>
    ''' Recreates the add-charge table with an ID key, a Link_ID related to the header's SIF_ID, and
    ''' the CIF_AX, CIF_AXN and CIF_AXS columns. Unlike the salesman and dealer tables, it hangs off
    ''' the header rather than the CIF table.
    ''' </summary>
    Public Function CreateCifAddChargeTable(ByVal tblNM As String) As Boolean
        If OpenADOConnection() = True Then
            Try
                If TableExists(tblNM) Then
                    adoCAT.Tables.Delete(tblNM)
                End If

                adoTable = New ADOX.Table
                With adoTable
                    .Name = tblNM
                    .Columns.Append("ID", ADOX.DataTypeEnum.adInteger, 10)
                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adInteger, 10)


                    ' CIF_AX is currency here, while the CIF master stores the column of the same
                    ' name as long text.
                    .Columns.Append(cCif.CIF_AX, ADOX.DataTypeEnum.adCurrency, cCif.FW_AX)
                    .Columns.Append(cCif.CIF_AXN, ADOX.DataTypeEnum.adVarWChar, cCif.FW_AX)

                    .Columns.Append(cCif.CIF_AXS, ADOX.DataTypeEnum.adLongVarWChar, cCif.FW_AX)

                End With
                '// Create a new Key object.
                With adoKey
                    .Name = "PrimaryKeyCADD"
                    .Type = ADOX.KeyTypeEnum.adKeyPrimary

                    .Columns.Append("ID", ADOX.DataTypeEnum.adVarWChar)
                End With

                adoTable.Keys.Append(adoKey)
                '// Create another ne Key object.
                adoKey = Nothing
                adoKey = New ADOX.Key

                With adoKey
                    .Name = "ForeignKeyCADD"

                    .Type = ADOX.KeyTypeEnum.adKeyForeign

                    .RelatedTable = strSifHeadTable

                    .Columns.Append("Link_ID", ADOX.DataTypeEnum.adVarWChar)
                    .Columns("Link_ID").RelatedColumn = "SIF_ID"
                End With

                adoTable.Keys.Append(adoKey)
                adoCAT.Tables.Append(adoTable)
                bAns = True

            Catch ex As Exception
                strErr = ex.Message & Chr(13) & ex.ToString
                bAns = False
            Finally
                CloseADOConnection()
            End Try
            Return bAns
        End If
    End Function

    'Adds the next positional value of the current command as text
    Private Sub AddValueParameter(ByVal value As String)
        ' OleDb ignores the "?" name and binds strictly by order of addition, so each caller must
        ' add its values in the order its ? marks appear. If() turns Nothing into "", so a missing
        ' value is stored as an empty string, not as a database Null. Callers also pass Integers,
        ' such as counters; VB converts them to text on the way in, so 3 becomes "3".
        OleDbComm.Parameters.AddWithValue("?", If(value, ""))
    End Sub

    ''' <summary>
    ''' Writes the single header row. SIF_ID is the literal '1', which every child table's link
    ''' column reuses, and the six placeholders take SIF_SF, SIF_ST, SIF_DT, SIF_TM, SIF_CNM and
    ''' SIF_FP from cSif.SifHeader in that order. It returns True after the insert and False with
    ''' strErr set on any exception.
    ''' </summary>
    Public Function InsertValueIntoHeadTable(ByVal tblName As String) As Boolean

        ' A new connection is made on each call and closed in Finally, so no connection is held
        ' between insert methods.
        OleDbConn = New OleDb.OleDbConnection(strDbSource)

        Try
            OleDbConn.Open()
            ' Inside With cSif, names such as .SIF_ST are column names, while .SifHeader.SIF_ST
            ' and similar names are the values for those columns.
            With cSif
                SQLstr = "INSERT INTO " & tblName & " (" & _
                         "SIF_ID, " & _
                         "SIF_Name, " & _
                         .SIF_ST & ", " & _
                         .SIF_DT & ", " & _
                         .SIF_TM & ", " & _
                         .SIF_CNM & ", " & _
                         .SIF_FP & _
                         ") VALUES ('1', ?, ?, ?, ?, ?, ?)"


                ' OleDbComm has to be created before any AddValueParameter call, because
                ' AddValueParameter adds to whatever command OleDbComm currently holds.
                OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                AddValueParameter(.SifHeader.SIF_SF)
                AddValueParameter(.SifHeader.SIF_ST)
                AddValueParameter(.SifHeader.SIF_DT)
                AddValueParameter(.SifHeader.SIF_TM)
                AddValueParameter(.SifHeader.SIF_CNM)
                AddValueParameter(.SifHeader.SIF_FP)
                iCount = OleDbComm.ExecuteNonQuery()
            End With
            ' Reached only when both the open and the insert succeed.
            bAns = True

        Catch ex As Exception

            ' Two carriage returns put a blank line between the short message and the full text,
            ' unlike the single Chr(13) the Create methods use.
            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally

            ' Close does not throw on a connection that never opened, so Finally can call it even
            ' when Open failed.
            OleDbConn.Close()
        End Try
        Return bAns
    End Function
    ''' <summary>
    ''' For each record whose SIF_IM path is non-empty and names an existing file, reads the whole
    ''' file into a byte array and runs a separate INSERT that sets only the Pictures column.
    ''' Records with an empty path or a missing file are skipped without any notice. When it
    ''' finishes, the result is True.
    ''' </summary>
    Public Function insertImage(ByVal tblName As String) As Boolean
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        ' The Try has no Catch, so a failure to open the database or read a file surfaces to the
        ' caller.
        Dim sPicturePath As String
        Try
            OleDbConn.Open()
            With cSif
                ' The loop runs from 0 through SifRecords inclusive, so SifRecords is the last
                ' record index: a value of 2 visits records 0, 1 and 2.
                For Id = 0 To .SifRecords
                    'Insert image into the table
                    sPicturePath = .SifValue(Id).SIF_IM
                    If sPicturePath <> "" Then
                        If File.Exists(sPicturePath) Then
                            ' FileShare.Read lets other readers keep the file open while its bytes
                            ' are taken.
                            Dim fs As New FileStream(sPicturePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                            Dim sr As New StreamReader(fs)
                            ' An upper bound of fs.Length - 1 gives exactly fs.Length bytes: a
                            ' 5,000-byte file gets indexes 0 to 4,999, and an empty file gets a
                            ' zero-length array.
                            Dim content(fs.Length - 1) As Byte
                            fs.Read(content, 0, fs.Length)
                            SQLstr = "INSERT INTO " & tblName & " (Pictures) VALUES(?)"
                            OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                            ' The parameter is typed Binary, sized to the file length, and given
                            ' the byte array directly, unlike the text parameters that
                            ' AddValueParameter adds.
                            OleDbComm.Parameters.Add("@Pic", OleDb.OleDbType.Binary, fs.Length).Value = content
                            ' Closing the StreamReader also closes the FileStream it wraps; the
                            ' bytes are already in content, so the insert below no longer needs
                            ' the file.
                            sr.Close()
                            OleDbComm.ExecuteNonQuery()
                        End If
                    End If
                Next
            End With
        Finally
            OleDbConn.Close()
        End Try
        ' Reached only when no exception escaped the loop, so a normal return always yields True.
        Return True
    End Function
    ''' <summary>
    ''' Inserts one master row per record, 0 through SifRecords, each with 59 columns and 56
    ''' placeholders. SIF_ID, Pictures and Complete get the literal '1' in the VALUES list and take
    ''' no parameter. It returns True after all rows and False with strErr set at the first failure.
    ''' </summary>
    Public Function InsertValueIntoSIFMasterTable(ByVal tblName As String) As Boolean
        Dim i As Integer
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cSif
                For i = 0 To cSif.SifRecords
                    ' In VALUES the literals stand at positions 2, 43 and 46, matching SIF_ID,
                    ' Pictures and Complete in the column list. Adding or moving a column means
                    ' changing the column list, the VALUES list and the AddValueParameter calls
                    ' together.
                    SQLstr = "INSERT INTO " & tblName & " (" & .SIF_Item & _
                    ", SIF_ID, " & .SIF_Record & _
                    ", " & .SIF_PN & ", " & .SIF_PD & _
                    ", " & .SIF_PC & ", " & .SIF_QT & _
                    ", " & .SIF_ON & ", " & .SIF_OD & _
                    ", " & .SIF_ON_OD & _
                    ", Option_Code_Horizontal, Option_Description_Horizontal, " & _
                    .SIF_OG & ", " & .SIF_OL & _
                    ", " & .SIF_AN & ", " & .SIF_AD & ", " & _
                    .SIF_WT & ", " & .SIF_WTE & ", " & _
                    .SIF_VO & ", " & .SIF_VOE & ", " & _
                    .SIF_T1 & ", " & .SIF_T2 & ", " & _
                    .SIF_T3 & ", " & .SIF_T4 & ", " & _
                    .SIF_T5 & ", " & .SIF_PE & ", " & _
                    .SIF_MD & ", " & .SIF_ED & ", " & _
                    .SIF_MC & ", " & .SIF_QC & ", " & _
                    .SIF_PL & ", " & .SIF_PLE & ", " & _
                    .SIF_DISC & ", " & .SIF_DISCE & ", " & _
                    .SIF_PZ & ", " & .SIF_SM & ", " & _
                    .SIF_SP & ", " & .SIF_SPE & ", " & _
                    .SIF_PP & ", " & .SIF_BP & ", " & _
                    .SIF_BPE & ", " & .SIF_TA & _
                    ", Pictures, " & .SIF_IM & ", " & _
                    .SIF_CM & ", Complete," & .SIF_MP & ", " & _
                    .SIF_MG & ", " & .SIF_MGE & ", " & _
                    .SIF_CG & ", " & .SIF_LL & ", " & _
                    .SIF_TK & ", " & .SIF_KW & ", " & _
                    .SIF_SN & ", " & .SIF_NL & ", " & _
                    .SIF_NE & ", " & .SIF_TC & ", " & _
                    .SIF_EC & ", " & .SIF_DE & _
                    ") VALUES (?, '1', ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, '1', ?, ?, '1', ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?)"

                    OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                    ' The bindings follow the placeholders in order, skipping the three literal
                    ' positions; for example, the second call fills the third column, SIF_Record.
                    AddValueParameter(.SifValue(i).SIF_Item)
                    AddValueParameter(.SifValue(i).SIF_Record)
                    AddValueParameter(.SifValue(i).SIF_PN)
                    AddValueParameter(.SifValue(i).SIF_PD)
                    AddValueParameter(.SifValue(i).SIF_PC)
                    AddValueParameter(.SifValue(i).SIF_QT)
                    ' The master takes the _V forms for the vertical option and note columns and,
                    ' for the two horizontal columns, SIF_ON_H and SIF_OD_H, so one row carries
                    ' both layouts.
                    AddValueParameter(.SifValue(i).SIF_ON_V)
                    AddValueParameter(.SifValue(i).SIF_OD_V)
                    AddValueParameter(.SifValue(i).SIF_ON_OD_V)
                    AddValueParameter(.SifValue(i).SIF_ON_H)
                    AddValueParameter(.SifValue(i).SIF_OD_H)
                    AddValueParameter(.SifValue(i).SIF_OG_V)
                    AddValueParameter(.SifValue(i).SIF_OL_V)
                    AddValueParameter(.SifValue(i).SIF_AN_V)
                    AddValueParameter(.SifValue(i).SIF_AD_V)
                    AddValueParameter(.SifValue(i).SIF_WT)
                    AddValueParameter(.SifValue(i).SIF_WTE)
                    AddValueParameter(.SifValue(i).SIF_VO)
                    AddValueParameter(.SifValue(i).SIF_VOE)
                    AddValueParameter(.SifValue(i).SIF_T1)
                    AddValueParameter(.SifValue(i).SIF_T2)
                    AddValueParameter(.SifValue(i).SIF_T3)
                    AddValueParameter(.SifValue(i).SIF_T4)
                    AddValueParameter(.SifValue(i).SIF_T5)
                    AddValueParameter(.SifValue(i).SIF_PE)
                    AddValueParameter(.SifValue(i).SIF_MD)
                    AddValueParameter(.SifValue(i).SIF_ED)
                    AddValueParameter(.SifValue(i).SIF_MC)
                    AddValueParameter(.SifValue(i).SIF_QC)
                    AddValueParameter(.SifValue(i).SIF_PL)
                    AddValueParameter(.SifValue(i).SIF_PLE)
                    AddValueParameter(.SifValue(i).SIF_DISC)
                    AddValueParameter(.SifValue(i).SIF_DISCE)
                    AddValueParameter(.SifValue(i).SIF_PZ)
                    AddValueParameter(.SifValue(i).SIF_SM)
                    AddValueParameter(.SifValue(i).SIF_SP)
                    AddValueParameter(.SifValue(i).SIF_SPE)
                    AddValueParameter(.SifValue(i).SIF_PP)
                    AddValueParameter(.SifValue(i).SIF_BP)
                    AddValueParameter(.SifValue(i).SIF_BPE)
                    AddValueParameter(.SifValue(i).SIF_TA)
                    ' SIF_IM is bound as text here; the bytes of the file it names are written
                    ' only by insertImage.
                    AddValueParameter(.SifValue(i).SIF_IM)
                    AddValueParameter(.SifValue(i).SIF_CM)
                    AddValueParameter(.SifValue(i).SIF_MP)
                    AddValueParameter(.SifValue(i).SIF_MG)
                    AddValueParameter(.SifValue(i).SIF_MGE)
                    AddValueParameter(.SifValue(i).SIF_CG)
                    AddValueParameter(.SifValue(i).SIF_LL)
                    AddValueParameter(.SifValue(i).SIF_TK)
                    AddValueParameter(.SifValue(i).SIF_KW)
                    AddValueParameter(.SifValue(i).SIF_SN)
                    AddValueParameter(.SifValue(i).SIF_NL)
                    AddValueParameter(.SifValue(i).SIF_NE)
                    AddValueParameter(.SifValue(i).SIF_TC)
                    AddValueParameter(.SifValue(i).SIF_EC)
                    AddValueParameter(.SifValue(i).SIF_DE)
                    ' No transaction is opened, so rows inserted before a failing record stay in
                    ' the table after the Catch returns False.
                    iCount = OleDbComm.ExecuteNonQuery()
                Next

            End With

            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally

            OleDbConn.Close()
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Builds the same statement and binds the same values as InsertValueIntoSIFElementTable: one
    ''' element row per record, 48 columns and 47 placeholders, with Link_ID set to the literal '1'.
    ''' </summary>
    Public Function Copy_InsertValueIntoSIFElementTable(ByVal tblName As String) As Boolean
        Dim i As Integer
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cSif
                For i = 0 To cSif.SifRecords
                    SQLstr = "INSERT INTO " & tblName & " (" & .SIF_Item & _
                    ", Link_ID, " & .SIF_Record & _
                    ", " & .SIF_PN & ", " & .SIF_PD & _
                    ", " & .SIF_PC & ", " & .SIF_QT & _
                    ", " & .SIF_WT & ", " & _
                    .SIF_WTE & ", " & .SIF_VO & ", " & _
                    .SIF_VOE & ", " & .SIF_T1 & ", " & _
                    .SIF_T2 & ", " & .SIF_T3 & ", " & _
                    .SIF_T4 & ", " & .SIF_T5 & ", " & _
                    .SIF_PE & ", " & .SIF_MD & ", " & _
                    .SIF_ED & ", " & .SIF_MC & ", " & _
                    .SIF_QC & ", " & .SIF_PL & ", " & _
                    .SIF_PLE & ", " & .SIF_DISC & ", " & _
                    .SIF_DISCE & ", " & .SIF_PZ & ", " & _
                    .SIF_SM & ", " & .SIF_SP & ", " & _
                    .SIF_SPE & ", " & .SIF_PP & ", " & _
                    .SIF_BP & ", " & .SIF_BPE & ", " & _
                    .SIF_TA & ", " & .SIF_IM & ", " & _
                    .SIF_CM & ", " & .SIF_MP & ", " & _
                    .SIF_MG & ", " & .SIF_MGE & ", " & _
                    .SIF_CG & ", " & .SIF_LL & ", " & _
                    .SIF_TK & ", " & .SIF_KW & ", " & _
                    .SIF_SN & ", " & .SIF_NL & ", " & _
                    .SIF_NE & ", " & .SIF_TC & ", " & _
                    .SIF_EC & ", " & .SIF_DE & _
                    ") VALUES (?, '1', ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?)"


                    OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                    AddValueParameter(.SifValue(i).SIF_Item)
                    AddValueParameter(.SifValue(i).SIF_Record)
                    AddValueParameter(.SifValue(i).SIF_PN)
                    AddValueParameter(.SifValue(i).SIF_PD)
                    AddValueParameter(.SifValue(i).SIF_PC)
                    AddValueParameter(.SifValue(i).SIF_QT)
                    AddValueParameter(.SifValue(i).SIF_WT)
                    AddValueParameter(.SifValue(i).SIF_WTE)
                    AddValueParameter(.SifValue(i).SIF_VO)
                    AddValueParameter(.SifValue(i).SIF_VOE)
                    AddValueParameter(.SifValue(i).SIF_T1)
                    AddValueParameter(.SifValue(i).SIF_T2)
                    AddValueParameter(.SifValue(i).SIF_T3)
                    AddValueParameter(.SifValue(i).SIF_T4)
                    AddValueParameter(.SifValue(i).SIF_T5)
                    AddValueParameter(.SifValue(i).SIF_PE)
                    AddValueParameter(.SifValue(i).SIF_MD)
                    AddValueParameter(.SifValue(i).SIF_ED)
                    AddValueParameter(.SifValue(i).SIF_MC)
                    AddValueParameter(.SifValue(i).SIF_QC)
                    AddValueParameter(.SifValue(i).SIF_PL)
                    AddValueParameter(.SifValue(i).SIF_PLE)
                    AddValueParameter(.SifValue(i).SIF_DISC)
                    AddValueParameter(.SifValue(i).SIF_DISCE)
                    AddValueParameter(.SifValue(i).SIF_PZ)
                    AddValueParameter(.SifValue(i).SIF_SM)
                    AddValueParameter(.SifValue(i).SIF_SP)
                    AddValueParameter(.SifValue(i).SIF_SPE)
                    AddValueParameter(.SifValue(i).SIF_PP)
                    AddValueParameter(.SifValue(i).SIF_BP)
                    AddValueParameter(.SifValue(i).SIF_BPE)
                    AddValueParameter(.SifValue(i).SIF_TA)
                    AddValueParameter(.SifValue(i).SIF_IM)
                    AddValueParameter(.SifValue(i).SIF_CM)
                    AddValueParameter(.SifValue(i).SIF_MP)
                    AddValueParameter(.SifValue(i).SIF_MG)
                    AddValueParameter(.SifValue(i).SIF_MGE)
                    AddValueParameter(.SifValue(i).SIF_CG)
                    AddValueParameter(.SifValue(i).SIF_LL)
                    AddValueParameter(.SifValue(i).SIF_TK)
                    AddValueParameter(.SifValue(i).SIF_KW)
                    AddValueParameter(.SifValue(i).SIF_SN)
                    AddValueParameter(.SifValue(i).SIF_NL)
                    AddValueParameter(.SifValue(i).SIF_NE)
                    AddValueParameter(.SifValue(i).SIF_TC)
                    AddValueParameter(.SifValue(i).SIF_EC)
                    AddValueParameter(.SifValue(i).SIF_DE)
                    iCount = OleDbComm.ExecuteNonQuery()
                Next


            End With

            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally

            OleDbConn.Close()
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Inserts one element row per record, 0 through SifRecords, with 48 columns and 47
    ''' placeholders. Link_ID is the literal '1', so every element joins header row 1. Each record's
    ''' SIF_Item becomes this table's key and the Link_ID target for option and note rows, so this
    ''' has to run before those inserts.
    ''' </summary>
    Public Function InsertValueIntoSIFElementTable(ByVal tblName As String) As Boolean
        Dim i As Integer
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cSif
                For i = 0 To cSif.SifRecords
                    ' The second VALUES entry is the literal '1' for Link_ID; every other column,
                    ' starting with SIF_Item, takes a parameter in the same order as the column
                    ' list.
                    SQLstr = "INSERT INTO " & tblName & " (" & .SIF_Item & _
                    ", Link_ID, " & .SIF_Record & _
                    ", " & .SIF_PN & ", " & .SIF_PD & _
                    ", " & .SIF_PC & ", " & .SIF_QT & _
                    ", " & .SIF_WT & ", " & _
                    .SIF_WTE & ", " & .SIF_VO & ", " & _
                    .SIF_VOE & ", " & .SIF_T1 & ", " & _
                    .SIF_T2 & ", " & .SIF_T3 & ", " & _
                    .SIF_T4 & ", " & .SIF_T5 & ", " & _
                    .SIF_PE & ", " & .SIF_MD & ", " & _
                    .SIF_ED & ", " & .SIF_MC & ", " & _
                    .SIF_QC & ", " & .SIF_PL & ", " & _
                    .SIF_PLE & ", " & .SIF_DISC & ", " & _
                    .SIF_DISCE & ", " & .SIF_PZ & ", " & _
                    .SIF_SM & ", " & .SIF_SP & ", " & _
                    .SIF_SPE & ", " & .SIF_PP & ", " & _
                    .SIF_BP & ", " & .SIF_BPE & ", " & _
                    .SIF_TA & ", " & .SIF_IM & ", " & _
                    .SIF_CM & ", " & .SIF_MP & ", " & _
                    .SIF_MG & ", " & .SIF_MGE & ", " & _
                    .SIF_CG & ", " & .SIF_LL & ", " & _
                    .SIF_TK & ", " & .SIF_KW & ", " & _
                    .SIF_SN & ", " & .SIF_NL & ", " & _
                    .SIF_NE & ", " & .SIF_TC & ", " & _
                    .SIF_EC & ", " & .SIF_DE & _
                    ") VALUES (?, '1', ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                    "?, ?, ?, ?, ?, ?, ?, ?)"


                    OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                    AddValueParameter(.SifValue(i).SIF_Item)
                    AddValueParameter(.SifValue(i).SIF_Record)
                    AddValueParameter(.SifValue(i).SIF_PN)
                    AddValueParameter(.SifValue(i).SIF_PD)
                    AddValueParameter(.SifValue(i).SIF_PC)
                    AddValueParameter(.SifValue(i).SIF_QT)
                    AddValueParameter(.SifValue(i).SIF_WT)
                    AddValueParameter(.SifValue(i).SIF_WTE)
                    AddValueParameter(.SifValue(i).SIF_VO)
                    AddValueParameter(.SifValue(i).SIF_VOE)
                    AddValueParameter(.SifValue(i).SIF_T1)
                    AddValueParameter(.SifValue(i).SIF_T2)
                    AddValueParameter(.SifValue(i).SIF_T3)
                    AddValueParameter(.SifValue(i).SIF_T4)
                    AddValueParameter(.SifValue(i).SIF_T5)
                    AddValueParameter(.SifValue(i).SIF_PE)
                    AddValueParameter(.SifValue(i).SIF_MD)
                    AddValueParameter(.SifValue(i).SIF_ED)
                    AddValueParameter(.SifValue(i).SIF_MC)
                    AddValueParameter(.SifValue(i).SIF_QC)
                    AddValueParameter(.SifValue(i).SIF_PL)
                    AddValueParameter(.SifValue(i).SIF_PLE)
                    AddValueParameter(.SifValue(i).SIF_DISC)
                    AddValueParameter(.SifValue(i).SIF_DISCE)
                    AddValueParameter(.SifValue(i).SIF_PZ)
                    AddValueParameter(.SifValue(i).SIF_SM)
                    AddValueParameter(.SifValue(i).SIF_SP)
                    AddValueParameter(.SifValue(i).SIF_SPE)
                    AddValueParameter(.SifValue(i).SIF_PP)
                    AddValueParameter(.SifValue(i).SIF_BP)
                    AddValueParameter(.SifValue(i).SIF_BPE)
                    AddValueParameter(.SifValue(i).SIF_TA)
                    AddValueParameter(.SifValue(i).SIF_IM)
                    AddValueParameter(.SifValue(i).SIF_CM)
                    AddValueParameter(.SifValue(i).SIF_MP)
                    AddValueParameter(.SifValue(i).SIF_MG)
                    AddValueParameter(.SifValue(i).SIF_MGE)
                    AddValueParameter(.SifValue(i).SIF_CG)
                    AddValueParameter(.SifValue(i).SIF_LL)
                    AddValueParameter(.SifValue(i).SIF_TK)
                    AddValueParameter(.SifValue(i).SIF_KW)
                    AddValueParameter(.SifValue(i).SIF_SN)
                    AddValueParameter(.SifValue(i).SIF_NL)
                    AddValueParameter(.SifValue(i).SIF_NE)
                    AddValueParameter(.SifValue(i).SIF_TC)
                    AddValueParameter(.SifValue(i).SIF_EC)
                    AddValueParameter(.SifValue(i).SIF_DE)
                    ' A repeated SIF_Item hits this table's primary key and ends the loop through
                    ' the Catch, leaving the earlier rows in place.
                    iCount = OleDbComm.ExecuteNonQuery()
                Next


            End With

            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally

            OleDbConn.Close()
        End Try
        Return bAns
    End Function

    ''' <summary>
    ''' Writes the single totals row from cSif.SifTotal, with two derived order totals added, and
    ''' returns True when the insert completes.
    ''' </summary>
    Public Function InsertValueIntoSifTotalTable(ByVal tblName As String) As Boolean
        ' totalSellOrder and totalPurchaseOrder are strings, so each Double sum is turned back into
        ' text before it is bound.
        Dim totalSellOrder, totalPurchaseOrder As String
        OleDbConn = New OleDb.OleDbConnection(strDbSource)

        Try
            OleDbConn.Open()
            With cSif
                ' The two order totals are derived as TS plus Add and TP plus Add. For example, TS
                ' "100.50" and Add "20" give 120.5, which is bound as the text "120.5". CDbl follows
                ' the current culture and throws on empty or non-numeric text. The Try has no Catch,
                ' so such an error reaches the caller.
                totalSellOrder = CDbl(.SifTotal.SIF_TotalTS) + CDbl(.SifTotal.Sif_TotalAdd)
                totalPurchaseOrder = CDbl(.SifTotal.SIF_TotalTP) + CDbl(.SifTotal.Sif_TotalAdd)
                ' ID and SIF_ID are both the literal '1': one totals row per quote, linked to the
                ' single header row. The last four placeholders take totalSellOrder, totalPurchaseOrder,
                ' SIF_TotalONs and SIF_TotalODs in that order. The two order totals fill the two _Order
                ' columns, and the ONs and ODs fill SIF_TotalOptions and SIF_TotalOptionDescr.
                SQLstr = "INSERT INTO " & tblName & " (ID, SIF_ID, " & _
                          .SIF_TotalVO & ", " & .SIF_TotalWT & ", " & _
                          .SIF_TotalTL & ", " & .SIF_TotalDisc & ", " & _
                          .SIF_TotalTS & ", " & .SIF_TotalSM & ", " & _
                          .SIF_TotalTP & ", " & .SIF_TotalPP & ", " & _
                          .SIF_TotalMG & ", " & .SIF_TotalMP & ", " & _
                          .SIF_TotalAdd & ", " & .SIF_TotalTS_Order & ", " & _
                          .Sif_TotalTP_Order & ", " & .SIF_TotalOptions & ", " & _
                          .SIF_TotalOptionDescr & ") VALUES ('1', '1', " & _
                          "?, ?, ?, ?, ?, " & _
                          "?, ?, ?, ?, ?, " & _
                          "?, ?, ?, ?, ?)"

                ' The fifteen bindings below follow the fifteen placeholders in the order of the
                ' column list, starting with SIF_TotalVO.
                OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                AddValueParameter(.SifTotal.SIF_TotalVO)
                AddValueParameter(.SifTotal.SIF_TotalWT)
                AddValueParameter(.SifTotal.SIF_TotalTL)
                AddValueParameter(.SifTotal.SIF_TotalDisc)
                AddValueParameter(.SifTotal.SIF_TotalTS)
                AddValueParameter(.SifTotal.SIF_TotalSM)
                AddValueParameter(.SifTotal.SIF_TotalTP)
                AddValueParameter(.SifTotal.SIF_TotalPP)
                AddValueParameter(.SifTotal.SIF_TotalMG)
                AddValueParameter(.SifTotal.SIF_TotalMP)
                ' The raw SIF_TotalAdd text is stored as well as being folded into the two
                ' computed totals.
                AddValueParameter(.SifTotal.Sif_TotalAdd)
                AddValueParameter(totalSellOrder)
                AddValueParameter(totalPurchaseOrder)
                AddValueParameter(.SifTotal.SIF_TotalONs)
                AddValueParameter(.SifTotal.SIF_TotalODs)
                iCount = OleDbComm.ExecuteNonQuery()

            End With
        Finally
            ' The connection closes even when CDbl or the insert throws; in that case the
            ' exception leaves the method and the two statements below do not run.
            OleDbConn.Close()
        End Try
        ' bAns is set only here, after a completed insert, so whenever the method returns normally
        ' the result is True.
        bAns = True
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes one row per option of each record. A record's SifOptionCnt is its last option index,
    ''' so a count of 2 gives rows for options 0, 1 and 2, while -1 or less gives none. OC runs
    ''' across all records, which keeps the ID key unique, and Link_ID carries the record's SIF_Item
    ''' so that each row points at its element row.
    ''' </summary>
    Public Function InsertValueIntoOptionTable(ByVal tblName As String) As Boolean
        ' OC starts at 0 on every call, which suits the table being freshly recreated before the
        ' insert.
        Dim OC As Integer
        OleDbConn = New OleDb.OleDbConnection(strDbSource)

        Try
            OleDbConn.Open()
            With cSif
                For i = 0 To cSif.SifRecords
                    If cSif.SifValue(i).SifOptionCnt >= 0 Then
                        For x = 0 To cSif.SifValue(i).SifOptionCnt

                            ' Incremented before binding, so the first ID is 1. For example,
                            ' record 0 with count 1 and record 1 with count 0 produce IDs 1, 2 and
                            ' 3, the third linked to record 1's SIF_Item.
                            OC = OC + 1

                            ' Six columns and six placeholders: ID, Link_ID and the four option
                            ' columns, bound below in that order.
                            SQLstr = "INSERT INTO " & tblName & " (ID, Link_ID, " & _
                            .SIF_ON & _
                            ", " & .SIF_OD & _
                            ", " & .SIF_OG & _
                            ", " & .SIF_OL & _
                            ") VALUES (?, ?, ?, ?, ?, ?)"


                            OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                            AddValueParameter(OC)
                            AddValueParameter(.SifValue(i).SIF_Item)
                            ' The option arrays are indexed by x, the same index the SifOptionCnt
                            ' bound refers to.
                            AddValueParameter(.SifValue(i).SIF_ON(x))
                            AddValueParameter(.SifValue(i).SIF_OD(x))
                            AddValueParameter(.SifValue(i).SIF_OG(x))
                            AddValueParameter(.SifValue(i).SIF_OL(x))
                            iCount = OleDbComm.ExecuteNonQuery()
                        Next
                    End If
                Next
            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes one row per record whose SIF_ON_H is not empty, binding the three _H values. OC
    ''' counts only the rows actually inserted, so IDs stay consecutive when records are skipped: if
    ''' only records 0 and 2 have a horizontal option, they get IDs 1 and 2.
    ''' </summary>
    Public Function InsertValueIntoLongOptionTable(ByVal tblName As String) As Boolean
        Dim OC As Integer
        OleDbConn = New OleDb.OleDbConnection(strDbSource)

        Try
            OleDbConn.Open()
            With cSif
                For i = 0 To cSif.SifRecords

                    ' SIF_ON_H alone decides; a record with an empty SIF_ON_H is skipped even when
                    ' its SIF_OD_H or SIF_OG_H holds text.
                    If .SifValue(i).SIF_ON_H <> "" Then

                        OC = OC + 1

                        ' Five columns and five placeholders: ID, Link_ID and three option
                        ' columns.
                        SQLstr = "INSERT INTO " & tblName & " (ID, Link_ID, " & .SIF_ON & _
                                ", " & .SIF_OD & _
                                ", " & .SIF_OG & _
                                ") VALUES (?, ?, ?, ?, ?)"

                        OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                        AddValueParameter(OC)
                        AddValueParameter(.SifValue(i).SIF_Item)
                        AddValueParameter(.SifValue(i).SIF_ON_H)
                        AddValueParameter(.SifValue(i).SIF_OD_H)
                        AddValueParameter(.SifValue(i).SIF_OG_H)
                        iCount = OleDbComm.ExecuteNonQuery()
                    End If
                Next
            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes one note row per index from 0 through the record's SifOptionCnt, reading SIF_AN(x)
    ''' and SIF_AD(x). This is the same bound the option insert uses, so a record gets as many note
    ''' rows as option rows. There is no &gt;= 0 guard here, but a count of -1 still inserts
    ''' nothing, because For 0 To -1 runs zero times.
    ''' </summary>
    Public Function InsertValueIntoNoteTable(ByVal tblName As String) As Boolean
        Dim NC As Integer
        OleDbConn = New OleDb.OleDbConnection(strDbSource)

        Try
            OleDbConn.Open()
            With cSif

                For i = 0 To cSif.SifRecords

                    For x = 0 To cSif.SifValue(i).SifOptionCnt
                        ' NC works like OC in the option insert: it starts at 0 on each call, is
                        ' incremented before use and runs across records, so IDs go 1, 2, 3 and so
                        ' on without restarting.
                        NC = NC + 1
                        SQLstr = "INSERT INTO " & tblName & " (ID, Link_ID, " & .SIF_AN & _
                        ", " & .SIF_AD & _
                        ") VALUES (?, ?, ?, ?)"


                        OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                        AddValueParameter(NC)
                        AddValueParameter(.SifValue(i).SIF_Item)
                        AddValueParameter(.SifValue(i).SIF_AN(x))
                        AddValueParameter(.SifValue(i).SIF_AD(x))
                        iCount = OleDbComm.ExecuteNonQuery()

                    Next
                Next

            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes one long-note row per record whose SIF_AN_H is not empty, binding SIF_AN_H and
    ''' SIF_AD_H. NC counts only inserted rows, so IDs stay consecutive across skipped records.
    ''' </summary>
    Public Function InsertValueIntoLongNoteTable(ByVal tblName As String) As Boolean
        Dim NC As Integer
        OleDbConn = New OleDb.OleDbConnection(strDbSource)

        Try
            OleDbConn.Open()
            With cSif
                For i = 0 To cSif.SifRecords

                    ' SIF_AN_H alone decides; a record with an empty SIF_AN_H is skipped even when
                    ' SIF_AD_H holds text.
                    If .SifValue(i).SIF_AN_H <> "" Then
                        NC = NC + 1
                        SQLstr = "INSERT INTO " & tblName & " (ID, Link_ID, " & .SIF_AN & _
                                ", " & .SIF_AD & _
                                ") VALUES (?, ?, ?, ?)"

                        OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                        AddValueParameter(NC)
                        AddValueParameter(.SifValue(i).SIF_Item)
                        AddValueParameter(.SifValue(i).SIF_AN_H)
                        AddValueParameter(.SifValue(i).SIF_AD_H)
                        iCount = OleDbComm.ExecuteNonQuery()
                    End If
                Next
            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes the single CIF master row with CIF_ID and SIF_ID as the literal '1'. It has 43
    ''' columns and 41 placeholders. The add-charge, salesman and dealer columns take the _X values,
    ''' and the two combined address values are built inline.
    ''' </summary>
    Public Function InsertValueIntoCifMasterTable(ByVal tblName As String) As Boolean
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cCif

                ' The two leading literals cover CIF_ID and SIF_ID, so the first placeholder
                ' belongs to the CIF_CO column.
                SQLstr = "INSERT INTO " & tblName & " (" & _
                        "CIF_ID, " & _
                        "SIF_ID, " & _
                        .CIF_CO & ", " & .CIF_PT & ", " & _
                        .CIF_PA & ", " & .CIF_PR & ", " & _
                        .CIF_OT & ", " & .CIF_AB & ", " & _
                        .CIF_CP & ", " & .CIF_RD & ", " & _
                        .CIF_RI & ", " & .CIF_DB & ", " & _
                        .CIF_AX & ", " & .CIF_AXN & ", " & _
                        .CIF_AXS & ", " & .CIF_KX & ", " & _
                        .CIF_LX & ", " & .CIF_UX & ", " & _
                        .CIF_VX & ", " & .CIF_DC & ", " & _
                        .CIF_D1 & ", " & .CIF_D234 & ", " & _
                        .CIF_D5 & ", " & .CIF_D6 & ", " & _
                        .CIF_D7 & ", Sold_City_State_Zip, " & _
                        .CIF_D8 & ", " & .CIF_D9 & ", " & _
                        .CIF_DP & ", " & .CIF_DF & ", " & _
                        .CIF_PC & ", " & .CIF_P1 & ", " & _
                        .CIF_P234 & ", " & .CIF_P5 & ", " & _
                        .CIF_P6 & ", " & .CIF_P7 & _
                        ", Ship_City_State_Zip, " & .CIF_P8 & ", " & .CIF_P9 & ", " & _
                        .CIF_PP & ", " & .CIF_PF & ", " & .CIF_TN & ", " & .CIF_SN & _
                        ") VALUES ('1', '1', ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?)"
                OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                AddValueParameter(.cifValue.CIF_CO)
                AddValueParameter(.cifValue.CIF_PT)
                AddValueParameter(.cifValue.CIF_PA)
                AddValueParameter(.cifValue.CIF_PR)
                AddValueParameter(.cifValue.CIF_OT)
                AddValueParameter(.cifValue.CIF_AB)
                AddValueParameter(.cifValue.CIF_CP)
                AddValueParameter(.cifValue.CIF_RD)
                AddValueParameter(.cifValue.CIF_RI)
                AddValueParameter(.cifValue.CIF_DB)
                ' The _X values fill the long-text add-charge, salesman and dealer columns, while
                ' the separate tables read the indexed forms, such as CIF_KX(i).
                AddValueParameter(.cifValue.CIF_AX_X)
                AddValueParameter(.cifValue.CIF_AXN_X)
                AddValueParameter(.cifValue.CIF_AXS_X)
                AddValueParameter(.cifValue.CIF_KX_X)
                AddValueParameter(.cifValue.CIF_LX_X)
                AddValueParameter(.cifValue.CIF_UX_X)
                AddValueParameter(.cifValue.CIF_VX_X)
                AddValueParameter(.cifValue.CIF_DC)
                AddValueParameter(.cifValue.CIF_D1)
                AddValueParameter(.cifValue.CIF_D234)
                AddValueParameter(.cifValue.CIF_D5)
                AddValueParameter(.cifValue.CIF_D6)
                AddValueParameter(.cifValue.CIF_D7)
                ' Sold_City_State_Zip is D5, a comma and space, D6, a space, then D7. For example
                ' "Austin", "TX" and "78701" give "Austin, TX 78701", and three empty values give
                ' a comma followed by two spaces.
                AddValueParameter(.cifValue.CIF_D5 & ", " & .cifValue.CIF_D6 & " " & .cifValue.CIF_D7)
                AddValueParameter(.cifValue.CIF_D8)
                AddValueParameter(.cifValue.CIF_D9)
                AddValueParameter(.cifValue.CIF_DP)
                AddValueParameter(.cifValue.CIF_DF)
                AddValueParameter(.cifValue.CIF_PC)
                AddValueParameter(.cifValue.CIF_P1)
                AddValueParameter(.cifValue.CIF_P234)
                AddValueParameter(.cifValue.CIF_P5)
                AddValueParameter(.cifValue.CIF_P6)
                AddValueParameter(.cifValue.CIF_P7)
                ' Built the same way from P5, P6 and P7 for Ship_City_State_Zip.
                AddValueParameter(.cifValue.CIF_P5 & ", " & .cifValue.CIF_P6 & " " & .cifValue.CIF_P7)
                AddValueParameter(.cifValue.CIF_P8)
                AddValueParameter(.cifValue.CIF_P9)
                AddValueParameter(.cifValue.CIF_PP)
                AddValueParameter(.cifValue.CIF_PF)
                AddValueParameter(.cifValue.CIF_TN)
                AddValueParameter(.cifValue.CIF_SN)
                iCount = OleDbComm.ExecuteNonQuery()
            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes the single CIF row with ID and Link_ID as the literal '1'; it has 34 columns and 32
    ''' placeholders. The CIF_DX column receives the CIF_D234 value and CIF_PX receives CIF_P234.
    ''' The salesman and dealer rows link to this row's ID 1, so it has to be written before them.
    ''' </summary>
    Public Function InsertValueIntoCifTable(ByVal tblName As String) As Boolean
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cCif

                SQLstr = "INSERT INTO " & tblName & " (" & _
                        "ID, " & _
                        "Link_ID, " & _
                        .CIF_CO & ", " & .CIF_PT & ", " & _
                        .CIF_PA & ", " & .CIF_PR & ", " & _
                        .CIF_OT & ", " & .CIF_AB & ", " & _
                        .CIF_CP & ", " & .CIF_RD & ", " & _
                        .CIF_RI & ", " & .CIF_DB & ", " & _
                        .CIF_DC & ", " & .CIF_D1 & ", " & _
                        .CIF_DX & ", " & .CIF_D5 & ", " & _
                        .CIF_D6 & ", " & .CIF_D7 & ", " & _
                        .CIF_D8 & ", " & .CIF_D9 & ", " & _
                        .CIF_DP & ", " & .CIF_DF & ", " & _
                        .CIF_PC & ", " & .CIF_P1 & ", " & _
                        .CIF_PX & ", " & .CIF_P5 & ", " & _
                        .CIF_P6 & ", " & .CIF_P7 & ", " & _
                        .CIF_P8 & ", " & .CIF_P9 & ", " & _
                        .CIF_PP & ", " & .CIF_PF & ", " & .CIF_TN & ", " & .CIF_SN & _
                        ") VALUES ('1', '1', ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?)"
                OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                AddValueParameter(.cifValue.CIF_CO)
                AddValueParameter(.cifValue.CIF_PT)
                AddValueParameter(.cifValue.CIF_PA)
                AddValueParameter(.cifValue.CIF_PR)
                AddValueParameter(.cifValue.CIF_OT)
                AddValueParameter(.cifValue.CIF_AB)
                AddValueParameter(.cifValue.CIF_CP)
                AddValueParameter(.cifValue.CIF_RD)
                AddValueParameter(.cifValue.CIF_RI)
                AddValueParameter(.cifValue.CIF_DB)
                AddValueParameter(.cifValue.CIF_DC)
                AddValueParameter(.cifValue.CIF_D1)
                ' This value goes into the column named by CIF_DX, the thirteenth column in the
                ' list.
                AddValueParameter(.cifValue.CIF_D234)
                AddValueParameter(.cifValue.CIF_D5)
                AddValueParameter(.cifValue.CIF_D6)
                AddValueParameter(.cifValue.CIF_D7)
                AddValueParameter(.cifValue.CIF_D8)
                AddValueParameter(.cifValue.CIF_D9)
                AddValueParameter(.cifValue.CIF_DP)
                AddValueParameter(.cifValue.CIF_DF)
                AddValueParameter(.cifValue.CIF_PC)
                AddValueParameter(.cifValue.CIF_P1)
                AddValueParameter(.cifValue.CIF_P234)
                AddValueParameter(.cifValue.CIF_P5)
                AddValueParameter(.cifValue.CIF_P6)
                AddValueParameter(.cifValue.CIF_P7)
                AddValueParameter(.cifValue.CIF_P8)
                AddValueParameter(.cifValue.CIF_P9)
                AddValueParameter(.cifValue.CIF_PP)
                AddValueParameter(.cifValue.CIF_PF)
                AddValueParameter(.cifValue.CIF_TN)
                AddValueParameter(.cifValue.CIF_SN)
                iCount = OleDbComm.ExecuteNonQuery()
            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes salesman rows from CIF_KX(i) and CIF_LX(i), with i running from 0 through SalesManCnt
    ''' inclusive, IDs i + 1 and Link_ID '1'. A SalesManCnt of 2 gives three rows with IDs 1, 2 and
    ''' 3 from indexes 0, 1 and 2; a SalesManCnt of 0 or less writes nothing and still returns True.
    ''' </summary>
    Public Function InsertValueIntoCifsalesmanTable(ByVal tblName As String) As Boolean

        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cCif
                If cCif.SalesManCnt > 0 Then
                    For i = 0 To cCif.SalesManCnt
                        SQLstr = "INSERT INTO " & tblName & " (" & _
                        "ID, " & _
                        "Link_ID, " & _
                        .CIF_KX & ", " & .CIF_LX & _
                        ") VALUES (?, '1', ?, ?)"

                        OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                        ' Adding 1 makes IDs start at 1, and the loop index makes each one
                        ' distinct, which the ID primary key requires.
                        AddValueParameter(i + 1)
                        AddValueParameter(.cifValue.CIF_KX(i))
                        AddValueParameter(.cifValue.CIF_LX(i))
                        iCount = OleDbComm.ExecuteNonQuery()
                    Next
                End If
            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes dealer rows from CIF_UX(i) and CIF_VX(i) in the same way as the salesman insert: i
    ''' from 0 through DealerCnt inclusive, IDs i + 1 and Link_ID '1'. A DealerCnt of 0 or less
    ''' writes nothing and still returns True.
    ''' </summary>
    Public Function InsertValueIntoCifDealerTable(ByVal tblName As String) As Boolean
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cCif
                If cCif.DealerCnt > 0 Then
                    For i = 0 To cCif.DealerCnt
                        SQLstr = "INSERT INTO " & tblName & " (" & _
                        "ID, " & _
                        "Link_ID, " & _
                        .CIF_UX & ", " & .CIF_VX & _
                        ") VALUES (?, '1', ?, ?)"
                        OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                        ' The ID is the loop index plus 1, so a DealerCnt of 1 gives IDs 1 and 2.
                        AddValueParameter(i + 1)
                        AddValueParameter(.cifValue.CIF_UX(i))
                        AddValueParameter(.cifValue.CIF_VX(i))
                        iCount = OleDbComm.ExecuteNonQuery()
                    Next
                End If
            End With
            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
    ''' <summary>
    ''' Writes add-charge rows with Link_ID '1', one per charge. Here the count is a number of
    ''' items, not a last index: for AddChargeCnt 2, i takes 0 and 1, giving IDs 1 and 2 and reading
    ''' array indexes 1 and 2, so index 0 is never read. The salesman and dealer inserts, by
    ''' contrast, read from index 0.
    ''' </summary>
    Public Function InsertValueIntoCifAddChargeTable(ByVal tblName As String) As Boolean
        OleDbConn = New OleDb.OleDbConnection(strDbSource)
        Try
            OleDbConn.Open()
            With cCif

                If cCif.AddChargeCnt > 0 Then
                    For i = 0 To cCif.AddChargeCnt - 1
                        SQLstr = "INSERT INTO " & tblName & " (" & _
                                "ID, " & _
                                "Link_ID, " & _
                                .CIF_AX & ", " & .CIF_AXN & ", " & _
                                .CIF_AXS & ") VALUES (?, '1', ?, ?, ?)"

                        OleDbComm = New OleDb.OleDbCommand(SQLstr, OleDbConn)
                        AddValueParameter(i + 1)
                        ' The array index runs one ahead of the loop index, so each row's ID
                        ' equals the array index it reads: ID 1 comes from element 1.
                        AddValueParameter(.cifValue.CIF_AX(i + 1))
                        AddValueParameter(.cifValue.CIF_AXN(i + 1))
                        AddValueParameter(.cifValue.CIF_AXS(i + 1))
                        iCount = OleDbComm.ExecuteNonQuery()

                    Next
                End If

            End With

            bAns = True

        Catch ex As Exception

            strErr = ex.Message & vbCr & vbCr & ex.ToString
            bAns = False
        Finally
            OleDbConn.Close()
        End Try
        Return bAns 'If this was a successful Then return True
    End Function
End Class
