''' <summary>
''' Text helpers for values read from the spec and order files.
''' </summary>
Public Module mComm
    ''' <summary>
    ''' Turns each single quote into a typographic apostrophe, which cannot end an SQL string
    ''' literal and still reads right: "O'Brien" becomes "O’Brien". Nothing stays Nothing.
    ''' </summary>
    Public Function ReplaceSingleQuotes(ByVal s As String) As String
        If s Is Nothing Then Return Nothing
        Return s.Replace("'", ChrW(8217))
    End Function

    ''' <summary>
    ''' Cuts a joined horizontal (_H) value to 255 characters, the width of its column.
    ''' </summary>
    Public Function TrimeOutExceedChar(ByVal s As String) As String
        Return Left(s, 255)
    End Function
End Module
