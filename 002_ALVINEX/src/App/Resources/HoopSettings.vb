' Reads a pitch and a kind string from a job-specific text file when it exists; otherwise both
' properties keep their defaults of -1 and empty.
Imports ALVINEX
Namespace Global.App.Resources
Friend Class HoopSettings
    Friend Property Hoop_Pitch As Double = -1
    Friend Property Hoop_RebKind As String = ""

    Friend Sub New()
        Dim fp = ALVINEX.BasicTool.DataPath() + EncodedStringTable.DecodeEntry2() + ALVINEX.BasicTool.JobExtension(ALVINEX.BasicTool.JobName())
        If System.IO.File.Exists(fp) Then
            Dim ls() = System.IO.File.ReadAllLines(fp, System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()))
            Dim s As String = ls(7).Trim
            Dim n As Double = Hoop_Pitch
            ' TryParse writes 0 to n when parsing fails, so an unparsable eighth line gives a
            ' pitch of 0 rather than -1.
            Double.TryParse(s, n)
            Hoop_Pitch = n
            Hoop_RebKind = ls(34).Trim.Replace(EncodedStringTable.DecodeEntry3(), "")
        End If
    End Sub
End Class
End Namespace
