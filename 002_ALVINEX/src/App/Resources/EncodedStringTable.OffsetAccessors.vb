Imports ALVINEX
Imports System.Text

Namespace Global.App.Resources
Partial Friend NotInheritable Class EncodedStringTable

    ''' <summary>
    ''' These methods are Friend and Shared, so any code in the assembly can call them without an
    ''' instance. Nothing is cached here, so every call decodes the bytes again.
    ''' </summary>
    Friend Shared Function Decode26026_16() As String
        ' GetString takes a byte index and a byte count, not characters. With a one-byte encoding
        ' these 16 bytes give 16 characters; with a two-byte encoding they give 8.
        Return _textEncoding.GetString(_encodedData, 26026, 16)
    End Function
    ''' <summary>
    ''' Reads bytes 25862 to 25883. Decode25850_12 ends at 25861 and Decode25884_66 starts at 25884,
    ''' so these three ranges form one unbroken run from 25850 to 25949. If this count grew, the
    ''' string would take in the first bytes of Decode25884_66.
    ''' </summary>
    Friend Shared Function Decode25862_22() As String
        Return _textEncoding.GetString(_encodedData, 25862, 22)
    End Function
    ''' <summary>
    ''' Covers 25752 to 25773. Two unused bytes sit on each side: 25750 and 25751 after
    ''' Decode25738_12, and 25774 and 25775 before Decode25776_12. So the count can grow by two, or
    ''' the start can move back by two, without touching a neighbour's bytes.
    ''' </summary>
    Friend Shared Function Decode25752_22() As String
        Return _textEncoding.GetString(_encodedData, 25752, 22)
    End Function
    ''' <summary>
    ''' Covers 25656 to 25679, starting on the byte after Decode25610_46 ends at 25655. As an
    ''' example of sizes, a one-byte encoding turns these 24 bytes into 24 characters and a two-byte
    ''' encoding into 12.
    ''' </summary>
    Friend Shared Function Decode25656_24() As String
        Return _textEncoding.GetString(_encodedData, 25656, 24)
    End Function
    ''' <summary>
    ''' Covers 25468 to 25489, directly after Decode25450_18 (25450 to 25467). If _encodedData held
    ''' fewer than 25490 bytes, GetString would throw ArgumentOutOfRangeException rather than return
    ''' a shorter string, so the array length has to cover every end point used here.
    ''' </summary>
    Friend Shared Function Decode25468_22() As String
        Return _textEncoding.GetString(_encodedData, 25468, 22)
    End Function
    ''' <summary>
    ''' Covers 25344 to 25365. Decode25370_14 starts at 25370, which leaves the four bytes 25366 to
    ''' 25369 between them.
    ''' </summary>
    Friend Shared Function Decode25344_22() As String
        Return _textEncoding.GetString(_encodedData, 25344, 22)
    End Function
    ''' <summary>
    ''' Covers 25238 to 25261. Decode25214_24 ends at 25237, so these two 24-byte ranges sit back to
    ''' back, and moving this start back by even one byte would take the last byte of that string.
    ''' </summary>
    Friend Shared Function Decode25238_24() As String
        Return _textEncoding.GetString(_encodedData, 25238, 24)
    End Function
    ''' <summary>
    ''' Covers 25038 to 25065. Six bytes (25066 to 25071) separate it from Decode25072_14.
    ''' </summary>
    Friend Shared Function Decode25038_28() As String
        Return _textEncoding.GetString(_encodedData, 25038, 28)
    End Function
    ''' <summary>
    ''' Covers 24856 to 24883. Decode24888_24 starts four bytes after this range ends.
    ''' </summary>
    Friend Shared Function Decode24856_28() As String
        Return _textEncoding.GetString(_encodedData, 24856, 28)
    End Function
    ''' <summary>
    ''' Covers 24632 to 24661. Decode24662_12 (24662 to 24673) and Decode24674_28 (24674 to 24701)
    ''' follow with no gap, so the three read one continuous stretch of 70 bytes.
    ''' </summary>
    Friend Shared Function Decode24632_30() As String
        Return _textEncoding.GetString(_encodedData, 24632, 30)
    End Function
    ''' <summary>
    ''' Covers 22694 to 22715. Each call decodes again from the shared array, so anything that
    ''' writes into _encodedData changes what later calls return; a result already returned does not
    ''' change, because it is a separate String.
    ''' </summary>
    Friend Shared Function Decode22694_22() As String
        Return _textEncoding.GetString(_encodedData, 22694, 22)
    End Function
    ''' <summary>
    ''' Covers 22574 to 22595 and ends on the byte before Decode22596_24 starts, so lengthening it
    ''' would take in bytes of that string.
    ''' </summary>
    Friend Shared Function Decode22574_22() As String
        Return _textEncoding.GetString(_encodedData, 22574, 22)
    End Function
    ''' <summary>
    ''' Covers 22340 to 22363. It starts on the byte after Decode22310_30 ends at 22339.
    ''' </summary>
    Friend Shared Function Decode22340_24() As String
        Return _textEncoding.GetString(_encodedData, 22340, 24)
    End Function
    ''' <summary>
    ''' Covers 22138 to 22159. Decode22102_24 ends at 22125 and Decode22170_24 starts at 22170, so
    ''' this range shares no byte with either.
    ''' </summary>
    Friend Shared Function Decode22138_22() As String
        Return _textEncoding.GetString(_encodedData, 22138, 22)
    End Function
    ''' <summary>
    ''' Covers 21870 to 21891. It sits between Decode21846_4, which ends at 21849, and
    ''' Decode21900_24, with free bytes on both sides.
    ''' </summary>
    Friend Shared Function Decode21870_22() As String
        Return _textEncoding.GetString(_encodedData, 21870, 22)
    End Function
    ''' <summary>
    ''' Covers 21664 to 21687, the third of four back-to-back ranges: Decode21606_4 (21606 to
    ''' 21609), Decode21610_54 (21610 to 21663), this one, then Decode21688_24 (21688 to 21711).
    ''' </summary>
    Friend Shared Function Decode21664_24() As String
        Return _textEncoding.GetString(_encodedData, 21664, 24)
    End Function
    ''' <summary>
    ''' Covers 21414 to 21441. Decode21456_24 starts 14 bytes after this range ends.
    ''' </summary>
    Friend Shared Function Decode21414_28() As String
        Return _textEncoding.GetString(_encodedData, 21414, 28)
    End Function
    ''' <summary>
    ''' Covers 21228 to 21255. With a two-byte encoding the 28 bytes give 14 characters.
    ''' </summary>
    Friend Shared Function Decode21228_28() As String
        Return _textEncoding.GetString(_encodedData, 21228, 28)
    End Function
    ''' <summary>
    ''' Covers 21064 to 21093. At 30 bytes, a two-byte encoding yields 15 characters and a one-byte
    ''' encoding yields 30.
    ''' </summary>
    Friend Shared Function Decode21064_30() As String
        Return _textEncoding.GetString(_encodedData, 21064, 30)
    End Function
    ''' <summary>
    ''' Covers 24448 to 24469. Twelve bytes separate it from Decode24482_50.
    ''' </summary>
    Friend Shared Function Decode24448_22() As String
        Return _textEncoding.GetString(_encodedData, 24448, 22)
    End Function
    Friend Shared Function Decode24298_22() As String
        Return _textEncoding.GetString(_encodedData, 24298, 22)
    End Function
    ''' <summary>
    ''' Covers 24058 to 24081. Decode24086_60 starts four bytes later, at 24086.
    ''' </summary>
    Friend Shared Function Decode24058_24() As String
        Return _textEncoding.GetString(_encodedData, 24058, 24)
    End Function
    ''' <summary>
    ''' Covers 23856 to 23877. Decode23888_24 starts ten bytes after this range ends.
    ''' </summary>
    Friend Shared Function Decode23856_22() As String
        Return _textEncoding.GetString(_encodedData, 23856, 22)
    End Function
    ''' <summary>
    ''' Covers 23702 to 23723 and ends directly before Decode23724_12 (23724 to 23735).
    ''' </summary>
    Friend Shared Function Decode23702_22() As String
        Return _textEncoding.GetString(_encodedData, 23702, 22)
    End Function
    Friend Shared Function Decode23572_24() As String
        Return _textEncoding.GetString(_encodedData, 23572, 24)
    End Function
    ''' <summary>
    ''' Covers 23400 to 23427. Decode23432_46 starts four bytes after the end.
    ''' </summary>
    Friend Shared Function Decode23400_28() As String
        Return _textEncoding.GetString(_encodedData, 23400, 28)
    End Function
    ''' <summary>
    ''' Covers 23192 to 23219, directly before Decode23220_24 (23220 to 23243). Decode23156_34 ends
    ''' at 23189, which leaves only bytes 23190 and 23191 free in front of this start.
    ''' </summary>
    Friend Shared Function Decode23192_28() As String
        Return _textEncoding.GetString(_encodedData, 23192, 28)
    End Function
    ''' <summary>
    ''' Covers 23050 to 23079 and ends on the byte before Decode23080_24 (23080 to 23103) begins.
    ''' </summary>
    Friend Shared Function Decode23050_30() As String
        Return _textEncoding.GetString(_encodedData, 23050, 30)
    End Function
    ''' <summary>
    ''' Covers 20850 to 20871. Decode20872_16 (20872 to 20887) follows with no gap.
    ''' </summary>
    Friend Shared Function Decode20850_22() As String
        Return _textEncoding.GetString(_encodedData, 20850, 22)
    End Function
    ''' <summary>
    ''' Covers 20634 to 20655 and starts right after Decode20618_16 ends at 20633.
    ''' </summary>
    Friend Shared Function Decode20634_22() As String
        Return _textEncoding.GetString(_encodedData, 20634, 22)
    End Function
    ''' <summary>
    ''' Covers 20514 to 20537 and starts right after Decode20500_14 ends at 20513. Decode20470_18
    ''' ends at 20487, short of both.
    ''' </summary>
    Friend Shared Function Decode20514_24() As String
        Return _textEncoding.GetString(_encodedData, 20514, 24)
    End Function
    Friend Shared Function Decode20374_22() As String
        Return _textEncoding.GetString(_encodedData, 20374, 22)
    End Function
    Friend Shared Function Decode20226_22() As String
        Return _textEncoding.GetString(_encodedData, 20226, 22)
    End Function
    ''' <summary>
    ''' Covers 20090 to 20113, directly after the four bytes of Decode20086_4 (20086 to 20089).
    ''' </summary>
    Friend Shared Function Decode20090_24() As String
        Return _textEncoding.GetString(_encodedData, 20090, 24)
    End Function
    ''' <summary>
    ''' Covers 9160 to 9187. Where a method sits in the class has no effect on its result; only the
    ''' offset and count passed to GetString matter.
    ''' </summary>
    Friend Shared Function Decode9160_28() As String
        Return _textEncoding.GetString(_encodedData, 9160, 28)
    End Function
    ''' <summary>
    ''' Covers 19630 to 19657. Decode19658_22 (19658 to 19679) and Decode19680_24 (19680 to 19703)
    ''' follow with no gap, so the three cover 19630 to 19703 with no byte left over.
    ''' </summary>
    Friend Shared Function Decode19630_28() As String
        Return _textEncoding.GetString(_encodedData, 19630, 28)
    End Function
    Friend Shared Function Decode19418_30() As String
        Return _textEncoding.GetString(_encodedData, 19418, 30)
    End Function
    ''' <summary>
    ''' Covers 23156 to 23189. It ends two bytes before Decode23192_28.
    ''' </summary>
    Friend Shared Function Decode23156_34() As String
        Return _textEncoding.GetString(_encodedData, 23156, 34)
    End Function
    ''' <summary>
    ''' Covers 22802 to 22865. These 64 bytes make one of the longer strings here: 32 characters
    ''' with a two-byte encoding.
    ''' </summary>
    Friend Shared Function Decode22802_64() As String
        Return _textEncoding.GetString(_encodedData, 22802, 64)
    End Function
    Friend Shared Function Decode22310_30() As String
        Return _textEncoding.GetString(_encodedData, 22310, 30)
    End Function
    ''' <summary>
    ''' Covers 22020 to 22057, directly before Decode22058_24 (22058 to 22081).
    ''' </summary>
    Friend Shared Function Decode22020_38() As String
        Return _textEncoding.GetString(_encodedData, 22020, 38)
    End Function
    ''' <summary>
    ''' Covers 21610 to 21663, with Decode21606_4 ending on the byte before and Decode21664_24
    ''' starting on the byte after, so neither end can move without overlapping a neighbour.
    ''' </summary>
    Friend Shared Function Decode21610_54() As String
        Return _textEncoding.GetString(_encodedData, 21610, 54)
    End Function
    Friend Shared Function Decode23766_54() As String
        Return _textEncoding.GetString(_encodedData, 23766, 54)
    End Function
    ''' <summary>
    ''' Covers 23432 to 23477. Decode23478_6 (23478 to 23483) follows with no gap, and Decode23488_6
    ''' starts four bytes after that.
    ''' </summary>
    Friend Shared Function Decode23432_46() As String
        Return _textEncoding.GetString(_encodedData, 23432, 46)
    End Function
    Friend Shared Function Decode24222_28() As String
        Return _textEncoding.GetString(_encodedData, 24222, 28)
    End Function
    Friend Shared Function Decode23946_26() As String
        Return _textEncoding.GetString(_encodedData, 23946, 26)
    End Function
    ''' <summary>
    ''' Bytes 268 to 271 lie inside the range of Decode264_10 (264 to 273), so changing them changes
    ''' both strings.
    ''' </summary>
    Friend Shared Function Decode268_4() As String
        ' These four bytes give two characters with a two-byte encoding and four with a one-byte
        ' encoding. Either way they come out of the middle of the Decode264_10 string.
        Return _textEncoding.GetString(_encodedData, 268, 4)
    End Function
    Friend Shared Function Decode14284_4() As String
        ' Covers 14284 to 14287. Decode14300_22 starts twelve bytes after it ends.
        Return _textEncoding.GetString(_encodedData, 14284, 4)
    End Function
    ''' <summary>
    ''' Bytes 28376 to 28379 are the last four bytes of Decode28354_26 (28354 to 28379), so the two
    ''' strings share their ending bytes.
    ''' </summary>
    Friend Shared Function Decode28376_4() As String
        Return _textEncoding.GetString(_encodedData, 28376, 4)
    End Function
    Friend Shared Function Decode28748_24() As String
        Return _textEncoding.GetString(_encodedData, 28748, 24)
    End Function
    Friend Shared Function Decode28480_24() As String
        ' Covers 28480 to 28503, directly before Decode28504_12 (28504 to 28515).
        Return _textEncoding.GetString(_encodedData, 28480, 24)
    End Function
    ''' <summary>
    ''' The last four bytes of this range are also read alone by Decode28376_4.
    ''' </summary>
    Friend Shared Function Decode28354_26() As String
        Return _textEncoding.GetString(_encodedData, 28354, 26)
    End Function
    Friend Shared Function Decode28118_24() As String
        ' Covers 28118 to 28141 and ends on the byte before Decode28142_78 begins.
        Return _textEncoding.GetString(_encodedData, 28118, 24)
    End Function
    Friend Shared Function Decode27960_26() As String
        Return _textEncoding.GetString(_encodedData, 27960, 26)
    End Function
    Friend Shared Function Decode27846_24() As String
        ' Covers 27846 to 27869. Decode27822_22 ends at 27843, so bytes 27844 and 27845 separate
        ' the two.
        Return _textEncoding.GetString(_encodedData, 27846, 24)
    End Function
    Friend Shared Function Decode27554_24() As String
        ' Covers 27554 to 27577, directly before Decode27578_52 (27578 to 27629).
        Return _textEncoding.GetString(_encodedData, 27554, 24)
    End Function
    Friend Shared Function Decode27406_24() As String
        Return _textEncoding.GetString(_encodedData, 27406, 24)
    End Function
    ''' <summary>
    ''' Same start as Decode27090_26. Bytes 27090 to 27113 are shared, and this range stops two
    ''' bytes earlier (27114 against 27116).
    ''' </summary>
    Friend Shared Function Decode27090_24() As String
        Return _textEncoding.GetString(_encodedData, 27090, 24)
    End Function
    ''' <summary>
    ''' Reads two bytes past Decode27090_24. As long as byte 27114 starts a new character, that
    ''' method's result matches the start of this one.
    ''' </summary>
    Friend Shared Function Decode27090_26() As String
        Return _textEncoding.GetString(_encodedData, 27090, 26)
    End Function
    Friend Shared Function Decode26938_10() As String
        ' Covers 26938 to 26947. Decode26960_16 starts twelve bytes later.
        Return _textEncoding.GetString(_encodedData, 26938, 10)
    End Function
    Friend Shared Function Decode10282_30() As String
        Return _textEncoding.GetString(_encodedData, 10282, 30)
    End Function
    Friend Shared Function Decode9950_16() As String
        ' Covers 9950 to 9965. Decode9978_24 starts twelve bytes after this range ends.
        Return _textEncoding.GetString(_encodedData, 9950, 16)
    End Function
    Friend Shared Function Decode26812_28() As String
        Return _textEncoding.GetString(_encodedData, 26812, 28)
    End Function
    ''' <summary>
    ''' Ends at byte 25085, directly before the 25086 ranges, so no byte lies between them.
    ''' Lengthening this entry would run into Decode25086_6.
    ''' </summary>
    Friend Shared Function Decode25072_14() As String
        Return _textEncoding.GetString(_encodedData, 25072, 14)
    End Function
    Friend Shared Function Decode24944_48() As String
        ' Covers 24944 to 24991. Decode24992_10 (24992 to 25001) starts on the next byte.
        Return _textEncoding.GetString(_encodedData, 24944, 48)
    End Function
    Friend Shared Function Decode29444_54() As String
        Return _textEncoding.GetString(_encodedData, 29444, 54)
    End Function
    Friend Shared Function Decode25610_46() As String
        ' Covers 25610 to 25655. It ends directly before Decode25656_24, so a longer count here
        ' would overlap that string.
        Return _textEncoding.GetString(_encodedData, 25610, 46)
    End Function
    Friend Shared Function Decode30124_44() As String
        ' Covers 30124 to 30167. Decode30186_14 starts 18 bytes later.
        Return _textEncoding.GetString(_encodedData, 30124, 44)
    End Function
    Friend Shared Function Decode29706_42() As String
        Return _textEncoding.GetString(_encodedData, 29706, 42)
    End Function
    Friend Shared Function Decode15608_4() As String
        Return _textEncoding.GetString(_encodedData, 15608, 4)
    End Function
    Friend Shared Function Decode4336_4() As String
        ' Covers 4336 to 4339. Both ranges at 4342 start two bytes after this one ends.
        Return _textEncoding.GetString(_encodedData, 4336, 4)
    End Function
    Friend Shared Function Decode14438_4() As String
        Return _textEncoding.GetString(_encodedData, 14438, 4)
    End Function
    Friend Shared Function Decode7980_4() As String
        ' Covers 7980 to 7983. Decode7948_14 ends at 7961, well before it.
        Return _textEncoding.GetString(_encodedData, 7980, 4)
    End Function
    Friend Shared Function Decode21606_4() As String
        ' Covers 21606 to 21609. This is the first link of the run that goes on through
        ' Decode21610_54, Decode21664_24 and Decode21688_24 to byte 21711.
        Return _textEncoding.GetString(_encodedData, 21606, 4)
    End Function
    Friend Shared Function Decode26084_16() As String
        Return _textEncoding.GetString(_encodedData, 26084, 16)
    End Function
    Friend Shared Function Decode26020_4() As String
        ' Covers 26020 to 26023. Decode26026_16 begins two bytes after it ends.
        Return _textEncoding.GetString(_encodedData, 26020, 4)
    End Function
    Friend Shared Function Decode25956_4() As String
        Return _textEncoding.GetString(_encodedData, 25956, 4)
    End Function
    Friend Shared Function Decode25884_66() As String
        ' Covers 25884 to 25949, the last of the three back-to-back ranges that start at 25850.
        ' With a two-byte encoding its 66 bytes give 33 characters.
        Return _textEncoding.GetString(_encodedData, 25884, 66)
    End Function
    Friend Shared Function Decode25498_66() As String
        Return _textEncoding.GetString(_encodedData, 25498, 66)
    End Function
    Friend Shared Function Decode26514_48() As String
        Return _textEncoding.GetString(_encodedData, 26514, 48)
    End Function
    Friend Shared Function Decode11902_8() As String
        ' Covers 11902 to 11909 and ends directly before Decode11910_24 (11910 to 11933).
        Return _textEncoding.GetString(_encodedData, 11902, 8)
    End Function
    Friend Shared Function Decode11838_8() As String
        Return _textEncoding.GetString(_encodedData, 11838, 8)
    End Function
    Friend Shared Function Decode8094_16() As String
        Return _textEncoding.GetString(_encodedData, 8094, 16)
    End Function
    Friend Shared Function Decode400_44() As String
        Return _textEncoding.GetString(_encodedData, 400, 44)
    End Function
    Friend Shared Function Decode38_42() As String
        Return _textEncoding.GetString(_encodedData, 38, 42)
    End Function
    Friend Shared Function Decode8490_4() As String
        ' Covers 8490 to 8493. It closes a run of three: Decode8428_4 (8428 to 8431),
        ' Decode8432_58 (8432 to 8489), then this range, with no byte between any two.
        Return _textEncoding.GetString(_encodedData, 8490, 4)
    End Function
    Friend Shared Function Decode8428_4() As String
        ' Covers 8428 to 8431 and ends on the byte before Decode8432_58 starts.
        Return _textEncoding.GetString(_encodedData, 8428, 4)
    End Function
    Friend Shared Function Decode1882_4() As String
        ' Covers 1882 to 1885. It follows Decode1870_12 (1870 to 1881), which follows Decode1864_6
        ' (1864 to 1869), so the three read 1864 to 1885 as one unbroken stretch.
        Return _textEncoding.GetString(_encodedData, 1882, 4)
    End Function
    Friend Shared Function Decode23378_4() As String
        Return _textEncoding.GetString(_encodedData, 23378, 4)
    End Function
    Friend Shared Function Decode1864_6() As String
        ' Covers 1864 to 1869 and ends directly before Decode1870_12.
        Return _textEncoding.GetString(_encodedData, 1864, 6)
    End Function
    Friend Shared Function Decode1810_6() As String
        Return _textEncoding.GetString(_encodedData, 1810, 6)
    End Function
    Friend Shared Function Decode1760_4() As String
        Return _textEncoding.GetString(_encodedData, 1760, 4)
    End Function
    Friend Shared Function Decode1690_4() As String
        Return _textEncoding.GetString(_encodedData, 1690, 4)
    End Function
    Friend Shared Function Decode23258_4() As String
        Return _textEncoding.GetString(_encodedData, 23258, 4)
    End Function
    Friend Shared Function Decode1664_6() As String
        ' Covers 1664 to 1669, directly before Decode1670_14 (1670 to 1683).
        Return _textEncoding.GetString(_encodedData, 1664, 6)
    End Function
    Friend Shared Function Decode1654_6() As String
        Return _textEncoding.GetString(_encodedData, 1654, 6)
    End Function
    Friend Shared Function Decode1518_4() As String
        Return _textEncoding.GetString(_encodedData, 1518, 4)
    End Function
    Friend Shared Function Decode1498_12() As String
        Return _textEncoding.GetString(_encodedData, 1498, 12)
    End Function
    Friend Shared Function Decode1398_14() As String
        Return _textEncoding.GetString(_encodedData, 1398, 14)
    End Function
    Friend Shared Function Decode1290_12() As String
        ' Covers 1290 to 1301 and starts right after Decode1276_14 ends at 1289.
        Return _textEncoding.GetString(_encodedData, 1290, 12)
    End Function
    Friend Shared Function Decode1176_14() As String
        Return _textEncoding.GetString(_encodedData, 1176, 14)
    End Function
    ''' <summary>
    ''' Bytes 4 to 11 fall inside Decode0_12 (0 to 11) and Decode0_14 (0 to 13), and start right
    ''' where Decode0_4 ends. Changes to these bytes reach all three of those strings.
    ''' </summary>
    Friend Shared Function Decode4_8() As String
        Return _textEncoding.GetString(_encodedData, 4, 8)
    End Function
    Friend Shared Function Decode4500_14() As String
        Return _textEncoding.GetString(_encodedData, 4500, 14)
    End Function
    Friend Shared Function Decode718_12() As String
        ' Covers 718 to 729, ending on the byte before the three ranges that start at 730.
        Return _textEncoding.GetString(_encodedData, 718, 12)
    End Function
    Friend Shared Function Decode652_14() As String
        ' Covers 652 to 665, directly before Decode666_14 (666 to 679).
        Return _textEncoding.GetString(_encodedData, 652, 14)
    End Function
    Friend Shared Function Decode11228_4() As String
        Return _textEncoding.GetString(_encodedData, 11228, 4)
    End Function
    Friend Shared Function Decode5860_4() As String
        ' Covers 5860 to 5863, directly before Decode5864_12 (5864 to 5875). Decode5832_26 ends at
        ' 5857, which leaves bytes 5858 and 5859 free.
        Return _textEncoding.GetString(_encodedData, 5860, 4)
    End Function
    Friend Shared Function Decode10482_12() As String
        Return _textEncoding.GetString(_encodedData, 10482, 12)
    End Function
    Friend Shared Function Decode3824_2() As String
        ' Covers only bytes 3824 and 3825. That is one character with a two-byte encoding and two
        ' with a one-byte encoding. Decode3828_14 starts two bytes later.
        Return _textEncoding.GetString(_encodedData, 3824, 2)
    End Function
    Friend Shared Function Decode23630_6() As String
        Return _textEncoding.GetString(_encodedData, 23630, 6)
    End Function
    Friend Shared Function Decode14350_6() As String
        Return _textEncoding.GetString(_encodedData, 14350, 6)
    End Function
    Friend Shared Function Decode23478_6() As String
        ' Covers 23478 to 23483 and starts on the byte after Decode23432_46 ends.
        Return _textEncoding.GetString(_encodedData, 23478, 6)
    End Function
    Friend Shared Function Decode23488_6() As String
        Return _textEncoding.GetString(_encodedData, 23488, 6)
    End Function
    Friend Shared Function Decode19740_24() As String
        Return _textEncoding.GetString(_encodedData, 19740, 24)
    End Function
    ''' <summary>
    ''' Shares bytes 5596 to 5619 with Decode5596_38. Its last 12 bytes (5608 to 5619) are also read
    ''' alone by Decode5608_12.
    ''' </summary>
    Friend Shared Function Decode5596_24() As String
        Return _textEncoding.GetString(_encodedData, 5596, 24)
    End Function
    ''' <summary>
    ''' The last 14 bytes of this range (5844 to 5857) are also read alone by Decode5844_14.
    ''' </summary>
    Friend Shared Function Decode5832_26() As String
        Return _textEncoding.GetString(_encodedData, 5832, 26)
    End Function
    ''' <summary>
    ''' The longest of three overlapping ranges from 5596 to 5633. It ends at byte 5633, directly
    ''' before Decode5634_14 starts.
    ''' </summary>
    Friend Shared Function Decode5596_38() As String
        Return _textEncoding.GetString(_encodedData, 5596, 38)
    End Function
    Friend Shared Function Decode18994_40() As String
        Return _textEncoding.GetString(_encodedData, 18994, 40)
    End Function
    Friend Shared Function Decode5052_18() As String
        Return _textEncoding.GetString(_encodedData, 5052, 18)
    End Function
    ''' <summary>
    ''' Three entries start at 730 with counts 18, 12 and 10, covering 730 to 747, 730 to 741 and
    ''' 730 to 739. This range also ends directly before Decode748_14.
    ''' </summary>
    Friend Shared Function Decode730_18() As String
        Return _textEncoding.GetString(_encodedData, 730, 18)
    End Function
    Friend Shared Function Decode4738_18() As String
        Return _textEncoding.GetString(_encodedData, 4738, 18)
    End Function
    Friend Shared Function Decode4606_26() As String
        Return _textEncoding.GetString(_encodedData, 4606, 26)
    End Function
    Friend Shared Function Decode4392_26() As String
        Return _textEncoding.GetString(_encodedData, 4392, 26)
    End Function
    Friend Shared Function Decode4198_20() As String
        Return _textEncoding.GetString(_encodedData, 4198, 20)
    End Function
    ''' <summary>
    ''' Bytes 3926 to 3933 inside this range are also read alone by Decode3926_8.
    ''' </summary>
    Friend Shared Function Decode3910_28() As String
        Return _textEncoding.GetString(_encodedData, 3910, 28)
    End Function
    ''' <summary>
    ''' Bytes 3694 to 3701 inside this range are also read alone by Decode3694_8.
    ''' </summary>
    Friend Shared Function Decode3678_28() As String
        Return _textEncoding.GetString(_encodedData, 3678, 28)
    End Function
    Friend Shared Function Decode3406_20() As String
        Return _textEncoding.GetString(_encodedData, 3406, 20)
    End Function
    Friend Shared Function Decode3248_18() As String
        ' Covers 3248 to 3265. Decode3236_12 ends at 3247, right before it.
        Return _textEncoding.GetString(_encodedData, 3248, 18)
    End Function
    Friend Shared Function Decode3126_24() As String
        Return _textEncoding.GetString(_encodedData, 3126, 24)
    End Function
    Friend Shared Function Decode2804_26() As String
        Return _textEncoding.GetString(_encodedData, 2804, 26)
    End Function
    Friend Shared Function Decode24740_4() As String
        ' Covers 24740 to 24743, directly after Decode24716_24 (24716 to 24739).
        Return _textEncoding.GetString(_encodedData, 24740, 4)
    End Function
    Friend Shared Function Decode24674_28() As String
        ' Covers 24674 to 24701, the last of the three back-to-back ranges that start at 24632.
        Return _textEncoding.GetString(_encodedData, 24674, 28)
    End Function
    Friend Shared Function Decode2300_42() As String
        Return _textEncoding.GetString(_encodedData, 2300, 42)
    End Function
    Friend Shared Function Decode10202_4() As String
        ' Covers 10202 to 10205, directly before Decode10206_28 (10206 to 10233).
        Return _textEncoding.GetString(_encodedData, 10202, 4)
    End Function
    ''' <summary>
    ''' Tail of Decode5596_24 (5596 to 5619) and also inside Decode5596_38, so these 12 bytes belong
    ''' to three strings.
    ''' </summary>
    Friend Shared Function Decode5608_12() As String
        Return _textEncoding.GetString(_encodedData, 5608, 12)
    End Function
    ''' <summary>
    ''' Tail of Decode5832_26 (5832 to 5857), so the two strings end on the same bytes.
    ''' </summary>
    Friend Shared Function Decode5844_14() As String
        Return _textEncoding.GetString(_encodedData, 5844, 14)
    End Function
    ''' <summary>
    ''' At 124 bytes this is the longest range in the table (9350 to 9473). Its first 54 bytes are
    ''' shared with Decode9350_54.
    ''' </summary>
    Friend Shared Function Decode9350_124() As String
        Return _textEncoding.GetString(_encodedData, 9350, 124)
    End Function
    Friend Shared Function Decode28142_78() As String
        ' Covers 28142 to 28219. At 78 bytes this is among the longest reads here, and it starts
        ' directly after Decode28118_24.
        Return _textEncoding.GetString(_encodedData, 28142, 78)
    End Function
    Friend Shared Function Decode27578_52() As String
        Return _textEncoding.GetString(_encodedData, 27578, 52)
    End Function
    Friend Shared Function Decode24262_4() As String
        Return _textEncoding.GetString(_encodedData, 24262, 4)
    End Function
    Friend Shared Function Decode21846_4() As String
        Return _textEncoding.GetString(_encodedData, 21846, 4)
    End Function
    Friend Shared Function Decode8432_58() As String
        ' Covers 8432 to 8489, with Decode8428_4 right before and Decode8490_4 right after, so
        ' neither end can move without overlap.
        Return _textEncoding.GetString(_encodedData, 8432, 58)
    End Function
    Friend Shared Function Decode30186_14() As String
        Return _textEncoding.GetString(_encodedData, 30186, 14)
    End Function
    Friend Shared Function Decode26602_44() As String
        Return _textEncoding.GetString(_encodedData, 26602, 44)
    End Function
    Friend Shared Function Decode26302_44() As String
        ' Covers 26302 to 26345, ending directly before both ranges that start at 26346.
        Return _textEncoding.GetString(_encodedData, 26302, 44)
    End Function
    Friend Shared Function Decode7934_14() As String
        ' Covers 7934 to 7947, directly before Decode7948_10 and Decode7948_14.
        Return _textEncoding.GetString(_encodedData, 7934, 14)
    End Function
    Friend Shared Function Decode7798_16() As String
        ' Covers 7798 to 7813, directly before the two ranges that start at 7814.
        Return _textEncoding.GetString(_encodedData, 7798, 16)
    End Function
    ''' <summary>
    ''' The last eight bytes of this range (7616 to 7623) are also read alone by Decode7616_8.
    ''' </summary>
    Friend Shared Function Decode7610_14() As String
        Return _textEncoding.GetString(_encodedData, 7610, 14)
    End Function
    ''' <summary>
    ''' The last ten bytes of this range (7542 to 7551) are also read alone by Decode7542_10.
    ''' </summary>
    Friend Shared Function Decode7536_16() As String
        Return _textEncoding.GetString(_encodedData, 7536, 16)
    End Function
    Friend Shared Function Decode7270_20() As String
        Return _textEncoding.GetString(_encodedData, 7270, 20)
    End Function
    Friend Shared Function Decode7114_20() As String
        Return _textEncoding.GetString(_encodedData, 7114, 20)
    End Function
    Friend Shared Function Decode7042_18() As String
        Return _textEncoding.GetString(_encodedData, 7042, 18)
    End Function
    Friend Shared Function Decode6862_18() As String
        ' Covers 6862 to 6879, directly before Decode6880_4 (6880 to 6883).
        Return _textEncoding.GetString(_encodedData, 6862, 18)
    End Function
    ''' <summary>
    ''' Bytes 3926 to 3933 lie inside Decode3910_28 (3910 to 3937).
    ''' </summary>
    Friend Shared Function Decode3926_8() As String
        Return _textEncoding.GetString(_encodedData, 3926, 8)
    End Function
    ''' <summary>
    ''' Bytes 3694 to 3701 lie inside Decode3678_28 (3678 to 3705).
    ''' </summary>
    Friend Shared Function Decode3694_8() As String
        Return _textEncoding.GetString(_encodedData, 3694, 8)
    End Function
    Friend Shared Function Decode6604_34() As String
        ' Covers 6604 to 6637 and ends on the byte before Decode6638_14 begins.
        Return _textEncoding.GetString(_encodedData, 6604, 34)
    End Function
    Friend Shared Function Decode26070_12() As String
        Return _textEncoding.GetString(_encodedData, 26070, 12)
    End Function
    Friend Shared Function Decode2380_12() As String
        Return _textEncoding.GetString(_encodedData, 2380, 12)
    End Function
    Friend Shared Function Decode25850_12() As String
        ' Covers 25850 to 25861, the first of three back-to-back ranges that run to 25949.
        Return _textEncoding.GetString(_encodedData, 25850, 12)
    End Function
    Friend Shared Function Decode25776_12() As String
        Return _textEncoding.GetString(_encodedData, 25776, 12)
    End Function
    Friend Shared Function Decode10054_42() As String
        Return _textEncoding.GetString(_encodedData, 10054, 42)
    End Function
    Friend Shared Function Decode9768_40() As String
        ' Covers 9768 to 9807 and starts right after Decode9754_14 ends at 9767.
        Return _textEncoding.GetString(_encodedData, 9768, 40)
    End Function
    Friend Shared Function Decode2728_12() As String
        Return _textEncoding.GetString(_encodedData, 2728, 12)
    End Function
    Friend Shared Function Decode2244_12() As String
        Return _textEncoding.GetString(_encodedData, 2244, 12)
    End Function
    Friend Shared Function Decode1946_12() As String
        ' Covers 1946 to 1957, directly after Decode1932_14 (1932 to 1945). Decode1962_14 starts
        ' four bytes after this ends.
        Return _textEncoding.GetString(_encodedData, 1946, 12)
    End Function
    Friend Shared Function Decode1720_12() As String
        Return _textEncoding.GetString(_encodedData, 1720, 12)
    End Function
    Friend Shared Function Decode3828_14() As String
        Return _textEncoding.GetString(_encodedData, 3828, 14)
    End Function
    Friend Shared Function Decode11160_46() As String
        ' Covers 11160 to 11205, directly after Decode11140_20 (11140 to 11159).
        Return _textEncoding.GetString(_encodedData, 11160, 46)
    End Function
    Friend Shared Function Decode10822_44() As String
        Return _textEncoding.GetString(_encodedData, 10822, 44)
    End Function
    Friend Shared Function Decode8272_4() As String
        Return _textEncoding.GetString(_encodedData, 8272, 4)
    End Function
    Friend Shared Function Decode23352_4() As String
        ' Covers 23352 to 23355, directly before Decode23356_14 (23356 to 23369).
        Return _textEncoding.GetString(_encodedData, 23352, 4)
    End Function
    Friend Shared Function Decode13294_14() As String
        ' Covers 13294 to 13307. Decode13294_18 reads the same start plus four bytes, up to 13311,
        ' and Decode13270_24 ends directly before 13294, so a change at this start reaches three
        ' strings.
        Return _textEncoding.GetString(_encodedData, 13294, 14)
    End Function
    Friend Shared Function Decode13142_14() As String
        ' Covers 13142 to 13155. Decode13142_18 reads the same start plus four bytes, so this
        ' string is that one's leading part as long as byte 13156 starts a new character.
        Return _textEncoding.GetString(_encodedData, 13142, 14)
    End Function
    Friend Shared Function Decode23080_24() As String
        Return _textEncoding.GetString(_encodedData, 23080, 24)
    End Function
    Friend Shared Function Decode22744_24() As String
        ' Covers 22744 to 22767, directly before Decode22768_20 (22768 to 22787).
        Return _textEncoding.GetString(_encodedData, 22744, 24)
    End Function
    Friend Shared Function Decode22596_24() As String
        Return _textEncoding.GetString(_encodedData, 22596, 24)
    End Function
    Friend Shared Function Decode19996_24() As String
        Return _textEncoding.GetString(_encodedData, 19996, 24)
    End Function
    Friend Shared Function Decode22170_24() As String
        Return _textEncoding.GetString(_encodedData, 22170, 24)
    End Function
    Friend Shared Function Decode21900_24() As String
        Return _textEncoding.GetString(_encodedData, 21900, 24)
    End Function
    Friend Shared Function Decode21688_24() As String
        Return _textEncoding.GetString(_encodedData, 21688, 24)
    End Function
    Friend Shared Function Decode21456_24() As String
        Return _textEncoding.GetString(_encodedData, 21456, 24)
    End Function
    Friend Shared Function Decode21274_24() As String
        Return _textEncoding.GetString(_encodedData, 21274, 24)
    End Function
    Friend Shared Function Decode21156_24() As String
        Return _textEncoding.GetString(_encodedData, 21156, 24)
    End Function
    Friend Shared Function Decode20948_24() As String
        Return _textEncoding.GetString(_encodedData, 20948, 24)
    End Function
    Friend Shared Function Decode20772_24() As String
        Return _textEncoding.GetString(_encodedData, 20772, 24)
    End Function
    Friend Shared Function Decode20584_16() As String
        Return _textEncoding.GetString(_encodedData, 20584, 16)
    End Function
    Friend Shared Function Decode20470_18() As String
        Return _textEncoding.GetString(_encodedData, 20470, 18)
    End Function
    Friend Shared Function Decode24350_20() As String
        Return _textEncoding.GetString(_encodedData, 24350, 20)
    End Function
    Friend Shared Function Decode20262_18() As String
        Return _textEncoding.GetString(_encodedData, 20262, 18)
    End Function
    Friend Shared Function Decode12866_14() As String
        ' Covers 12866 to 12879. Decode12866_18 reads four bytes more, and Decode12846_20 (12846
        ' to 12865) ends directly before both.
        Return _textEncoding.GetString(_encodedData, 12866, 14)
    End Function
    Friend Shared Function Decode12614_14() As String
        ' Covers 12614 to 12627. Decode12614_18 reads the same start plus four bytes.
        Return _textEncoding.GetString(_encodedData, 12614, 14)
    End Function
    Friend Shared Function Decode19904_24() As String
        Return _textEncoding.GetString(_encodedData, 19904, 24)
    End Function
    Friend Shared Function Decode19680_24() As String
        Return _textEncoding.GetString(_encodedData, 19680, 24)
    End Function
    Friend Shared Function Decode19472_24() As String
        Return _textEncoding.GetString(_encodedData, 19472, 24)
    End Function
    Friend Shared Function Decode19334_24() As String
        ' Covers 19334 to 19357 and starts right after Decode19318_16 ends at 19333.
        Return _textEncoding.GetString(_encodedData, 19334, 24)
    End Function
    Friend Shared Function Decode19062_24() As String
        Return _textEncoding.GetString(_encodedData, 19062, 24)
    End Function
    Friend Shared Function Decode18842_24() As String
        Return _textEncoding.GetString(_encodedData, 18842, 24)
    End Function
    Friend Shared Function Decode18520_24() As String
        Return _textEncoding.GetString(_encodedData, 18520, 24)
    End Function
    Friend Shared Function Decode9978_24() As String
        Return _textEncoding.GetString(_encodedData, 9978, 24)
    End Function
    Friend Shared Function Decode18092_24() As String
        ' Covers 18092 to 18115, directly after Decode18084_8 (18084 to 18091).
        Return _textEncoding.GetString(_encodedData, 18092, 24)
    End Function
    Friend Shared Function Decode17918_24() As String
        ' Covers 17918 to 17941 and ends on the byte before Decode17942_10 starts.
        Return _textEncoding.GetString(_encodedData, 17918, 24)
    End Function
    Friend Shared Function Decode17702_24() As String
        Return _textEncoding.GetString(_encodedData, 17702, 24)
    End Function
    Friend Shared Function Decode17426_24() As String
        Return _textEncoding.GetString(_encodedData, 17426, 24)
    End Function
    Friend Shared Function Decode17228_16() As String
        ' Covers 17228 to 17243, directly after Decode17202_26 (17202 to 17227).
        Return _textEncoding.GetString(_encodedData, 17228, 16)
    End Function
    Friend Shared Function Decode17068_18() As String
        ' Covers 17068 to 17085, directly before Decode17086_20 (17086 to 17105).
        Return _textEncoding.GetString(_encodedData, 17068, 18)
    End Function
    Friend Shared Function Decode16946_20() As String
        ' Covers 16946 to 16965, directly before Decode16966_38 (16966 to 17003).
        Return _textEncoding.GetString(_encodedData, 16946, 20)
    End Function
    Friend Shared Function Decode16712_18() As String
        Return _textEncoding.GetString(_encodedData, 16712, 18)
    End Function
    Friend Shared Function Decode12338_12() As String
        ' Covers 12338 to 12349. Decode12338_16 reads four bytes more, and Decode12314_24 ends
        ' directly before 12338.
        Return _textEncoding.GetString(_encodedData, 12338, 12)
    End Function
    Friend Shared Function Decode12210_12() As String
        ' Covers 12210 to 12221. Decode12210_16 reads the same start plus four bytes.
        Return _textEncoding.GetString(_encodedData, 12210, 12)
    End Function
    Friend Shared Function Decode16342_22() As String
        Return _textEncoding.GetString(_encodedData, 16342, 22)
    End Function
    Friend Shared Function Decode16172_22() As String
        Return _textEncoding.GetString(_encodedData, 16172, 22)
    End Function
    Friend Shared Function Decode15996_22() As String
        Return _textEncoding.GetString(_encodedData, 15996, 22)
    End Function
    Friend Shared Function Decode15730_22() As String
        Return _textEncoding.GetString(_encodedData, 15730, 22)
    End Function
    Friend Shared Function Decode27822_22() As String
        Return _textEncoding.GetString(_encodedData, 27822, 22)
    End Function
    Friend Shared Function Decode15432_22() As String
        Return _textEncoding.GetString(_encodedData, 15432, 22)
    End Function
    Friend Shared Function Decode15308_22() As String
        Return _textEncoding.GetString(_encodedData, 15308, 22)
    End Function
    Friend Shared Function Decode15000_22() As String
        ' Covers 15000 to 15021, directly before Decode15022_28 (15022 to 15049).
        Return _textEncoding.GetString(_encodedData, 15000, 22)
    End Function
    Friend Shared Function Decode14880_22() As String
        Return _textEncoding.GetString(_encodedData, 14880, 22)
    End Function
    Friend Shared Function Decode14622_22() As String
        Return _textEncoding.GetString(_encodedData, 14622, 22)
    End Function
    Friend Shared Function Decode14492_22() As String
        Return _textEncoding.GetString(_encodedData, 14492, 22)
    End Function
    Friend Shared Function Decode14300_22() As String
        Return _textEncoding.GetString(_encodedData, 14300, 22)
    End Function
    Friend Shared Function Decode14176_14() As String
        Return _textEncoding.GetString(_encodedData, 14176, 14)
    End Function
    Friend Shared Function Decode14006_16() As String
        Return _textEncoding.GetString(_encodedData, 14006, 16)
    End Function
    Friend Shared Function Decode13860_18() As String
        ' Covers 13860 to 13877. Decode13878_32 starts on the next byte, so the two read 13860 to
        ' 13909 with no gap.
        Return _textEncoding.GetString(_encodedData, 13860, 18)
    End Function
    Friend Shared Function Decode22372_16() As String
        Return _textEncoding.GetString(_encodedData, 22372, 16)
    End Function
    Friend Shared Function Decode13538_6() As String
        Return _textEncoding.GetString(_encodedData, 13538, 6)
    End Function
    Friend Shared Function Decode13450_8() As String
        Return _textEncoding.GetString(_encodedData, 13450, 8)
    End Function
    Friend Shared Function Decode13294_18() As String
        ' The longer partner of Decode13294_14: bytes 13294 to 13311, four past that one's end.
        Return _textEncoding.GetString(_encodedData, 13294, 18)
    End Function
    Friend Shared Function Decode13142_18() As String
        Return _textEncoding.GetString(_encodedData, 13142, 18)
    End Function
    Friend Shared Function Decode13046_18() As String
        ' Covers 13046 to 13063. It heads a run of three: Decode13064_26 (13064 to 13089) follows,
        ' then Decode13090_16 (13090 to 13105).
        Return _textEncoding.GetString(_encodedData, 13046, 18)
    End Function
    Friend Shared Function Decode12866_18() As String
        Return _textEncoding.GetString(_encodedData, 12866, 18)
    End Function
    Friend Shared Function Decode12614_18() As String
        Return _textEncoding.GetString(_encodedData, 12614, 18)
    End Function
    Friend Shared Function Decode12476_18() As String
        Return _textEncoding.GetString(_encodedData, 12476, 18)
    End Function
    Friend Shared Function Decode12338_16() As String
        Return _textEncoding.GetString(_encodedData, 12338, 16)
    End Function
    Friend Shared Function Decode12210_16() As String
        Return _textEncoding.GetString(_encodedData, 12210, 16)
    End Function
    Friend Shared Function Decode12010_16() As String
        Return _textEncoding.GetString(_encodedData, 12010, 16)
    End Function
    Friend Shared Function Decode18084_8() As String
        ' Covers 18084 to 18091 and ends directly before Decode18092_24.
        Return _textEncoding.GetString(_encodedData, 18084, 8)
    End Function
    Friend Shared Function Decode18042_12() As String
        Return _textEncoding.GetString(_encodedData, 18042, 12)
    End Function
    Friend Shared Function Decode17942_10() As String
        ' Covers 17942 to 17951 and starts right after Decode17918_24 ends at 17941.
        Return _textEncoding.GetString(_encodedData, 17942, 10)
    End Function
    Friend Shared Function Decode3504_12() As String
        Return _textEncoding.GetString(_encodedData, 3504, 12)
    End Function
    Friend Shared Function Decode3046_12() As String
        Return _textEncoding.GetString(_encodedData, 3046, 12)
    End Function
    Friend Shared Function Decode25738_12() As String
        Return _textEncoding.GetString(_encodedData, 25738, 12)
    End Function
    ''' <summary>
    ''' Prefix of the bytes read by Decode730_18 and covers the bytes read by Decode730_10, so all
    ''' three share bytes 730 to 739.
    ''' </summary>
    Friend Shared Function Decode730_12() As String
        Return _textEncoding.GetString(_encodedData, 730, 12)
    End Function
    Friend Shared Function Decode25682_22() As String
        Return _textEncoding.GetString(_encodedData, 25682, 22)
    End Function
    ''' <summary>
    ''' Three entries start at 25086 with counts 6, 14 and 16, covering 25086 to 25091, 25086 to
    ''' 25099 and 25086 to 25101. Each shorter one reads the leading bytes of the longer ones.
    ''' </summary>
    Friend Shared Function Decode25086_6() As String
        Return _textEncoding.GetString(_encodedData, 25086, 6)
    End Function
    ''' <summary>
    ''' Reads eight bytes more than Decode25086_6 and two fewer than Decode25086_16 from the same
    ''' start.
    ''' </summary>
    Friend Shared Function Decode25086_14() As String
        Return _textEncoding.GetString(_encodedData, 25086, 14)
    End Function
    Friend Shared Function Decode25370_14() As String
        Return _textEncoding.GetString(_encodedData, 25370, 14)
    End Function
    Friend Shared Function Decode25310_16() As String
        Return _textEncoding.GetString(_encodedData, 25310, 16)
    End Function
    Friend Shared Function Decode25176_14() As String
        Return _textEncoding.GetString(_encodedData, 25176, 14)
    End Function
    ''' <summary>
    ''' The longest of the three ranges at 25086. Changing any of its first six bytes alters all
    ''' three strings.
    ''' </summary>
    Friend Shared Function Decode25086_16() As String
        Return _textEncoding.GetString(_encodedData, 25086, 16)
    End Function
    Friend Shared Function Decode24992_10() As String
        ' Covers 24992 to 25001, directly after Decode24944_48.
        Return _textEncoding.GetString(_encodedData, 24992, 10)
    End Function
    Friend Shared Function Decode24912_24() As String
        ' Covers 24912 to 24935, directly after Decode24888_24 (24888 to 24911).
        Return _textEncoding.GetString(_encodedData, 24912, 24)
    End Function
    Friend Shared Function Decode24482_50() As String
        Return _textEncoding.GetString(_encodedData, 24482, 50)
    End Function
    Friend Shared Function Decode24086_60() As String
        ' Covers 24086 to 24145, directly before Decode24146_24. With a two-byte encoding the 60
        ' bytes give 30 characters.
        Return _textEncoding.GetString(_encodedData, 24086, 60)
    End Function
    Friend Shared Function Decode29120_8() As String
        Return _textEncoding.GetString(_encodedData, 29120, 8)
    End Function
    ''' <summary>
    ''' First 54 bytes of the 124-byte range read by Decode9350_124. It starts directly after
    ''' Decode9340_10 ends.
    ''' </summary>
    Friend Shared Function Decode9350_54() As String
        Return _textEncoding.GetString(_encodedData, 9350, 54)
    End Function
    Friend Shared Function Decode27280_30() As String
        ' Covers 27280 to 27309, directly after Decode27268_12 (27268 to 27279).
        Return _textEncoding.GetString(_encodedData, 27280, 30)
    End Function
    Friend Shared Function Decode27038_22() As String
        Return _textEncoding.GetString(_encodedData, 27038, 22)
    End Function
    Friend Shared Function Decode18418_12() As String
        Return _textEncoding.GetString(_encodedData, 18418, 12)
    End Function
    Friend Shared Function Decode28504_12() As String
        ' Covers 28504 to 28515 and starts on the byte after Decode28480_24 ends.
        Return _textEncoding.GetString(_encodedData, 28504, 12)
    End Function
    Friend Shared Function Decode3276_12() As String
        Return _textEncoding.GetString(_encodedData, 3276, 12)
    End Function
    Friend Shared Function Decode29194_44() As String
        Return _textEncoding.GetString(_encodedData, 29194, 44)
    End Function
    Friend Shared Function Decode28828_42() As String
        Return _textEncoding.GetString(_encodedData, 28828, 42)
    End Function
    Friend Shared Function Decode8814_10() As String
        Return _textEncoding.GetString(_encodedData, 8814, 10)
    End Function
    ''' <summary>
    ''' From here to Decode7348_10, each entry has a partner below at the same offset that reads
    ''' four more bytes. For example, 454_8 reads 454 to 461 and 454_12 reads 454 to 465, so the two
    ''' share their first eight bytes.
    ''' </summary>
    Friend Shared Function Decode454_8() As String
        Return _textEncoding.GetString(_encodedData, 454, 8)
    End Function
    Friend Shared Function Decode8072_8() As String
        Return _textEncoding.GetString(_encodedData, 8072, 8)
    End Function
    Friend Shared Function Decode8016_10() As String
        ' Covers 8016 to 8025. Its partner Decode8016_14 runs on to 8029.
        Return _textEncoding.GetString(_encodedData, 8016, 10)
    End Function
    Friend Shared Function Decode7948_10() As String
        ' Covers 7948 to 7957. It starts directly after Decode7934_14, and Decode7948_14 reads
        ' four bytes further.
        Return _textEncoding.GetString(_encodedData, 7948, 10)
    End Function
    Friend Shared Function Decode7814_8() As String
        ' Covers 7814 to 7821. It starts on the byte after Decode7798_16 ends.
        Return _textEncoding.GetString(_encodedData, 7814, 8)
    End Function
    Friend Shared Function Decode7688_8() As String
        Return _textEncoding.GetString(_encodedData, 7688, 8)
    End Function
    Friend Shared Function Decode7576_10() As String
        Return _textEncoding.GetString(_encodedData, 7576, 10)
    End Function
    Friend Shared Function Decode7348_10() As String
        Return _textEncoding.GetString(_encodedData, 7348, 10)
    End Function
    ''' <summary>
    ''' Four bytes longer than Decode454_8 at the same offset. The pairing holds for each entry down
    ''' to Decode7348_14.
    ''' </summary>
    Friend Shared Function Decode454_12() As String
        Return _textEncoding.GetString(_encodedData, 454, 12)
    End Function
    Friend Shared Function Decode8072_12() As String
        Return _textEncoding.GetString(_encodedData, 8072, 12)
    End Function
    Friend Shared Function Decode8016_14() As String
        Return _textEncoding.GetString(_encodedData, 8016, 14)
    End Function
    Friend Shared Function Decode7948_14() As String
        Return _textEncoding.GetString(_encodedData, 7948, 14)
    End Function
    Friend Shared Function Decode7814_12() As String
        Return _textEncoding.GetString(_encodedData, 7814, 12)
    End Function
    Friend Shared Function Decode7688_12() As String
        Return _textEncoding.GetString(_encodedData, 7688, 12)
    End Function
    Friend Shared Function Decode7576_14() As String
        Return _textEncoding.GetString(_encodedData, 7576, 14)
    End Function
    Friend Shared Function Decode7348_14() As String
        Return _textEncoding.GetString(_encodedData, 7348, 14)
    End Function
    ''' <summary>
    ''' Paired with Decode7102_12, which reads the same start plus four bytes. That longer range
    ''' ends at 7113, directly before Decode7114_20.
    ''' </summary>
    Friend Shared Function Decode7102_8() As String
        Return _textEncoding.GetString(_encodedData, 7102, 8)
    End Function
    ''' <summary>
    ''' Paired with Decode4482_12, which reads the same start plus four bytes.
    ''' </summary>
    Friend Shared Function Decode4482_8() As String
        Return _textEncoding.GetString(_encodedData, 4482, 8)
    End Function
    Friend Shared Function Decode7102_12() As String
        Return _textEncoding.GetString(_encodedData, 7102, 12)
    End Function
    Friend Shared Function Decode4482_12() As String
        Return _textEncoding.GetString(_encodedData, 4482, 12)
    End Function
    Friend Shared Function Decode24662_12() As String
        ' Covers 24662 to 24673, between Decode24632_30 and Decode24674_28 with no free byte on
        ' either side.
        Return _textEncoding.GetString(_encodedData, 24662, 12)
    End Function
    Friend Shared Function Decode6838_12() As String
        Return _textEncoding.GetString(_encodedData, 6838, 12)
    End Function
    Friend Shared Function Decode6782_14() As String
        Return _textEncoding.GetString(_encodedData, 6782, 14)
    End Function
    Friend Shared Function Decode6638_14() As String
        ' Covers 6638 to 6651 and starts right after Decode6604_34 ends at 6637.
        Return _textEncoding.GetString(_encodedData, 6638, 14)
    End Function
    Friend Shared Function Decode6534_12() As String
        ' Covers 6534 to 6545, directly before Decode6546_16 (6546 to 6561).
        Return _textEncoding.GetString(_encodedData, 6534, 12)
    End Function
    Friend Shared Function Decode6314_12() As String
        Return _textEncoding.GetString(_encodedData, 6314, 12)
    End Function
    Friend Shared Function Decode6132_14() As String
        Return _textEncoding.GetString(_encodedData, 6132, 14)
    End Function
    Friend Shared Function Decode6032_14() As String
        Return _textEncoding.GetString(_encodedData, 6032, 14)
    End Function
    Friend Shared Function Decode5956_12() As String
        Return _textEncoding.GetString(_encodedData, 5956, 12)
    End Function
    Friend Shared Function Decode5864_12() As String
        ' Covers 5864 to 5875, directly after Decode5860_4.
        Return _textEncoding.GetString(_encodedData, 5864, 12)
    End Function
    Friend Shared Function Decode5738_14() As String
        ' Covers 5738 to 5751, the middle of a run: Decode5726_12 ends on the byte before and
        ' Decode5752_20 starts on the byte after.
        Return _textEncoding.GetString(_encodedData, 5738, 14)
    End Function
    Friend Shared Function Decode5634_14() As String
        ' Covers 5634 to 5647, directly before Decode5648_14 (5648 to 5661).
        Return _textEncoding.GetString(_encodedData, 5634, 14)
    End Function
    Friend Shared Function Decode5506_12() As String
        Return _textEncoding.GetString(_encodedData, 5506, 12)
    End Function
    Friend Shared Function Decode5446_12() As String
        Return _textEncoding.GetString(_encodedData, 5446, 12)
    End Function
    Friend Shared Function Decode5358_14() As String
        Return _textEncoding.GetString(_encodedData, 5358, 14)
    End Function
    Friend Shared Function Decode4536_14() As String
        ' Covers 4536 to 4549, directly after Decode4526_10 (4526 to 4535).
        Return _textEncoding.GetString(_encodedData, 4536, 14)
    End Function
    ''' <summary>
    ''' From here to Decode3664_10, each entry has a partner below at the same offset that reads
    ''' four more bytes. For example, 4470_8 and 4470_12 share bytes 4470 to 4477.
    ''' </summary>
    Friend Shared Function Decode4470_8() As String
        Return _textEncoding.GetString(_encodedData, 4470, 8)
    End Function
    Friend Shared Function Decode4342_8() As String
        Return _textEncoding.GetString(_encodedData, 4342, 8)
    End Function
    Friend Shared Function Decode4258_10() As String
        ' Covers 4258 to 4267. Decode4258_14 reads four bytes more, to 4271.
        Return _textEncoding.GetString(_encodedData, 4258, 10)
    End Function
    Friend Shared Function Decode4114_10() As String
        Return _textEncoding.GetString(_encodedData, 4114, 10)
    End Function
    Friend Shared Function Decode3868_8() As String
        Return _textEncoding.GetString(_encodedData, 3868, 8)
    End Function
    Friend Shared Function Decode3810_8() As String
        Return _textEncoding.GetString(_encodedData, 3810, 8)
    End Function
    Friend Shared Function Decode3664_10() As String
        Return _textEncoding.GetString(_encodedData, 3664, 10)
    End Function
    Friend Shared Function Decode4526_10() As String
        Return _textEncoding.GetString(_encodedData, 4526, 10)
    End Function
    ''' <summary>
    ''' Ends at byte 4481, directly before the 4482 ranges begin.
    ''' </summary>
    Friend Shared Function Decode4470_12() As String
        Return _textEncoding.GetString(_encodedData, 4470, 12)
    End Function
    Friend Shared Function Decode4342_12() As String
        Return _textEncoding.GetString(_encodedData, 4342, 12)
    End Function
    Friend Shared Function Decode4258_14() As String
        Return _textEncoding.GetString(_encodedData, 4258, 14)
    End Function
    Friend Shared Function Decode4114_14() As String
        Return _textEncoding.GetString(_encodedData, 4114, 14)
    End Function
    Friend Shared Function Decode3868_12() As String
        Return _textEncoding.GetString(_encodedData, 3868, 12)
    End Function
    Friend Shared Function Decode3810_12() As String
        Return _textEncoding.GetString(_encodedData, 3810, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 3677, directly before Decode3678_28 begins, so the 3664 and 3678 ranges sit
    ''' back to back.
    ''' </summary>
    Friend Shared Function Decode3664_14() As String
        Return _textEncoding.GetString(_encodedData, 3664, 14)
    End Function
    Friend Shared Function Decode14968_14() As String
        ' Covers 14968 to 14981. Decode15000_22 starts 18 bytes later.
        Return _textEncoding.GetString(_encodedData, 14968, 14)
    End Function
    ''' <summary>
    ''' Paired with Decode3236_12, which reads four more bytes from 3236. That longer range ends
    ''' directly before Decode3248_18.
    ''' </summary>
    Friend Shared Function Decode3236_8() As String
        Return _textEncoding.GetString(_encodedData, 3236, 8)
    End Function
    ''' <summary>
    ''' Paired with Decode5726_12, which reads four more bytes from 5726. That longer range ends
    ''' directly before Decode5738_14.
    ''' </summary>
    Friend Shared Function Decode5726_8() As String
        Return _textEncoding.GetString(_encodedData, 5726, 8)
    End Function
    Friend Shared Function Decode3236_12() As String
        Return _textEncoding.GetString(_encodedData, 3236, 12)
    End Function
    Friend Shared Function Decode5726_12() As String
        Return _textEncoding.GetString(_encodedData, 5726, 12)
    End Function
    Friend Shared Function Decode2980_12() As String
        Return _textEncoding.GetString(_encodedData, 2980, 12)
    End Function
    Friend Shared Function Decode2846_12() As String
        Return _textEncoding.GetString(_encodedData, 2846, 12)
    End Function
    Friend Shared Function Decode18452_14() As String
        Return _textEncoding.GetString(_encodedData, 18452, 14)
    End Function
    Friend Shared Function Decode5648_14() As String
        Return _textEncoding.GetString(_encodedData, 5648, 14)
    End Function
    Friend Shared Function Decode24408_12() As String
        ' Covers 24408 to 24419, directly after Decode24378_30 (24378 to 24407).
        Return _textEncoding.GetString(_encodedData, 24408, 12)
    End Function
    Friend Shared Function Decode2220_12() As String
        Return _textEncoding.GetString(_encodedData, 2220, 12)
    End Function
    Friend Shared Function Decode1932_14() As String
        ' Covers 1932 to 1945 and ends on the byte before Decode1946_12 begins.
        Return _textEncoding.GetString(_encodedData, 1932, 14)
    End Function
    Friend Shared Function Decode1962_14() As String
        Return _textEncoding.GetString(_encodedData, 1962, 14)
    End Function
    Friend Shared Function Decode1870_12() As String
        ' Covers 1870 to 1881, the middle of the run from 1864 to 1885.
        Return _textEncoding.GetString(_encodedData, 1870, 12)
    End Function
    Friend Shared Function Decode1784_12() As String
        Return _textEncoding.GetString(_encodedData, 1784, 12)
    End Function
    Friend Shared Function Decode1670_14() As String
        ' Covers 1670 to 1683 and starts directly after Decode1664_6.
        Return _textEncoding.GetString(_encodedData, 1670, 14)
    End Function
    Friend Shared Function Decode1546_14() As String
        ' Covers 1546 to 1559. Decode1562_20 starts two bytes after it ends.
        Return _textEncoding.GetString(_encodedData, 1546, 14)
    End Function
    Friend Shared Function Decode1430_12() As String
        Return _textEncoding.GetString(_encodedData, 1430, 12)
    End Function
    Friend Shared Function Decode1348_12() As String
        Return _textEncoding.GetString(_encodedData, 1348, 12)
    End Function
    Friend Shared Function Decode1276_14() As String
        ' Covers 1276 to 1289, directly before Decode1290_12.
        Return _textEncoding.GetString(_encodedData, 1276, 14)
    End Function
    Friend Shared Function Decode1138_14() As String
        Return _textEncoding.GetString(_encodedData, 1138, 14)
    End Function
    Friend Shared Function Decode950_14() As String
        Return _textEncoding.GetString(_encodedData, 950, 14)
    End Function
    Friend Shared Function Decode748_14() As String
        Return _textEncoding.GetString(_encodedData, 748, 14)
    End Function
    Friend Shared Function Decode666_14() As String
        Return _textEncoding.GetString(_encodedData, 666, 14)
    End Function
    Friend Shared Function Decode574_14() As String
        ' Covers 574 to 587. Decode574_12 reads the first 12 of these bytes, so both strings
        ' change if bytes 574 to 585 change.
        Return _textEncoding.GetString(_encodedData, 574, 14)
    End Function
    Friend Shared Function Decode482_12() As String
        Return _textEncoding.GetString(_encodedData, 482, 12)
    End Function
    Friend Shared Function Decode574_12() As String
        ' Covers 574 to 585, two bytes shorter than Decode574_14 from the same start.
        Return _textEncoding.GetString(_encodedData, 574, 12)
    End Function
    ''' <summary>
    ''' Bytes 268 to 271 inside this range are also read alone by Decode268_4.
    ''' </summary>
    Friend Shared Function Decode264_10() As String
        Return _textEncoding.GetString(_encodedData, 264, 10)
    End Function
    Friend Shared Function Decode178_8() As String
        Return _textEncoding.GetString(_encodedData, 178, 8)
    End Function
    Friend Shared Function Decode124_4() As String
        Return _textEncoding.GetString(_encodedData, 124, 4)
    End Function
    Friend Shared Function Decode94_4() As String
        Return _textEncoding.GetString(_encodedData, 94, 4)
    End Function
    ''' <summary>
    ''' Three entries start at byte 0 with counts 4, 12 and 14. Decode4_8 also reads bytes 4 to 11
    ''' from inside the longer two.
    ''' </summary>
    Friend Shared Function Decode0_14() As String
        Return _textEncoding.GetString(_encodedData, 0, 14)
    End Function
    Friend Shared Function Decode30450_14() As String
        Return _textEncoding.GetString(_encodedData, 30450, 14)
    End Function
    Friend Shared Function Decode8172_14() As String
        Return _textEncoding.GetString(_encodedData, 8172, 14)
    End Function
    Friend Shared Function Decode26346_14() As String
        ' Covers 26346 to 26359. Decode26346_12 reads the first 12 bytes, and Decode26302_44 ends
        ' directly before 26346.
        Return _textEncoding.GetString(_encodedData, 26346, 14)
    End Function
    ''' <summary>
    ''' Two bytes shorter than Decode0_14 from the same start.
    ''' </summary>
    Friend Shared Function Decode0_12() As String
        Return _textEncoding.GetString(_encodedData, 0, 12)
    End Function
    Friend Shared Function Decode26346_12() As String
        ' Covers 26346 to 26357, two bytes short of Decode26346_14.
        Return _textEncoding.GetString(_encodedData, 26346, 12)
    End Function
    Friend Shared Function Decode29790_20() As String
        Return _textEncoding.GetString(_encodedData, 29790, 20)
    End Function
    ''' <summary>
    ''' A two-byte range (106 to 107) that ends directly before Decode108_4 starts.
    ''' </summary>
    Friend Shared Function Decode106_2() As String
        Return _textEncoding.GetString(_encodedData, 106, 2)
    End Function
    ''' <summary>
    ''' Bytes 10814 to 10817 lie inside Decode10798_24 (10798 to 10821).
    ''' </summary>
    Friend Shared Function Decode10814_4() As String
        Return _textEncoding.GetString(_encodedData, 10814, 4)
    End Function
    ''' <summary>
    ''' Bytes 10406 to 10409 lie inside Decode10390_24 (10390 to 10413).
    ''' </summary>
    Friend Shared Function Decode10406_4() As String
        Return _textEncoding.GetString(_encodedData, 10406, 4)
    End Function
    Friend Shared Function Decode6880_4() As String
        ' Covers 6880 to 6883, directly after Decode6862_18.
        Return _textEncoding.GetString(_encodedData, 6880, 4)
    End Function
    Friend Shared Function Decode730_10() As String
        ' Covers 730 to 739. These ten bytes are the first ten of both Decode730_12 and
        ' Decode730_18.
        Return _textEncoding.GetString(_encodedData, 730, 10)
    End Function
    Friend Shared Function Decode15356_28() As String
        Return _textEncoding.GetString(_encodedData, 15356, 28)
    End Function
    Friend Shared Function Decode15022_28() As String
        ' Covers 15022 to 15049 and starts right after Decode15000_22 ends at 15021.
        Return _textEncoding.GetString(_encodedData, 15022, 28)
    End Function
    Friend Shared Function Decode13878_32() As String
        ' Covers 13878 to 13909, directly after Decode13860_18.
        Return _textEncoding.GetString(_encodedData, 13878, 32)
    End Function
    Friend Shared Function Decode13574_28() As String
        ' Covers 13574 to 13601, directly after Decode13570_4 (13570 to 13573).
        Return _textEncoding.GetString(_encodedData, 13574, 28)
    End Function
    Friend Shared Function Decode13240_30() As String
        ' Covers 13240 to 13269, directly before Decode13270_24. That range in turn ends at 13293,
        ' just before the 13294 ranges, so 13240 to 13311 has no gap.
        Return _textEncoding.GetString(_encodedData, 13240, 30)
    End Function
    Friend Shared Function Decode13064_26() As String
        ' Covers 13064 to 13089, between Decode13046_18 and Decode13090_16 with no gap on either
        ' side.
        Return _textEncoding.GetString(_encodedData, 13064, 26)
    End Function
    Friend Shared Function Decode19228_54() As String
        Return _textEncoding.GetString(_encodedData, 19228, 54)
    End Function
    Friend Shared Function Decode840_78() As String
        ' Covers 840 to 917. With a two-byte encoding the 78 bytes give 39 characters.
        Return _textEncoding.GetString(_encodedData, 840, 78)
    End Function
    Friend Shared Function Decode310_52() As String
        Return _textEncoding.GetString(_encodedData, 310, 52)
    End Function
    ''' <summary>
    ''' The range ends at 30538, the highest end point in this file, so the array can be no shorter
    ''' than that.
    ''' </summary>
    Friend Shared Function Decode30506_32() As String
        Return _textEncoding.GetString(_encodedData, 30506, 32)
    End Function
    Friend Shared Function Decode9908_14() As String
        ' Covers 9908 to 9921, directly before Decode9922_6 (9922 to 9927).
        Return _textEncoding.GetString(_encodedData, 9908, 14)
    End Function
    Friend Shared Function Decode9838_10() As String
        Return _textEncoding.GetString(_encodedData, 9838, 10)
    End Function
    Friend Shared Function Decode9754_14() As String
        ' Covers 9754 to 9767 and ends on the byte before Decode9768_40 starts.
        Return _textEncoding.GetString(_encodedData, 9754, 14)
    End Function
    Friend Shared Function Decode9614_16() As String
        Return _textEncoding.GetString(_encodedData, 9614, 16)
    End Function
    Friend Shared Function Decode9494_10() As String
        Return _textEncoding.GetString(_encodedData, 9494, 10)
    End Function
    Friend Shared Function Decode9340_10() As String
        Return _textEncoding.GetString(_encodedData, 9340, 10)
    End Function
    Friend Shared Function Decode9274_10() As String
        Return _textEncoding.GetString(_encodedData, 9274, 10)
    End Function
    Friend Shared Function Decode9188_10() As String
        Return _textEncoding.GetString(_encodedData, 9188, 10)
    End Function
    Friend Shared Function Decode108_4() As String
        ' Covers 108 to 111. Decode106_2 ends on the byte before, so 106 to 111 read as one
        ' stretch.
        Return _textEncoding.GetString(_encodedData, 108, 4)
    End Function
    Friend Shared Function Decode13570_4() As String
        ' Covers 13570 to 13573, directly before Decode13574_28.
        Return _textEncoding.GetString(_encodedData, 13570, 4)
    End Function
    ''' <summary>
    ''' The last six bytes of Decode11530_28 (11530 to 11557), so the two strings end on the same
    ''' bytes.
    ''' </summary>
    Friend Shared Function Decode11552_6() As String
        Return _textEncoding.GetString(_encodedData, 11552, 6)
    End Function
    ''' <summary>
    ''' Bytes 9154 to 9159 sit directly before Decode9160_28. With Decode9188_10, these form an
    ''' unbroken run from 9154 to 9197.
    ''' </summary>
    Friend Shared Function Decode9154_6() As String
        Return _textEncoding.GetString(_encodedData, 9154, 6)
    End Function
    ''' <summary>
    ''' The last eight bytes of Decode7610_14, shared with that string.
    ''' </summary>
    Friend Shared Function Decode7616_8() As String
        Return _textEncoding.GetString(_encodedData, 7616, 8)
    End Function
    ''' <summary>
    ''' The last ten bytes of Decode7536_16, shared with that string.
    ''' </summary>
    Friend Shared Function Decode7542_10() As String
        Return _textEncoding.GetString(_encodedData, 7542, 10)
    End Function
    Friend Shared Function Decode28982_6() As String
        Return _textEncoding.GetString(_encodedData, 28982, 6)
    End Function
    Friend Shared Function Decode15696_28() As String
        Return _textEncoding.GetString(_encodedData, 15696, 28)
    End Function
    Friend Shared Function Decode15492_28() As String
        Return _textEncoding.GetString(_encodedData, 15492, 28)
    End Function
    Friend Shared Function Decode14824_32() As String
        Return _textEncoding.GetString(_encodedData, 14824, 32)
    End Function
    Friend Shared Function Decode14540_28() As String
        Return _textEncoding.GetString(_encodedData, 14540, 28)
    End Function
    Friend Shared Function Decode24378_30() As String
        ' Covers 24378 to 24407, directly before Decode24408_12.
        Return _textEncoding.GetString(_encodedData, 24378, 30)
    End Function
    Friend Shared Function Decode14142_26() As String
        Return _textEncoding.GetString(_encodedData, 14142, 26)
    End Function
    Friend Shared Function Decode12664_22() As String
        Return _textEncoding.GetString(_encodedData, 12664, 22)
    End Function
    Friend Shared Function Decode12510_22() As String
        Return _textEncoding.GetString(_encodedData, 12510, 22)
    End Function
    Friend Shared Function Decode12314_24() As String
        ' Covers 12314 to 12337 and ends directly before both 12338 ranges.
        Return _textEncoding.GetString(_encodedData, 12314, 24)
    End Function
    Friend Shared Function Decode12112_24() As String
        Return _textEncoding.GetString(_encodedData, 12112, 24)
    End Function
    Friend Shared Function Decode11910_24() As String
        ' Covers 11910 to 11933 and starts right after Decode11902_8 ends at 11909.
        Return _textEncoding.GetString(_encodedData, 11910, 24)
    End Function
    Friend Shared Function Decode11714_24() As String
        Return _textEncoding.GetString(_encodedData, 11714, 24)
    End Function
    ''' <summary>
    ''' The last six bytes of this range are also read alone by Decode11552_6.
    ''' </summary>
    Friend Shared Function Decode11530_28() As String
        Return _textEncoding.GetString(_encodedData, 11530, 28)
    End Function
    Friend Shared Function Decode11320_24() As String
        ' Covers 11320 to 11343, directly before Decode11344_12 (11344 to 11355).
        Return _textEncoding.GetString(_encodedData, 11320, 24)
    End Function
    Friend Shared Function Decode11140_20() As String
        Return _textEncoding.GetString(_encodedData, 11140, 20)
    End Function
    Friend Shared Function Decode10980_24() As String
        Return _textEncoding.GetString(_encodedData, 10980, 24)
    End Function
    ''' <summary>
    ''' Bytes 10814 to 10817 inside this range are also read alone by Decode10814_4. This range ends
    ''' directly before Decode10822_44.
    ''' </summary>
    Friend Shared Function Decode10798_24() As String
        Return _textEncoding.GetString(_encodedData, 10798, 24)
    End Function
    Friend Shared Function Decode10574_24() As String
        Return _textEncoding.GetString(_encodedData, 10574, 24)
    End Function
    ''' <summary>
    ''' Bytes 10406 to 10409 inside this range are also read alone by Decode10406_4.
    ''' </summary>
    Friend Shared Function Decode10390_24() As String
        Return _textEncoding.GetString(_encodedData, 10390, 24)
    End Function
    Friend Shared Function Decode29588_4() As String
        ' Covers 29588 to 29591, between Decode29560_28 (29560 to 29587) and Decode29592_24 (29592
        ' to 29615), with no gap on either side.
        Return _textEncoding.GetString(_encodedData, 29588, 4)
    End Function
    Friend Shared Function Decode29560_28() As String
        Return _textEncoding.GetString(_encodedData, 29560, 28)
    End Function
    Friend Shared Function Decode29334_42() As String
        Return _textEncoding.GetString(_encodedData, 29334, 42)
    End Function
    Friend Shared Function Decode16966_38() As String
        ' Covers 16966 to 17003 and starts right after Decode16946_20 ends at 16965.
        Return _textEncoding.GetString(_encodedData, 16966, 38)
    End Function
    Friend Shared Function Decode16610_36() As String
        Return _textEncoding.GetString(_encodedData, 16610, 36)
    End Function
    Friend Shared Function Decode10206_28() As String
        Return _textEncoding.GetString(_encodedData, 10206, 28)
    End Function
    Friend Shared Function Decode1562_20() As String
        Return _textEncoding.GetString(_encodedData, 1562, 20)
    End Function
    Friend Shared Function Decode17842_34() As String
        ' Covers 17842 to 17875, directly before Decode17876_24 (17876 to 17899).
        Return _textEncoding.GetString(_encodedData, 17842, 34)
    End Function
    Friend Shared Function Decode17466_32() As String
        Return _textEncoding.GetString(_encodedData, 17466, 32)
    End Function
    Friend Shared Function Decode17202_26() As String
        Return _textEncoding.GetString(_encodedData, 17202, 26)
    End Function
    Friend Shared Function Decode2768_24() As String
        Return _textEncoding.GetString(_encodedData, 2768, 24)
    End Function
    Friend Shared Function Decode9922_6() As String
        Return _textEncoding.GetString(_encodedData, 9922, 6)
    End Function
    Friend Shared Function Decode28050_6() As String
        Return _textEncoding.GetString(_encodedData, 28050, 6)
    End Function
    Friend Shared Function Decode3348_12() As String
        ' Covers 3348 to 3359. Decode3348_16 reads the same start and runs on to 3363.
        Return _textEncoding.GetString(_encodedData, 3348, 12)
    End Function
    Friend Shared Function Decode11344_12() As String
        Return _textEncoding.GetString(_encodedData, 11344, 12)
    End Function
    Friend Shared Function Decode28600_24() As String
        Return _textEncoding.GetString(_encodedData, 28600, 24)
    End Function
    Friend Shared Function Decode28420_24() As String
        Return _textEncoding.GetString(_encodedData, 28420, 24)
    End Function
    Friend Shared Function Decode22102_24() As String
        Return _textEncoding.GetString(_encodedData, 22102, 24)
    End Function
    Friend Shared Function Decode28080_24() As String
        Return _textEncoding.GetString(_encodedData, 28080, 24)
    End Function
    Friend Shared Function Decode27930_24() As String
        Return _textEncoding.GetString(_encodedData, 27930, 24)
    End Function
    Friend Shared Function Decode23220_24() As String
        Return _textEncoding.GetString(_encodedData, 23220, 24)
    End Function
    Friend Shared Function Decode27484_24() As String
        Return _textEncoding.GetString(_encodedData, 27484, 24)
    End Function
    Friend Shared Function Decode13270_24() As String
        ' Covers 13270 to 13293, linking Decode13240_30 to the two 13294 ranges with no gap.
        Return _textEncoding.GetString(_encodedData, 13270, 24)
    End Function
    Friend Shared Function Decode27268_12() As String
        Return _textEncoding.GetString(_encodedData, 27268, 12)
    End Function
    Friend Shared Function Decode13090_16() As String
        ' Covers 13090 to 13105, the last of the run that starts at 13046.
        Return _textEncoding.GetString(_encodedData, 13090, 16)
    End Function
    Friend Shared Function Decode26960_16() As String
        Return _textEncoding.GetString(_encodedData, 26960, 16)
    End Function
    Friend Shared Function Decode4666_16() As String
        Return _textEncoding.GetString(_encodedData, 4666, 16)
    End Function
    Friend Shared Function Decode26654_14() As String
        Return _textEncoding.GetString(_encodedData, 26654, 14)
    End Function
    Friend Shared Function Decode26586_14() As String
        Return _textEncoding.GetString(_encodedData, 26586, 14)
    End Function
    Friend Shared Function Decode21020_14() As String
        Return _textEncoding.GetString(_encodedData, 21020, 14)
    End Function
    Friend Shared Function Decode26408_20() As String
        Return _textEncoding.GetString(_encodedData, 26408, 20)
    End Function
    Friend Shared Function Decode9110_20() As String
        Return _textEncoding.GetString(_encodedData, 9110, 20)
    End Function
    Friend Shared Function Decode12846_20() As String
        Return _textEncoding.GetString(_encodedData, 12846, 20)
    End Function
    Friend Shared Function Decode5752_20() As String
        ' Covers 5752 to 5771, the last of the run that starts at 5726.
        Return _textEncoding.GetString(_encodedData, 5752, 20)
    End Function
    Friend Shared Function Decode25824_24() As String
        Return _textEncoding.GetString(_encodedData, 25824, 24)
    End Function
    Friend Shared Function Decode29592_24() As String
        Return _textEncoding.GetString(_encodedData, 29592, 24)
    End Function
    Friend Shared Function Decode25568_14() As String
        Return _textEncoding.GetString(_encodedData, 25568, 14)
    End Function
    Friend Shared Function Decode25450_18() As String
        Return _textEncoding.GetString(_encodedData, 25450, 18)
    End Function
    Friend Shared Function Decode20686_12() As String
        ' Covers 20686 to 20697. Decode20686_16 reads four more bytes from the same start.
        Return _textEncoding.GetString(_encodedData, 20686, 12)
    End Function
    Friend Shared Function Decode9542_12() As String
        Return _textEncoding.GetString(_encodedData, 9542, 12)
    End Function
    Friend Shared Function Decode25214_24() As String
        Return _textEncoding.GetString(_encodedData, 25214, 24)
    End Function
    ''' <summary>
    ''' Covers 9316 to 9339. Decode9340_10 and then the 9350 ranges follow with no gap, so a length
    ''' change here shifts into both.
    ''' </summary>
    Friend Shared Function Decode9316_24() As String
        Return _textEncoding.GetString(_encodedData, 9316, 24)
    End Function
    Friend Shared Function Decode24888_24() As String
        Return _textEncoding.GetString(_encodedData, 24888, 24)
    End Function
    Friend Shared Function Decode24716_24() As String
        Return _textEncoding.GetString(_encodedData, 24716, 24)
    End Function
    Friend Shared Function Decode2440_24() As String
        ' Covers 2440 to 2463, directly before Decode2464_24 (2464 to 2487).
        Return _textEncoding.GetString(_encodedData, 2440, 24)
    End Function
    Friend Shared Function Decode2464_24() As String
        Return _textEncoding.GetString(_encodedData, 2464, 24)
    End Function
    Friend Shared Function Decode24146_24() As String
        Return _textEncoding.GetString(_encodedData, 24146, 24)
    End Function
    Friend Shared Function Decode23888_24() As String
        Return _textEncoding.GetString(_encodedData, 23888, 24)
    End Function
    Friend Shared Function Decode23724_12() As String
        Return _textEncoding.GetString(_encodedData, 23724, 12)
    End Function
    Friend Shared Function Decode23646_16() As String
        Return _textEncoding.GetString(_encodedData, 23646, 16)
    End Function
    Friend Shared Function Decode20816_16() As String
        Return _textEncoding.GetString(_encodedData, 20816, 16)
    End Function
    Friend Shared Function Decode6546_16() As String
        Return _textEncoding.GetString(_encodedData, 6546, 16)
    End Function
    Friend Shared Function Decode23356_14() As String
        Return _textEncoding.GetString(_encodedData, 23356, 14)
    End Function
    Friend Shared Function Decode20422_14() As String
        ' Covers 20422 to 20435. Decode20422_18 reads the same start plus four bytes.
        Return _textEncoding.GetString(_encodedData, 20422, 14)
    End Function
    Friend Shared Function Decode20314_14() As String
        ' Covers 20314 to 20327. Decode20314_18 reads the same start plus four bytes.
        Return _textEncoding.GetString(_encodedData, 20314, 14)
    End Function
    Friend Shared Function Decode17086_20() As String
        Return _textEncoding.GetString(_encodedData, 17086, 20)
    End Function
    Friend Shared Function Decode22768_20() As String
        Return _textEncoding.GetString(_encodedData, 22768, 20)
    End Function
    Friend Shared Function Decode22632_20() As String
        Return _textEncoding.GetString(_encodedData, 22632, 20)
    End Function
    Friend Shared Function Decode22476_20() As String
        Return _textEncoding.GetString(_encodedData, 22476, 20)
    End Function
    Friend Shared Function Decode17876_24() As String
        Return _textEncoding.GetString(_encodedData, 17876, 24)
    End Function
    Friend Shared Function Decode22058_24() As String
        Return _textEncoding.GetString(_encodedData, 22058, 24)
    End Function
    Friend Shared Function Decode198_14() As String
        ' Covers 198 to 211. Decode198_4 reads its first four bytes.
        Return _textEncoding.GetString(_encodedData, 198, 14)
    End Function
    Friend Shared Function Decode16826_18() As String
        Return _textEncoding.GetString(_encodedData, 16826, 18)
    End Function
    ''' <summary>
    ''' Four bytes longer than Decode3348_12 from the same start.
    ''' </summary>
    Friend Shared Function Decode3348_16() As String
        Return _textEncoding.GetString(_encodedData, 3348, 16)
    End Function
    Friend Shared Function Decode19318_16() As String
        Return _textEncoding.GetString(_encodedData, 19318, 16)
    End Function
    Friend Shared Function Decode6272_14() As String
        Return _textEncoding.GetString(_encodedData, 6272, 14)
    End Function
    Friend Shared Function Decode28254_18() As String
        Return _textEncoding.GetString(_encodedData, 28254, 18)
    End Function
    ''' <summary>
    ''' Four bytes longer than Decode21020_14 from the same start.
    ''' </summary>
    Friend Shared Function Decode21020_18() As String
        Return _textEncoding.GetString(_encodedData, 21020, 18)
    End Function
    Friend Shared Function Decode20872_16() As String
        Return _textEncoding.GetString(_encodedData, 20872, 16)
    End Function
    Friend Shared Function Decode20686_16() As String
        Return _textEncoding.GetString(_encodedData, 20686, 16)
    End Function
    Friend Shared Function Decode20618_16() As String
        ' Covers 20618 to 20633 and ends directly before Decode20634_22.
        Return _textEncoding.GetString(_encodedData, 20618, 16)
    End Function
    Friend Shared Function Decode20500_14() As String
        Return _textEncoding.GetString(_encodedData, 20500, 14)
    End Function
    Friend Shared Function Decode20422_18() As String
        Return _textEncoding.GetString(_encodedData, 20422, 18)
    End Function
    Friend Shared Function Decode20314_18() As String
        Return _textEncoding.GetString(_encodedData, 20314, 18)
    End Function
    Friend Shared Function Decode20190_16() As String
        Return _textEncoding.GetString(_encodedData, 20190, 16)
    End Function
    Friend Shared Function Decode20086_4() As String
        ' Covers 20086 to 20089, directly before Decode20090_24.
        Return _textEncoding.GetString(_encodedData, 20086, 4)
    End Function
    ''' <summary>
    ''' Leading four bytes of the range read by Decode198_14.
    ''' </summary>
    Friend Shared Function Decode198_4() As String
        Return _textEncoding.GetString(_encodedData, 198, 4)
    End Function
    ''' <summary>
    ''' Shortest of the three ranges at byte 0. It ends where Decode4_8 begins.
    ''' </summary>
    Friend Shared Function Decode0_4() As String
        Return _textEncoding.GetString(_encodedData, 0, 4)
    End Function
    Friend Shared Function Decode19818_22() As String
        Return _textEncoding.GetString(_encodedData, 19818, 22)
    End Function
    Friend Shared Function Decode19658_22() As String
        ' Covers 19658 to 19679, the middle of the unbroken run from 19630 to 19703, so both of
        ' its ends border another string.
        Return _textEncoding.GetString(_encodedData, 19658, 22)
    End Function
End Class
End Namespace
