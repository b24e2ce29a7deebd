''' <summary>
''' The special folders of the machine. clsMain and clsFile each hold one; no member of it is
''' used yet.
''' </summary>
Public Class clsSpecialFolders
End Class
