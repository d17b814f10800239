' Decodes one 19-byte section record at offset c: a trimmed 10-byte name, two 16-bit integers, a
' one-byte code and a 4-byte float. It then leaves c past the record.
Imports ALVINEX
Namespace Global.App.Resources
Friend Class SectionRecord
    Friend Property Kei As String = ""
    Friend Property TypX As Integer = 0
    Friend Property TypY As Integer = 0
    Friend Property TypS As String = ""
    Friend Property PIT As Double = 0

    Friend Sub New(b() As Byte, ByRef c As Integer)
        Kei = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 10).Trim : c += 10
        ' BitConverter reads these in the machine's byte order.
        TypX = BitConverter.ToInt16(b, c) : c += 2
        TypY = BitConverter.ToInt16(b, c) : c += 2
        TypS = System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()).GetString(b, c, 1).Trim : c += 1
        PIT = BitConverter.ToSingle(b, c) : c += 4
    End Sub
End Class
End Namespace
