' Works out the file paths for the print job and offers two small file helpers. The active and
' temporary SIF paths come from the Printer section of the shared INI reader. The scratch MDB path
' is built under TEMP.
Option Strict Off
Option Explicit On 
Imports System
Imports Microsoft
Imports VB = Microsoft.VisualBasic



Public Class clsFile
    Private cSpecialFolder As New clsSpecialFolders

    Public Function ActiveSifPath() As String
        Return mDeclarePubVar.cIniFile.GetString("Printer", "ActiveDocument", "")

    End Function

    Public Function TempSifPath() As String
        Return mDeclarePubVar.cIniFile.GetString("Printer", "TempPrintDocument", "")

    End Function

    ''' <summary>
    ''' Cuts off the text from the last dot onward. InStrRev is 1-based, so for "job.sif" i is 4 and
    ''' Substring(0, 3) gives "job". A name with no dot comes back unchanged, and an empty string
    ''' gives Nothing.
    ''' </summary>
    Public Function FileName(ByVal fn As String) As String
        If fn <> "" Then
            Dim i As Integer
            i = InStrRev(fn, ".")
            If i > 0 Then
                FileName = fn.Substring(0, i - 1)
            Else
                FileName = fn
            End If
        Else
            FileName = Nothing
        End If
    End Function

    Public Function MDBPath() As String
        Return System.Environment.GetEnvironmentVariable("TEMP") & "\SpecPrint.mdb"
    End Function

    Public Function MDBPath(ByVal strMdb As String) As String
        Return System.Environment.GetEnvironmentVariable("TEMP") & "\" & strMdb
    End Function

    ''' <summary>
    ''' Returns True when the file is absent or was deleted. A failed delete shows the error and
    ''' returns False.
    ''' </summary>
    Public Function FileDelete(ByVal f As String) As Boolean
        If IO.File.Exists(f) Then
            Try
                FileSystem.Kill(f)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "File")
                Return False
            End Try
        End If
        Return True
    End Function

End Class
