' Decodes one 23-byte judgement record from a byte buffer, starting at c and leaving c just past
' the record, so a caller can read records back to back.
Imports ALVINEX
Namespace Global.App.Resources
Friend Class JudgementRecord
    Friend Property Ratio As Double = 0
    Friend Property Sequence As Integer = 0
    Friend Property Width As Double = 0
    Friend Property Breadth As Double
    Friend Property Offset As Double
    Friend Property PeakWidth As Double
    Friend Property Judg As String = ""
    Friend Sub New(b() As Byte, ByRef c As Integer)
        Me.Ratio = BitConverter.ToSingle(b, c) : c += 4
        Me.Sequence = BitConverter.ToInt16(b, c) : c += 2
        Me.Width = BitConverter.ToSingle(b, c) : c += 4
        Me.Breadth = BitConverter.ToSingle(b, c) : c += 4
        Me.Offset = BitConverter.ToSingle(b, c) : c += 4
        Me.PeakWidth = BitConverter.ToSingle(b, c) : c += 4
        ' A single byte is decoded and trimmed, so a blank byte gives an empty Judg.
        Me.Judg = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 1).Trim : c += 1

    End Sub

End Class
End Namespace
