' Builds a temporary Access database from a SIF file and its companion CIF file. CreateSifDatabase
' loads the INI settings and derives the CIF path from the active document path. It then deletes
' any old MDB, creates an empty one through ADOX, and drives clsCreateSifDataSet through paired
' create-table and insert steps in a fixed order. Steps pass results through shared variables such
' as strErr, strMdbPath, strDbSource, cSif and cCif rather than through parameters. The first
' failure shows a message and skips all later steps. CloseAccessDatabase then deletes the MDB if a
' step failed.
Imports System.Runtime.InteropServices
Public Class clsMain
    Private cSpecialFolder As New clsSpecialFolders

    ''' <summary>
    ''' ADOX Catalog.Create takes the full Jet connection string and writes a new, empty database
    ''' file. A COMException is turned into False, and its message is left in strErr for the
    ''' caller's message box. Other exception types are not caught here. The catalog reference is
    ''' dropped in Finally whether or not the create worked.
    ''' </summary>
    Private Function CreateAccessDatabase(ByVal dbSource As String) As Boolean
        Dim bSuccess As Boolean
        adoCAT = New ADOX.CatalogClass

        Try
            adoCAT.Create(dbSource)
            bSuccess = True
        Catch ex As COMException
            bSuccess = False
            strErr = ex.Message
        Finally
            adoCAT = Nothing
        End Try
        CreateAccessDatabase = bSuccess
    End Function

    ''' <summary>
    ''' Closes the shared connection and releases the command. A forced collection runs before the
    ''' delete, so released objects get a chance to let go of the file. The MDB is removed only when
    ''' failed is True, so a successful build leaves it on disk.
    ''' </summary>
    Public Sub CloseAccessDatabase(ByVal failed As Boolean)
        OleDbConn.Close()
        OleDbComm = Nothing
        GC.Collect()
        Try
            ' Delete errors are swallowed, because this is cleanup after a failure that has
            ' already been reported.
            If failed And IO.File.Exists(strMdbPath) Then IO.File.Delete(strMdbPath)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same create-then-insert sequence as CreateSifDatabase, but returns False at the
    ''' first failing step instead of tracking a flag. Each failure shows strErr under a caption
    ''' naming the step. The database and cSif must already be in place, and strCifPath must already
    ''' be set.
    ''' </summary>
    Private Function CreatAllTables() As Boolean
        Dim cCreate As New clsCreateSifDataSet
        If Not (cCreate.CreateSifHeadTable(strSifHeadTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Sif Head Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoHeadTable(strSifHeadTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Insert Sif Head Info error")
            Return False
        End If

        If Not (cCreate.CreateSifElementTable(strElementTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create SIF Element Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoSIFElementTable(strElementTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Insert Sif Elements error")
            Return False
        End If

        If Not (cCreate.CreateSifMasterTable(strSIFMasterTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create SIF Element Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoSIFMasterTable(strSIFMasterTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Insert Sif Elements error")
            Return False
        End If

        If Not (cCreate.CreateSifOptionTable(strSifOptionTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Option Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoOptionTable(strSifOptionTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Insert options error")
            Return False
        End If

        If Not (cCreate.CreateSifNoteTable(strSifNoteTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Option Notes Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoNoteTable(strSifNoteTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Insert option notes error")
            Return False
        End If

        If Not (cCreate.CreateSifLongOptionTable(strSifLongOptionTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Long Option Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoLongOptionTable(strSifLongOptionTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert Long Options Value")
            Return False
        End If

        If Not (cCreate.CreateSifLongNoteTable(strSifLongNoteTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Long Option Notes Table Failed")
            Return False
        End If


        If Not (cCreate.InsertValueIntoLongNoteTable(strSifLongNoteTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert Long Notes Value")
            Return False
        End If


        ' cCif is built from strCifPath just before the CIF tables. This puts it in place before
        ' any CIF create or insert step runs.
        cCif = New clsCifFile(strCifPath)
        If Not (cCreate.CreateCifTable(strCifTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create CIF Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoCifTable(strCifTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert Order Value")
            Return False
        End If

        If Not (cCreate.CreateCifMasterTable(strCIFMasterTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create CIF Table Failed")
            Return False
        End If


        If Not (cCreate.InsertValueIntoCifMasterTable(strCIFMasterTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert Order Value")
            Return False
        End If

        If Not (cCreate.CreateCifSalesManTable(strCifSalesManTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Salesman Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoCifsalesmanTable(strCifSalesManTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert  Salesman Info Value")
            Return False
        End If


        If Not (cCreate.CreateCifDealerTable(strCifDealerTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Dealer Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoCifDealerTable(strCifDealerTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert  Dealer Info Value")
            Return False
        End If


        If Not (cCreate.CreateSifTotalTable(strSifTotalTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, "Create Sif Total Table Failed")
            Return False
        End If

        If Not (cCreate.InsertValueIntoSifTotalTable(strSifTotalTable)) Then
            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert Total Value")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True only if every table was created and filled. sifPath is the file that is parsed,
    ''' while the CIF name and folder come from the ActiveDocument path in the INI file. The two
    ''' early Return False exits, for a failed MDB delete or a failed database create, skip
    ''' CloseAccessDatabase.
    ''' </summary>
    Public Function CreateSifDatabase(ByVal iniPath As String, ByVal sifPath As String) As Boolean
        ' The INI reader must exist before f.ActiveSifPath runs, because that method reads through
        ' cIniFile.
        strIniPath = iniPath
        cIniFile = New clsIniFile(strIniPath)
        Dim f As New clsFile
        Dim bErr As Boolean = False

        strActiveSifPath = f.ActiveSifPath

        ' A missing file and a zero-length file are both reported and end with bErr True. No
        ' database work is done in either case.
        If IO.File.Exists(sifPath) Then
            Dim fInfo As New System.IO.FileInfo(sifPath)
            If fInfo.Length > 0 Then
                Dim cCreate As New clsCreateSifDataSet
                ' For an active path of "C:\jobs\A1.sif", InStrRev finds the last backslash at 8.
                ' Substring(8) gives "A1.sif", and FileName turns that into "A1", so strCifName is
                ' "A1.cif". The folder is the first 14 - 6 = 8 characters, "C:\jobs\", which gives
                ' the CIF path "C:\jobs\A1.cif".
                strSifName = strActiveSifPath.Substring(InStrRev(strActiveSifPath, "\"))
                strCifName = f.FileName(strSifName) & ".cif"
                ' With no backslash in the active path, InStrRev returns 0 and the whole path
                ' becomes strSifName. The folder part is then empty and strCifPath is just the CIF
                ' name.
                strCifPath = strActiveSifPath.Substring(0, strActiveSifPath.Length - strSifName.Length)
                strCifPath &= strCifName
                ' Any MDB left from an earlier run is removed first, so the tables are built in a
                ' new file. The connection string is formed only after the delete succeeds. If the
                ' file cannot be deleted, the method gives up at once.
                strMdbPath = f.MDBPath
                If f.FileDelete(strMdbPath) Then
                    strDbSource = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strMdbPath
                Else
                    Return False
                End If

                ' cSif is set before any table step, so every insert step runs after it is in
                ' place.
                cSif = New clsSifFile(sifPath)
                ' After a successful delete the file is normally gone, so the database is created
                ' here. If it still exists, creation is skipped and the existing file is used.
                If Not (IO.File.Exists(strMdbPath)) Then
                    If Not CreateAccessDatabase(strDbSource) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Database Failed")
                        Return False
                    End If
                End If

                ' Each block below runs only while bErr is still False. Within a block, the insert
                ' runs only after its own table was created. The order is: SIF head, elements,
                ' master, options, notes, long options, long notes, then CIF, CIF master,
                ' salesman, dealer and SIF total.
                If bErr = False Then
                    If Not (cCreate.CreateSifHeadTable(strSifHeadTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Sif Head Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoHeadTable(strSifHeadTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, "Insert value into Sif Head Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then
                    If Not (cCreate.CreateSifElementTable(strElementTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create SIF Element Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoSIFElementTable(strElementTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, "Insert value into Sif Elements Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then
                    If Not (cCreate.CreateSifMasterTable(strSIFMasterTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create SIF Element Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoSIFMasterTable(strSIFMasterTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, "Insert value into Sif Elements error")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then

                    If Not (cCreate.CreateSifOptionTable(strSifOptionTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Option Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoOptionTable(strSifOptionTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, "Insert value into Options Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then
                    If Not (cCreate.CreateSifNoteTable(strSifNoteTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Option Notes Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoNoteTable(strSifNoteTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, "Insert value into Option Notes Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then

                    If Not (cCreate.CreateSifLongOptionTable(strSifLongOptionTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Long Option Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoLongOptionTable(strSifLongOptionTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert value into Option Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then


                    If Not (cCreate.CreateSifLongNoteTable(strSifLongNoteTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Long Option Notes Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoLongNoteTable(strSifLongNoteTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert value into Option Notes Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then
                    ' cCif is constructed from the derived CIF path just before the CIF tables are
                    ' created, so a failure in an earlier SIF step never creates it.
                    cCif = New clsCifFile(strCifPath)
                    If Not (cCreate.CreateCifTable(strCifTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create CIF Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoCifTable(strCifTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert value into CIF Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then

                    If Not (cCreate.CreateCifMasterTable(strCIFMasterTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create CIF Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoCifMasterTable(strCIFMasterTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert value into Order CIF Table")
                            bErr = True
                        End If
                    End If
                End If

                If bErr = False Then
                    If Not (cCreate.CreateCifSalesManTable(strCifSalesManTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Salesman Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoCifsalesmanTable(strCifSalesManTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert  Salesman Info Value")
                            bErr = True
                        End If
                    End If

                End If

                If bErr = False Then
                    If Not (cCreate.CreateCifDealerTable(strCifDealerTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Dealer Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoCifDealerTable(strCifDealerTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert value into Dealer Table")
                            bErr = True
                        End If
                    End If
                End If

                ' The SIF total table is the last step. Once it is filled with bErr still False,
                ' the whole build counts as a success.
                If bErr = False Then

                    If Not (cCreate.CreateSifTotalTable(strSifTotalTable)) Then
                        MsgBox(strErr, MsgBoxStyle.Information, "Create Sif Total Table Failed")
                        bErr = True
                    Else
                        If Not (cCreate.InsertValueIntoSifTotalTable(strSifTotalTable)) Then
                            MsgBox(strErr, MsgBoxStyle.Information, " Error - Insert Value into Total Table")
                            bErr = True
                        End If
                    End If
                End If
            Else
                ' An empty SIF file counts as a failure, so no MDB is created.
                MsgBox("This SIF File: " & vbCr & sifPath & " has no data.", MsgBoxStyle.Critical, "Create sif database failed")
                bErr = True
            End If
        Else
                ' A missing SIF file also counts as a failure. bErr is set so the caller gets
                ' False.
                MsgBox("Can not find the SIF File: " & vbCr & sifPath, MsgBoxStyle.Critical, "Create sif database failed")
                bErr = True
        End If

        ' Both success and in-file failures end here. CloseAccessDatabase deletes the partly built
        ' MDB only when bErr is True, and the method returns the opposite of that flag.
        Me.CloseAccessDatabase(bErr)
        Return Not bErr
    End Function

End Class
