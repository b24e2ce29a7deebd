''' <summary>
''' State shared by clsMain, clsFile, clsSifFile, clsCifFile and clsCreateSifDataSet while one
''' print database is built.
''' </summary>
Public Module mDeclarePubVar
    Public cIniFile As clsIniFile
    Public cSif As clsSifFile
    Public cCif As clsCifFile

    Public strIniPath As String
    Public strActiveSifPath As String
    Public strSifName As String
    Public strCifName As String
    Public strCifPath As String
    Public strMdbPath As String
    Public strDbSource As String
    Public strErr As String
    Public bAns As Boolean
    Public totalAdditionalCharge As Double

    Public adoCAT As ADOX.Catalog
    Public adoKey As ADOX.Key
    Public adoTable As ADOX.Table
    Public adoIndex As ADOX.Index
    Public adodbConnection As ADODB.Connection
    ' Made here so that CloseAccessDatabase can close it before any insert has opened one.
    Public OleDbConn As New OleDb.OleDbConnection
    Public OleDbComm As OleDb.OleDbCommand

    Public strSifHeadTable As String = "SifHead"
    Public strElementTable As String = "SifElement"
    Public strSIFMasterTable As String = "SifMaster"
    Public strSifOptionTable As String = "SifOption"
    Public strSifNoteTable As String = "SifNote"
    Public strSifLongOptionTable As String = "SifLongOption"
    Public strSifLongNoteTable As String = "SifLongNote"
    Public strCifTable As String = "Cif"
    Public strCIFMasterTable As String = "CifMaster"
    Public strCifSalesManTable As String = "CifSalesMan"
    Public strCifDealerTable As String = "CifDealer"
    Public strSifTotalTable As String = "SifTotal"
End Module
