''' <summary>
''' Strips leading and trailing spaces, tabs and null characters from text.
''' </summary>
Public Class MyboxLib

    Public Shared Function NoSpc(ByVal Dat As String) As String
        NoSpc = Dat.Trim(Chr(32), vbNullChar, Chr(9))
    End Function

End Class
