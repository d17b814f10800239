''' <summary>
''' Holds a fixed set of UTF-16 strings packed into one compressed, XOR-masked byte block and hands
''' each one out through its own accessor. On first use, the shared constructor runs Decrypt.
''' Decrypt has Unpack and Decompress expand the embedded array into a 1872-byte buffer. It then
''' XORs every byte from index 41 on with the reversed, lower-cased UTF-8 bytes of the executing
''' assembly's full name. Each ReadTextAtN method decodes a fixed slice of that buffer starting at
''' byte N. The returned text therefore depends on both the embedded bytes and the exact assembly
''' identity.
''' </summary>
Friend NotInheritable Class StringTable
    ''' <summary>
    ''' The decoded 1872-byte buffer, typed Object but holding a Byte() once the shared constructor
    ''' finishes. Every accessor casts it back and reads a slice, so the buffer's layout fixes all
    ''' the offsets below.
    ''' </summary>
    Private Shared ReadOnly data As Object

    ''' <summary>
    ''' The Encoding used by every accessor. The shared constructor completes before any shared
    ''' member is first used, so data and this field are both set before an accessor runs.
    ''' </summary>
    Private Shared ReadOnly textEncoding As Object

    ''' <summary>
    ''' Decodes 70 bytes, indexes 228 to 297, as UTF-16 and returns the 35-character string.
    ''' GetString builds a new string on every call, and nothing is cached.
    ''' </summary>
    Friend Shared Function ReadTextAt228() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 228, 70)
    End Function

    Friend Shared Function ReadTextAt724() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 724, 56)
    End Function

    Friend Shared Function ReadTextAt1282() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1282, 52)
    End Function

    Friend Shared Function ReadTextAt1366() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1366, 122)
    End Function

    Friend Shared Function ReadTextAt298() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 298, 14)
    End Function

    Friend Shared Function ReadTextAt1006() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1006, 6)
    End Function

    Friend Shared Function ReadTextAt538() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 538, 62)
    End Function

    Friend Shared Function ReadTextAt312() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 312, 6)
    End Function

    ''' <summary>
    ''' Covers bytes 10 to 113, which is 52 characters. Bytes 10 to 40 come straight from Unpack,
    ''' while bytes from 41 on have passed through the XOR in Decrypt.
    ''' </summary>
    Friend Shared Function ReadTextAt10() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 10, 104)
    End Function

    Friend Shared Function ReadTextAt1534() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1534, 6)
    End Function

    Friend Shared Function ReadTextAt1202() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1202, 80)
    End Function

    Friend Shared Function ReadTextAt1522() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1522, 12)
    End Function

    Friend Shared Function ReadTextAt1112() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1112, 24)
    End Function

    Friend Shared Function ReadTextAt656() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 656, 10)
    End Function

    Friend Shared Function ReadTextAt534() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 534, 4)
    End Function

    Friend Shared Function ReadTextAt320() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 320, 20)
    End Function

    Friend Shared Function ReadTextAt1770() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1770, 14)
    End Function

    Friend Shared Function ReadTextAt1718() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1718, 48)
    End Function

    Friend Shared Function ReadTextAt666() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 666, 16)
    End Function

    Friend Shared Function ReadTextAt132() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 132, 2)
    End Function

    Friend Shared Function ReadTextAt600() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 600, 56)
    End Function

    Friend Shared Function ReadTextAt1082() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1082, 18)
    End Function

    Friend Shared Function ReadTextAt790() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 790, 10)
    End Function

    Friend Shared Function ReadTextAt1070() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1070, 12)
    End Function

    Friend Shared Function ReadTextAt780() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 780, 10)
    End Function

    Friend Shared Function ReadTextAt1850() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1850, 12)
    End Function

    Friend Shared Function ReadTextAt1510() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1510, 12)
    End Function

    Friend Shared Function ReadTextAt1104() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1104, 8)
    End Function

    Friend Shared Function ReadTextAt1012() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1012, 46)
    End Function

    Friend Shared Function ReadTextAt0() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 0, 10)
    End Function

    Friend Shared Function ReadTextAt1488() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1488, 22)
    End Function

    Friend Shared Function ReadTextAt986() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 986, 20)
    End Function

    Friend Shared Function ReadTextAt876() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 876, 102)
    End Function

    Friend Shared Function ReadTextAt408() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 408, 126)
    End Function

    Friend Shared Function ReadTextAt1058() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1058, 12)
    End Function

    Friend Shared Function ReadTextAt810() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 810, 66)
    End Function

    Friend Shared Function ReadTextAt1334() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1334, 32)
    End Function

    Friend Shared Function ReadTextAt682() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 682, 30)
    End Function

    Friend Shared Function ReadTextAt1784() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1784, 32)
    End Function

    Friend Shared Function ReadTextAt978() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 978, 8)
    End Function

    ''' <summary>
    ''' The largest slice: 168 bytes, so 84 characters.
    ''' </summary>
    Friend Shared Function ReadTextAt1550() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1550, 168)
    End Function

    ''' <summary>
    ''' Bytes 32 and 33 lie inside the slice of ReadTextAt10, so this returns that text's character
    ''' at index (32 - 10) / 2 = 11.
    ''' </summary>
    Friend Shared Function ReadTextAt32() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 32, 2)
    End Function

    Friend Shared Function ReadTextAt340() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 340, 68)
    End Function

    Friend Shared Function ReadTextAt114() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 114, 18)
    End Function

    ''' <summary>
    ''' Bytes 1862 to 1871 end exactly at the last element of the 1872-byte buffer. A larger count
    ''' here would make GetString throw ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function ReadTextAt1862() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1862, 10)
    End Function

    Friend Shared Function ReadTextAt318() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 318, 2)
    End Function

    Friend Shared Function ReadTextAt1136() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1136, 66)
    End Function

    ''' <summary>
    ''' Starts 10 bytes into the slice of ReadTextAt1202, so it returns the 10 characters of that
    ''' text from its index 5.
    ''' </summary>
    Friend Shared Function ReadTextAt1212() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1212, 20)
    End Function

    Friend Shared Function ReadTextAt1100() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1100, 4)
    End Function

    ''' <summary>
    ''' Bytes 4 and 5 fall inside the 0 to 9 slice of ReadTextAt0, so this returns that text's third
    ''' character. Any change to those buffer bytes changes both results.
    ''' </summary>
    Friend Shared Function ReadTextAt4() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 4, 2)
    End Function

    Friend Shared Function ReadTextAt134() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 134, 94)
    End Function

    Friend Shared Function ReadTextAt1540() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1540, 10)
    End Function

    Friend Shared Function ReadTextAt1766() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1766, 4)
    End Function

    Friend Shared Function ReadTextAt800() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 800, 10)
    End Function

    ''' <summary>
    ''' Bytes 602 to 605 sit inside the slice of ReadTextAt600, giving that text's characters at
    ''' indexes 1 and 2.
    ''' </summary>
    Friend Shared Function ReadTextAt602() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 602, 4)
    End Function

    Friend Shared Function ReadTextAt712() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 712, 12)
    End Function

    ''' <summary>
    ''' Bytes 1816 to 1849 meet the slice of ReadTextAt1850 with no gap. The non-overlapping slices
    ''' tile the whole buffer from 0 to 1872 this way.
    ''' </summary>
    Friend Shared Function ReadTextAt1816() As Object
        Return DirectCast(textEncoding, System.Text.Encoding).GetString(DirectCast(data, Byte()), 1816, 34)
    End Function

    ''' <summary>
    ''' Runs once, before any accessor, and fills data first. An exception thrown here, for example
    ''' from Decompress or Decrypt, surfaces as TypeInitializationException, and every later use of
    ''' the class fails the same way.
    ''' </summary>
    Shared Sub New()
        ' The packed form: bytes before index 20 are not read, index 20 holds format flags, and
        ' Unpack expands the payload that follows the size fields.
        data = Decrypt(New Byte() {189, 194, 191, 219, 53, 133, 239, 115, 112, 44, 143, 150, 138, 211, 61, 10, 90, 167, 127, 152, 3, 171, 0, 0, 0, 171, 0, 0, 0, 0, 0, 128, 128, 91, 0, 123, 0, 48, 0, 125, 0, 93, 0, 139, 149, 122, 118, 67, 81, 219, 48, 252, 48, 224, 48, 218, 24, 184, 48, 75, 48, 137, 48, 14, 4, 0, 0, 128, 48, 230, 48, 182, 48, 252, 92, 156, 94, 153, 92, 215, 69, 157, 13, 213, 92, 212, 21, 59, 24, 168, 69, 146, 13, 135, 92, 122, 94, 175, 92, 0, 0, 160, 128, 172, 69, 200, 13, 159, 92, 152, 94, 193, 92, 165, 69, 57, 13, 109, 92, 120, 110, 55, 108, 200, 10, 10, 189, 80, 135, 69, 252, 13, 38, 92, 45, 0, 0, 0, 128, 246, 121, 92, 59, 69, 16, 13, 53, 92, 119, 94, 117, 108, 45, 117, 61, 61, 60, 108, 221, 94, 212, 92, 144, 69, 84, 61, 76, 108, 41, 110, 0, 0, 0, 128, 50, 92, 254, 69, 25, 176, 185, 62, 44, 94, 182, 92, 51, 69, 239, 13, 2, 92, 28, 254, 58, 62, 6, 69, 78, 61, 47, 108, 58, 110, 121, 0, 0, 0, 128, 108, 41, 117, 187, 13, 205, 92, 209, 94, 214, 92, 76, 117, 16, 13, 51, 92, 26, 94, 29, 108, 36, 117, 47, 61, 63, 108, 37, 110, 234, 92, 128, 0, 0, 128, 129, 69, 168, 13, 195, 92, 189, 80, 32, 69, 229, 180, 8, 92, 62, 94, 183, 92, 18, 69, 53, 13, 255, 92, 116, 145, 60, 147, 109, 138, 62, 0, 0, 0, 128, 61, 30, 108, 26, 110, 77, 108, 9, 117, 28, 61, 24, 108, 12, 110, 29, 108, 15, 117, 15, 61, 2, 108, 85, 110, 82, 108, 2, 117, 2, 61, 10, 0, 34, 128, 21, 40, 95, 120, 78, 61, 31, 108, 16, 110, 73, 108, 76, 117, 26, 61, 3, 80, 115, 108, 3, 40, 4, 108, 28, 110, 83, 108, 11, 117, 67, 0, 4, 0, 128, 194, 95, 147, 85, 110, 137, 92, 219, 69, 173, 185, 1, 25, 110, 95, 108, 94, 117, 64, 61, 72, 108, 1, 110, 85, 108, 5, 117, 29, 61, 66, 108, 8, 0, 0, 224, 60, 110, 94, 200, 0, 61, 99, 92, 231, 94, 74, 225, 185, 39, 55, 13, 231, 92, 42, 94, 188, 92, 2, 69, 7, 173, 107, 62, 31, 129, 2, 119, 2, 90, 0, 0, 130, 0, 160, 61, 61, 35, 108, 51, 110, 105, 108, 59, 153, 3, 62, 108, 48, 110, 97, 40, 1, 61, 27, 108, 67, 110, 9, 108, 95, 117, 92, 61, 34, 73, 3, 89, 17, 4, 16, 145, 209, 2, 50, 61, 33, 129, 2, 94, 108, 30, 117, 1, 249, 2, 26, 110, 91, 108, 24, 117, 50, 61, 59, 80, 83, 108, 8, 80, 27, 108, 6, 240, 47, 117, 34, 130, 2, 136, 27, 17, 4, 7, 110, 88, 193, 3, 26, 61, 58, 153, 3, 79, 108, 31, 117, 7, 153, 3, 27, 120, 57, 117, 0, 61, 5, 108, 27, 110, 78, 240, 15, 61, 0, 0, 64, 0, 192, 108, 25, 110, 127, 17, 234, 59, 96, 13, 138, 92, 137, 94, 139, 145, 6, 135, 13, 200, 92, 206, 94, 206, 92, 213, 69, 207, 70, 106, 24, 177, 138, 117, 24, 0, 0, 128, 97, 13, 32, 65, 6, 6, 5, 166, 13, 144, 92, 158, 94, 104, 92, 224, 69, 8, 13, 40, 92, 11, 94, 102, 92, 255, 69, 108, 13, 63, 108, 38, 110, 0, 0, 160, 130, 126, 108, 65, 117, 165, 84, 76, 252, 218, 224, 110, 35, 101, 44, 181, 94, 76, 108, 35, 110, 11, 121, 5, 8, 225, 1, 7, 25, 6, 62, 117, 11, 61, 26, 3, 168, 0, 160, 169, 2, 134, 92, 92, 61, 92, 108, 71, 110, 14, 108, 14, 201, 5, 41, 49, 2, 89, 153, 3, 93, 61, 94, 108, 66, 110, 5, 108, 89, 117, 94, 61, 41, 65, 6, 50, 1, 0, 0, 130, 249, 7, 252, 13, 56, 92, 92, 60, 21, 25, 11, 69, 35, 13, 18, 92, 46, 94, 174, 92, 109, 138, 111, 194, 109, 147, 22, 95, 63, 108, 54, 110, 106, 17, 81, 176, 168, 65, 6, 0, 61, 42, 137, 4, 79, 108, 1, 105, 6, 51, 108, 39, 233, 3, 15, 10, 65, 6, 110, 84, 108, 26, 225, 1, 150, 7, 45, 97, 4, 16, 110, 92, 233, 3, 11, 57, 9, 38, 3, 81, 0, 131, 9, 2, 134, 42, 46, 108, 32, 110, 110, 108, 134, 2, 66, 108, 22, 153, 8, 8, 200, 186, 63, 226, 49, 106, 92, 10, 69, 42, 89, 7, 30, 195, 18, 94, 82, 92, 109, 68, 1, 0, 160, 69, 61, 201, 10, 223, 94, 234, 113, 8, 137, 49, 12, 26, 94, 105, 92, 69, 39, 70, 72, 11, 92, 56, 94, 67, 92, 55, 69, 253, 13, 109, 147, 134, 162, 63, 20, 81, 81, 149, 117, 33, 89, 2, 33, 129, 2, 45, 117, 60, 73, 3, 41, 110, 112, 169, 2, 13, 9, 2, 26, 241, 5, 3, 117, 8, 121, 10, 41, 120, 5, 65, 6, 8, 249, 2, 74, 145, 6, 50, 61, 160, 168, 138, 128, 47, 108, 0, 110, 79, 129, 7, 11, 201, 10, 1, 110, 107, 209, 7, 28, 169, 7, 28, 89, 2, 2, 169, 7, 57, 177, 4, 84, 108, 2, 153, 3, 24, 108, 20, 110, 81, 108, 0, 17, 69, 129, 128, 81, 10, 9, 108, 13, 193, 3, 63, 117, 45, 153, 8, 37, 25, 6, 32, 117, 39, 185, 1, 59, 57, 9, 0, 117, 12, 61, 93, 108, 134, 47, 186, 69, 204, 13, 175, 92, 162, 4, 0, 64, 132, 94, 250, 129, 7, 166, 13, 46, 17, 243, 32, 177, 51, 109, 69, 227, 108, 202, 50, 234, 53, 113, 228, 59, 49, 7, 35, 92, 21, 89, 7, 40, 69, 64, 61, 42, 2, 2, 128, 15, 49, 2, 89, 225, 1, 68, 49, 2, 39, 110, 120, 1, 15, 103, 100, 183, 15, 55, 110, 72, 249, 2, 2, 61, 8, 108, 91, 110, 61, 34, 199, 249, 10, 28, 32, 5, 64, 4, 144, 161, 5, 73, 169, 2, 27, 61, 9, 108, 181, 94, 155, 92, 159, 69, 131, 113, 8, 188, 94, 231, 145, 1, 214, 13, 254, 92, 254, 251, 114, 92, 99, 65, 16, 27, 225, 0, 0, 8, 160, 160, 60, 100, 92, 231, 69, 49, 13, 237, 92, 27, 94, 84, 252, 107, 39, 4, 13, 76, 225, 6, 114, 108, 40, 117, 43, 61, 185, 92, 212, 169, 17, 135, 1, 4, 0, 132, 241, 15, 32, 92, 254, 231, 89, 92, 39, 69, 228, 170, 122, 254, 251, 71, 26, 47, 36, 116, 194, 93, 94, 200, 94, 232, 92, 164, 249, 17, 203, 92, 215, 94, 42, 10, 128, 182, 134, 185, 1, 209, 185, 1, 85, 97, 9, 76, 117, 6, 41, 5, 1, 201, 15, 86, 117, 65, 61, 67, 108, 2, 110, 74, 108, 27, 97, 4, 31, 49, 7, 6, 75, 13, 177, 14, 134, 117, 66, 64, 84, 21, 149, 117, 4, 61, 28, 108, 34, 73, 8, 2, 117, 40, 10, 165, 80, 201, 5, 49, 33, 8, 16, 1, 5, 37, 25, 6, 2, 138, 202, 41, 117, 22, 17, 4, 16, 65, 1, 24, 18, 205, 235, 63, 128, 0, 160, 136, 251, 42, 57, 13, 10, 92, 49, 193, 18, 133, 69, 202, 13, 215, 92, 134, 94, 132, 92, 11, 69, 1, 33, 3, 123, 161, 15, 4, 117, 26, 9, 2, 5, 110, 7, 84, 49, 88, 244, 108, 67, 9, 2, 27, 138, 32, 66, 145, 6, 15, 185, 11, 83, 108, 15, 49, 2, 6, 85, 19, 108, 6, 117, 30, 129, 2, 6, 35, 2, 200, 9, 108, 27, 249, 17, 31, 200, 142, 127, 11, 156, 4, 170, 86, 17, 148, 3, 89, 7, 89, 25, 1, 29, 9, 2, 27, 9, 2, 67, 138, 17, 134, 2, 25, 240, 8, 120, 73, 105, 6, 64, 61, 4, 33, 18, 80, 108, 0, 117, 42, 41, 15, 6, 160, 0, 117, 106, 68, 171, 138, 15, 97, 19, 59, 105, 11, 1, 241, 10, 134, 197, 115, 108, 60, 33, 8, 2, 108, 23, 145, 1, 35, 240, 134, 27, 81, 193, 13, 93, 9, 22, 35, 193, 3, 30, 89, 2, 206, 73, 8, 215, 92, 221, 17, 0, 0, 144, 113, 23, 219, 92, 146, 201, 15, 2, 69, 147, 181, 173, 56, 120, 58, 85, 92, 198, 69, 132, 13, 212, 92, 191, 94, 214, 92, 185, 69, 207, 65, 16, 158, 94, 8, 0, 24, 128, 48, 56, 2, 49, 12, 54, 92, 249, 94, 118, 92, 32, 69, 67, 183, 246, 55, 32, 94, 177, 10, 200, 14, 230, 110, 69, 99, 61, 102, 108, 176, 49, 103, 92, 0, 0, 128, 192, 65, 255, 244, 102, 53, 92, 254, 94, 181, 92, 42, 69, 5, 13, 59, 92, 19, 94, 114, 92, 12, 69, 59, 185, 16, 119, 94, 48, 108, 102, 117, 6, 10, 168, 2, 136, 130, 78, 78, 110, 161, 20, 143, 81, 10, 206, 129, 17, 212, 41, 5, 231, 249, 15, 24, 56, 236, 125, 33, 63, 113, 13, 148, 94, 254, 241, 25, 146, 9, 2, 18, 94, 100, 92, 110, 0, 20, 20, 192, 69, 95, 61, 89, 108, 55, 110, 10, 108, 85, 193, 3, 88, 81, 20, 123, 108, 42, 117, 90, 105, 11, 65, 121, 10, 89, 117, 93, 61, 45, 108, 76, 110, 4, 217, 24, 136, 8, 16, 192, 87, 61, 85, 241, 20, 120, 108, 92, 9, 17, 63, 108, 29, 209, 12, 27, 117, 59, 61, 62, 108, 57, 110, 22, 30, 162, 94, 208, 92, 220, 69, 135, 13, 140, 209, 22, 133, 90, 20, 128, 11, 246, 4, 57, 177, 9, 44, 94, 63, 92, 150, 207, 113, 113, 13, 5, 193, 8, 11, 66, 4, 31, 65, 21, 25, 108, 7, 153, 23, 9, 25, 6, 105, 2, 65, 2, 199, 50, 65, 255, 187, 115, 8, 0, 0, 128, 180, 5, 120, 209, 27, 97, 117, 100, 61, 98, 92})
        ' UTF-16 little-endian uses two bytes per character, which is why every accessor offset
        ' and count is even.
        textEncoding = System.Text.Encoding.Unicode
    End Sub

    ''' <summary>
    ''' Expands the packed bytes, then XORs them with a key built from the executing assembly's
    ''' identity. The same embedded array therefore yields different text if any part of the full
    ''' name changes, such as the name, version, culture or public key token.
    ''' </summary>
    Private Shared Function Decrypt(o As Object) As Object
        ' New Byte(1871) gives 1872 elements, the same size that Decompress and Unpack are
        ' hard-coded to fill.
        Dim buffer As Byte() = New Byte(1871) {}

        ' The length Unpack returns is not used here. The buffer is taken as fully written.
        Unpack(DirectCast(o, Byte()), buffer)
        ' The key is the UTF-8 bytes of the lower-cased full name, so the casing of the name has
        ' no effect but every character in it does.
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(System.Reflection.Assembly.GetExecutingAssembly().FullName.ToLower())
        ' Sets the key period. keyOffset is the key length minus 56, wrapped into 0 to 255, so a
        ' 100-byte name gives 44.
        Dim keyOffset As Byte = CByte((keyBytes.Length - 56) And &HFF)

        ' After reversing, index 0 is the last byte of the full name, so the key is read from the
        ' end of the name backwards.
        Array.Reverse(keyBytes)

        ' Bytes 0 to 40 stay as Unpack wrote them; only indexes 41 to 1871 are XORed.
        For i As Integer = 41 To buffer.Length - 1
            ' Not CInt(keyOffset) equals -(keyOffset + 1), and VB Mod takes the sign of the
            ' dividend, so the index is i Mod (keyOffset + 1). With keyOffset 44, i = 41 uses key
            ' byte 41 and i = 45 wraps to key byte 0. The index can reach keyOffset, so the key
            ' must be longer than keyOffset or this line throws IndexOutOfRangeException.
            buffer(i) = CByte(buffer(i) Xor keyBytes(i Mod (Not CInt(keyOffset))))
        Next

        Return buffer
    End Function

    ''' <summary>
    ''' Builds a little-endian unsigned value from count bytes (1 to 4) at offset, so bytes 0x34 and
    ''' 0x12 with count 2 give 0x1234. Any other count returns 0. Decompress always asks for 4 bytes
    ''' and masks off the bits a shorter token does not own.
    ''' </summary>
    Private Shared Function ReadUInt32(o As Object, offset As Integer, count As Integer) As UInteger
        Select Case count
            Case 4
                Return CUInt(DirectCast(o, Byte())(offset)) + (CUInt(DirectCast(o, Byte())(offset + 1)) << 8) + (CUInt(DirectCast(o, Byte())(offset + 2)) << 16) + (CUInt(DirectCast(o, Byte())(offset + 3)) << 24)
            Case 3
                Return CUInt(DirectCast(o, Byte())(offset)) + (CUInt(DirectCast(o, Byte())(offset + 1)) << 8) + (CUInt(DirectCast(o, Byte())(offset + 2)) << 16)
            Case 2
                Return CUInt(DirectCast(o, Byte())(offset)) + (CUInt(DirectCast(o, Byte())(offset + 1)) << 8)
            Case 1
                Return CUInt(DirectCast(o, Byte())(offset))
        End Select

        Return 0UI
    End Function

    ''' <summary>
    ''' Copies one byte at a time from low index to high. Within one array, when the gap is smaller
    ''' than count, later reads see bytes this loop just wrote: distance 1 with count 5 repeats one
    ''' byte five times. Array.Copy acts as if copying through a temporary buffer, so it would give
    ''' different output.
    ''' </summary>
    Private Shared Sub CopyBytes(source As Object, sourceIndex As Integer, destination As Object, destinationIndex As Integer, count As Integer)
        For index As Integer = 0 To count - 1
            DirectCast(destination, Byte())(destinationIndex + index) = DirectCast(source, Byte())(sourceIndex + index)
        Next
    End Sub

    ''' <summary>
    ''' Expands an LZ-style stream into exactly 1872 bytes starting at destinationIndex. A 32-bit
    ''' control word supplies one bit per item. A set bit means a back-reference token that copies
    ''' earlier output, and a clear bit means literal bytes taken straight from source.
    ''' </summary>
    Private Shared Sub Decompress(source As Byte(), sourceIndex As Integer, destination As Byte(), destinationIndex As Integer)
        Dim inPos As Integer = sourceIndex
        Dim outPos As Integer = destinationIndex
        ' The output size is fixed here, not read from the stream.
        Dim outEnd As Integer = destinationIndex + 1872
        ' Literal steps copy 4 bytes at once, so the main loop stops 3 bytes before the end and
        ' the tail loop finishes without writing past outEnd.
        Dim outLimit As Integer = outEnd - 3
        ' Starting at 1 makes the first pass load a control word.
        Dim flags As UInteger = 1UI

        ' Outputs too short to hold a token are stored raw after one 4-byte control word, which is
        ' skipped.
        If outPos >= outLimit Then
            inPos += 4

            While outPos < outEnd
                destination(outPos) = source(inPos)
                outPos += 1
                inPos += 1
            End While

            Return
        End If

        While True
            ' flags = 1 means the current word is used up and the next one is loaded. The stream's
            ' control words must therefore carry a high marker bit above their item bits.
            If flags = 1UI Then
                flags = ReadUInt32(source, inPos, 4)
                inPos += 4
            End If

            ' Reads 4 bytes ahead; each branch below masks the bits it needs and advances inPos by
            ' the token's real size.
            Dim token As UInteger = ReadUInt32(source, inPos, 4)

            ' A set low flag bit marks a back-reference, and the bit is consumed here.
            If (flags And 1UI) = 1UI Then
                flags >>= 1
                Dim distance As UInteger

                ' Low token bits 00: a one-byte token with distance in bits 2 to 7 (up to 63) and
                ' length 3. Token byte 20 gives distance 20 >> 2 = 5, copying 3 bytes from 5 back.
                If (token And 3UI) = 0UI Then
                    distance = (token And 255UI) >> 2
                    CopyBytes(destination, outPos - CInt(distance), destination, outPos, 3)
                    outPos += 3
                    inPos += 1
                ElseIf (token And 2UI) = 0UI Then
                    ' Low bits 01: a two-byte token with a 14-bit distance, still length 3.
                    distance = (token And 65535UI) >> 2
                    CopyBytes(destination, outPos - CInt(distance), destination, outPos, 3)
                    outPos += 3
                    inPos += 2
                Else
                    ' Bit 1 set: these forms also encode a length, and bits 0, 2 and 3 tell them
                    ' apart.
                    Dim length As UInteger

                    If (token And 1UI) = 0UI Then
                        ' Low bits 10: a two-byte token with distance in bits 6 to 15 and length
                        ' in bits 2 to 5 plus 3 (3 to 18). Token 294 gives distance 294 >> 6 = 4
                        ' and length (73 And 15) + 3 = 12.
                        distance = (token And 65535UI) >> 6
                        length = ((token >> 2) And 15UI) + 3UI
                        CopyBytes(destination, outPos - CInt(distance), destination, outPos, CInt(length))
                        outPos += CInt(length)
                        inPos += 2
                    ElseIf (token And 4UI) = 0UI Then
                        ' Low bits 011: a three-byte token with a 16-bit distance in bits 8 to 23
                        ' and length in bits 3 to 7 plus 3 (3 to 34).
                        distance = (token And 16777215UI) >> 8
                        length = ((token >> 3) And 31UI) + 3UI
                        CopyBytes(destination, outPos - CInt(distance), destination, outPos, CInt(length))
                        outPos += CInt(length)
                        inPos += 3
                    ElseIf (token And 8UI) = 0UI Then
                        ' Low bits 0111: a four-byte token with a 17-bit distance in bits 15 to 31
                        ' and an 11-bit length plus 3.
                        distance = token >> 15

                        ' A zero distance selects the extended form. There, length and distance
                        ' follow as two full 32-bit words, consuming 12 bytes in all.
                        If distance <> 0UI Then
                            length = ((token >> 4) And 2047UI) + 3UI
                            inPos += 4
                        Else
                            length = ReadUInt32(source, inPos + 4, 4)
                            distance = ReadUInt32(source, inPos + 8, 4)
                            inPos += 12
                        End If

                        CopyBytes(destination, outPos - CInt(distance), destination, outPos, CInt(length))
                        outPos += CInt(length)
                    Else
                        ' Low bits 1111: a run of one repeated byte taken from bits 16 to 23, with
                        ' a 12-bit count in bits 4 to 15.
                        Dim fillByte As Byte = CByte((token >> 16) And 255UI)
                        length = (token >> 4) And 4095UI

                        ' A zero count selects the long form, where the real count is the 32-bit
                        ' word after the 3-byte token, consuming 7 bytes.
                        If length <> 0UI Then
                            inPos += 3
                        Else
                            length = ReadUInt32(source, inPos + 3, 4)
                            inPos += 7
                        End If

                        ' CLng keeps a large UInteger count from overflowing an Integer loop
                        ' bound.
                        For index As Long = 0 To CLng(length) - 1
                            destination(outPos) = fillByte
                            outPos += 1
                        Next
                    End If
                End If
            Else
                ' A clear flag bit marks literals. Four source bytes are copied at once, and only
                ' literalCount of them are kept; the next item overwrites the extras.
                CopyBytes(source, inPos, destination, outPos, 4)
                ' Counts the run of clear flag bits from bit 0, capped at 4. Bit 0 is clear on
                ' this path. Bit 1 set gives 1; else bit 2 set gives 2; else bit 3 set gives 3;
                ' else 4. Low nibble 0100 traces 4, 2, 1, giving 2 literals.
                Dim literalBits As Integer = CInt(flags And 15UI)
                Dim literalCount As Integer = 0

                If literalBits Mod 2 = 0 Then
                    literalBits = literalBits \ 2

                    If literalBits Mod 2 > 0 Then
                        literalCount = 1
                    Else
                        literalBits = literalBits \ 2
                        literalCount = If(literalBits Mod 2 > 0, 2, If(literalBits = 0, 4, 3))
                    End If
                End If

                ' Consumes one flag bit per literal byte, keeping flags in step with the items in
                ' the stream.
                outPos += literalCount
                inPos += literalCount
                flags >>= literalCount

                ' Only a literal step ends the main loop; the last bytes before outEnd go to the
                ' tail loop.
                If outPos >= outLimit Then
                    Exit While
                End If
            End If
        End While

        ' In the tail, every remaining byte is a literal, copied singly so nothing lands past
        ' outEnd.
        While outPos < outEnd
            ' A used-up control word is skipped rather than read. flags restarts at the top bit,
            ' so 2147483648 shifted right 31 times reaches 1 again after 31 more bytes.
            If flags = 1UI Then
                inPos += 4
                flags = 2147483648UI
            End If

            If 1 > destinationIndex + 1872 - outPos Then
                Return
            End If

            destination(outPos) = source(inPos)
            outPos += 1
            inPos += 1
            flags >>= 1
        End While
    End Sub

    ''' <summary>
    ''' Reads the format flag at source index 20 and expands the payload after the size fields into
    ''' the first 1872 bytes of destination.
    ''' </summary>
    Private Shared Function Unpack(source As Byte(), destination As Byte()) As Integer
        If (source(20) And &H0) = 0 Then
            ' Flag bit 1 selects 4-byte size fields instead of 1-byte ones. headerSize counts the
            ' flag byte plus two such fields. One-byte fields give 3, so the payload starts at
            ' index 23; 4-byte fields give 9, so it starts at 29.
            Dim sizeBytes As Integer = If((source(20) And &H2) = &H2, 4, 1)
            Dim headerSize As Integer = 2 * sizeBytes + 1

            ' Flag bit 0 marks a compressed payload for Decompress; otherwise the 1872 bytes are
            ' stored as they are and copied directly.
            If (source(20) And &H1) = 1 Then
                Decompress(source, 20 + headerSize, destination, 0)
            Else
                CopyBytes(source, 20 + headerSize, destination, 0, 1872)
            End If

            ' The size fields are never read, so the result is 1872 whatever they hold.
            Return 1872
        End If

        Return 0
    End Function
End Class
