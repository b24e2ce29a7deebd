''' <summary>
''' Reads a Windows ini file: [Section] lines, then Key=Value lines. Section and key names match in
''' any letter case.
''' </summary>
Public Class clsIniFile
    Private ReadOnly strPath As String

    Public Sub New(ByVal path As String)
        strPath = path
    End Sub

    ''' <summary>
    ''' The value of the key in the section, trimmed; sDefault when the file, the section or the key
    ''' is absent.
    ''' </summary>
    Public Function GetString(ByVal section As String, ByVal key As String, ByVal sDefault As String) As String
        If Not IO.File.Exists(strPath) Then Return sDefault
        Dim bInSection As Boolean = False
        For Each sLine As String In IO.File.ReadAllLines(strPath)
            sLine = sLine.Trim()
            Dim iEquals As Integer = InStr(sLine, "=")
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                bInSection = String.Equals(sLine.Substring(1, sLine.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
            ElseIf bInSection AndAlso iEquals > 0 Then
                If String.Equals(sLine.Substring(0, iEquals - 1).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return sLine.Substring(iEquals).Trim()
                End If
            End If
        Next
        Return sDefault
    End Function
End Class
