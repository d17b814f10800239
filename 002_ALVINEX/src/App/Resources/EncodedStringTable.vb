Imports ALVINEX
Namespace Global.App.Resources
Partial Friend NotInheritable Class EncodedStringTable

    ''' <summary>
    ''' Every text in this class is a slice of this one array, picked by a fixed byte offset and
    ''' byte count in its method. Method numbers follow neither byte order nor any grouping of the
    ''' texts. The ranges are packed: many end on the byte just before the next one starts, and
    ''' several overlap. Inserting, removing or resizing bytes shifts every range that starts after
    ''' that point, so the offsets in the methods below must be moved with it. Where one range ends
    ''' the byte before another begins, raising its count silently reads into the next text. As a
    ''' Shared ReadOnly field it can be assigned only by its initializer or a Shared constructor of
    ''' this class. The reference is then fixed, but ReadOnly does not stop the array elements from
    ''' being written.
    ''' </summary>
    Private Shared ReadOnly _encodedData As Byte()
    ''' <summary>
    ''' The bytes are read only through this encoding, so it must be the one they were written with.
    ''' Nothing in this class checks the result: another encoding over the same in-bounds range
    ''' returns different text rather than failing. The counts in the methods are bytes, not
    ''' characters, so an encoding that uses more than one byte per character returns a string
    ''' shorter than the count.
    ''' </summary>
    Private Shared ReadOnly _textEncoding As System.Text.Encoding

    ''' <summary>
    ''' Offsets and counts are written in hex. Here &amp;H3C64 is byte 15460 and &amp;HC is 12
    ''' bytes, so this reads bytes 15460 through 15471. Encoding.GetString throws
    ''' ArgumentOutOfRangeException when offset plus count passes the end of the array. Each call
    ''' decodes again, because nothing in this class keeps the result.
    ''' </summary>
    Friend Shared Function DecodeText001() As String
        ' The last byte read, &H3C6F, is the byte just before DecodeText485 starts at &H3C70.
        ' Raising this count by even one byte pulls the opening of that text into this one.
        Return _textEncoding.GetString(_encodedData, &H3C64, &HC)
    End Function

    Friend Shared Function DecodeText002() As String
        ' &H22 is 34 bytes, so the range runs from byte 15828 through byte 15861 (&H3DF5).
        ' DecodeText002 returns a new string built from that span on every call.
        Return _textEncoding.GetString(_encodedData, &H3DD4, &H22)
    End Function

    Friend Shared Function DecodeText003() As String
        ' &H421E is byte 16926. Its 20 bytes run through &H4231, which lies between the end of
        ' DecodeText477 at &H41DD and the start of DecodeText225 at &H42D2.
        Return _textEncoding.GetString(_encodedData, &H421E, &H14)
    End Function

    Friend Shared Function DecodeText004() As String
        ' DecodeText478 reads &H411E plus 20 bytes, which ends at &H4131. This range starts on the
        ' next byte and runs through &H4147, so the two texts sit back to back.
        Return _textEncoding.GetString(_encodedData, &H4132, &H16)
    End Function

    Friend Shared Function DecodeText005() As String
        ' Starts on the byte after DecodeText479's range ends, since &H4084 plus &H12 is &H4096.
        ' Moving DecodeText479's count upward would spill into these 22 bytes.
        Return _textEncoding.GetString(_encodedData, &H4096, &H16)
    End Function

    Friend Shared Function DecodeText006() As String
        ' &H3F86 is byte 16262 and &H1E is 30 bytes, so this reads bytes 16262 through 16291
        ' (&H3FA3).
        Return _textEncoding.GetString(_encodedData, &H3F86, &H1E)
    End Function

    Friend Shared Function DecodeText007() As String
        ' DecodeText195 reads 48 bytes from &H3EC2, ending at &H3EF1. This range begins on the
        ' very next byte and runs through &H3F0B.
        Return _textEncoding.GetString(_encodedData, &H3EF2, &H1A)
    End Function

    Friend Shared Function DecodeText008() As String
        ' &H2B5A is byte 11098. Eight bytes take the read through byte 11105 (&H2B61).
        Return _textEncoding.GetString(_encodedData, &H2B5A, &H8)
    End Function

    Friend Shared Function DecodeText009() As String
        ' Covers &HC9C through &HCA3. DecodeText348's two bytes end at &HC8B, so a small gap
        ' separates the two ranges.
        Return _textEncoding.GetString(_encodedData, &HC9C, &H8)
    End Function

    ''' <summary>
    ''' Shares its start byte &amp;H56EC with DecodeText011 and DecodeText238. Its 10 bytes are the
    ''' first 10 of their 16 and 18, so editing any byte from &amp;H56EC through &amp;H56F5 changes
    ''' all three texts.
    ''' </summary>
    Friend Shared Function DecodeText010() As String
        Return _textEncoding.GetString(_encodedData, &H56EC, &HA)
    End Function

    ''' <summary>
    ''' Reads the first 16 of the 18 bytes that DecodeText238 reads. The two texts differ only by
    ''' the bytes at &amp;H56FC and &amp;H56FD.
    ''' </summary>
    Friend Shared Function DecodeText011() As String
        Return _textEncoding.GetString(_encodedData, &H56EC, &H10)
    End Function

    Friend Shared Function DecodeText012() As String
        ' DecodeText405 reads 26 bytes from &H7170 and ends at &H7189. This 14-byte range starts
        ' on the next byte, &H718A, and ends at &H7197.
        Return _textEncoding.GetString(_encodedData, &H718A, &HE)
    End Function

    Friend Shared Function DecodeText013() As String
        ' &H43FA is byte 17402, and 24 bytes take the read through byte 17425 (&H4411).
        Return _textEncoding.GetString(_encodedData, &H43FA, &H18)
    End Function

    Friend Shared Function DecodeText014() As String
        ' Covers &H661C through &H663D. DecodeText119 starts on the next byte, &H663E, and
        ' DecodeText272 follows on from it at &H6658. The three ranges form one unbroken run of 88
        ' bytes, so a count change in any of them spills into its neighbour.
        Return _textEncoding.GetString(_encodedData, &H661C, &H22)
    End Function

    Friend Shared Function DecodeText015() As String
        ' Reads 20 bytes, &H44B2 through &H44C5. DecodeText473 ends at &H44AB, six bytes before
        ' this range begins.
        Return _textEncoding.GetString(_encodedData, &H44B2, &H14)
    End Function

    Friend Shared Function DecodeText016() As String
        ' Reads 32 bytes, &H554E through &H556D. DecodeText436's range starts further on, at
        ' &H55A4.
        Return _textEncoding.GetString(_encodedData, &H554E, &H20)
    End Function

    Friend Shared Function DecodeText017() As String
        ' Covers &H53E8 through &H53FB. This lies past the end of DecodeText018's range at &H5391.
        Return _textEncoding.GetString(_encodedData, &H53E8, &H14)
    End Function

    ''' <summary>
    ''' This range runs from &amp;H536C through &amp;H5391. It contains the two bytes at &amp;H537A
    ''' that DecodeText056 reads, so a change there alters both texts.
    ''' </summary>
    Friend Shared Function DecodeText018() As String
        Return _textEncoding.GetString(_encodedData, &H536C, &H26)
    End Function

    Friend Shared Function DecodeText019() As String
        ' Covers &H52BC through &H52C7. DecodeText451 ends at &H52A3, shortly before this range
        ' starts.
        Return _textEncoding.GetString(_encodedData, &H52BC, &HC)
    End Function

    Friend Shared Function DecodeText020() As String
        ' Covers &H5238 through &H5247. DecodeText452 reads from &H5208 through &H521B, just ahead
        ' of it.
        Return _textEncoding.GetString(_encodedData, &H5238, &H10)
    End Function

    Friend Shared Function DecodeText021() As String
        ' These 16 bytes end at &H51BF, and DecodeText483 starts on the next byte, &H51C0 (byte
        ' 20928). Raising this count reads into that text.
        Return _textEncoding.GetString(_encodedData, &H51B0, &H10)
    End Function

    Friend Shared Function DecodeText022() As String
        ' DecodeText159 reads 8 bytes from &H513C and ends at &H5143. This range starts at &H5144,
        ' so the two are back to back.
        Return _textEncoding.GetString(_encodedData, &H5144, &HC)
    End Function

    Friend Shared Function DecodeText023() As String
        ' Starts on the byte after DecodeText454's range, because &H50B0 plus &H12 is &H50C2. It
        ' runs through &H50CD.
        Return _textEncoding.GetString(_encodedData, &H50C2, &HC)
    End Function

    Friend Shared Function DecodeText024() As String
        ' Covers &H5078 through &H5089, 18 bytes.
        Return _textEncoding.GetString(_encodedData, &H5078, &H12)
    End Function

    Friend Shared Function DecodeText025() As String
        ' Covers &H5008 through &H5013. DecodeText247's range ends earlier, at &H4FF5.
        Return _textEncoding.GetString(_encodedData, &H5008, &HC)
    End Function

    Friend Shared Function DecodeText026() As String
        ' Covers &H4FB8 through &H4FC5, 14 bytes.
        Return _textEncoding.GetString(_encodedData, &H4FB8, &HE)
    End Function

    Friend Shared Function DecodeText027() As String
        ' Covers &H4F6C through &H4F87. DecodeText240 ends at &H4F51, so these two ranges do not
        ' touch.
        Return _textEncoding.GetString(_encodedData, &H4F6C, &H1C)
    End Function

    Friend Shared Function DecodeText028() As String
        ' DecodeText029 reads &H4E92 plus &H18, which ends at &H4EA9. These 6 bytes start on the
        ' next byte and end at &H4EAF.
        Return _textEncoding.GetString(_encodedData, &H4EAA, &H6)
    End Function

    Friend Shared Function DecodeText029() As String
        ' Its last byte, &H4EA9, sits just before DecodeText028 starts at &H4EAA, so lengthening
        ' this range reads into that text.
        Return _textEncoding.GetString(_encodedData, &H4E92, &H18)
    End Function

    ''' <summary>
    ''' Starts at the same byte as DecodeText293 and reads only the first 10 of its 38 bytes.
    ''' </summary>
    Friend Shared Function DecodeText030() As String
        Return _textEncoding.GetString(_encodedData, &H16A, &HA)
    End Function

    Friend Shared Function DecodeText031() As String
        ' &H36 is 54 bytes, covering &H4D34 through &H4D69. DecodeText461 ends at &H4D0B, before
        ' this start.
        Return _textEncoding.GetString(_encodedData, &H4D34, &H36)
    End Function

    Friend Shared Function DecodeText032() As String
        ' Covers &H4B9E through &H4BB3. DecodeText463 starts later, at &H4BC6.
        Return _textEncoding.GetString(_encodedData, &H4B9E, &H16)
    End Function

    Friend Shared Function DecodeText033() As String
        ' Covers &H4AFC through &H4B1B, 32 bytes. DecodeText231 ends at &H4ADD.
        Return _textEncoding.GetString(_encodedData, &H4AFC, &H20)
    End Function

    Friend Shared Function DecodeText034() As String
        ' Covers &H18C8 through &H18CD. DecodeText239 ends at &H189D, ahead of it.
        Return _textEncoding.GetString(_encodedData, &H18C8, &H6)
    End Function

    Friend Shared Function DecodeText035() As String
        ' Covers &H4984 through &H4993. DecodeText233 ends at &H4977, just ahead of this range.
        Return _textEncoding.GetString(_encodedData, &H4984, &H10)
    End Function

    ''' <summary>
    ''' The 6 bytes from &amp;H48EC through &amp;H48F1 include the 4 bytes at &amp;H48EE that
    ''' DecodeText078 reads. Both ranges end on the same byte.
    ''' </summary>
    Friend Shared Function DecodeText036() As String
        Return _textEncoding.GetString(_encodedData, &H48EC, &H6)
    End Function

    Friend Shared Function DecodeText037() As String
        ' Covers &H4844 through &H4857. DecodeText218 ends at &H4813, before this start.
        Return _textEncoding.GetString(_encodedData, &H4844, &H14)
    End Function

    Friend Shared Function DecodeText038() As String
        ' DecodeText228 ends at &H477D, and this range starts on the next byte. Its 46 bytes end
        ' at &H47AB, just before DecodeText138 starts at &H47AC. The three ranges run unbroken for
        ' 90 bytes, from &H476E through &H47C7.
        Return _textEncoding.GetString(_encodedData, &H477E, &H2E)
    End Function

    Friend Shared Function DecodeText039() As String
        ' Covers &H4620 through &H4635. DecodeText471 ends at &H45FD and DecodeText224 starts at
        ' &H464C.
        Return _textEncoding.GetString(_encodedData, &H4620, &H16)
    End Function

    ''' <summary>
    ''' Same start as DecodeText102. These 18 bytes are the first 18 of its 34.
    ''' </summary>
    Friend Shared Function DecodeText040() As String
        Return _textEncoding.GetString(_encodedData, &H1E92, &H12)
    End Function

    Friend Shared Function DecodeText041() As String
        ' Covers &H5F64 through &H5F6F, 12 bytes.
        Return _textEncoding.GetString(_encodedData, &H5F64, &HC)
    End Function

    Friend Shared Function DecodeText042() As String
        ' DecodeText340 reads 8 bytes from &H15CE and ends at &H15D5. This range starts on the
        ' next byte and runs through &H15DB.
        Return _textEncoding.GetString(_encodedData, &H15D6, &H6)
    End Function

    Friend Shared Function DecodeText043() As String
        ' Starts on the byte after DecodeText342's range, since &H1574 plus 8 is &H157C. It ends
        ' at &H1581.
        Return _textEncoding.GetString(_encodedData, &H157C, &H6)
    End Function

    Friend Shared Function DecodeText044() As String
        ' Starts on the byte after DecodeText316's range. &H14FC plus 4 is &H1500, and these 6
        ' bytes end at &H1505.
        Return _textEncoding.GetString(_encodedData, &H1500, &H6)
    End Function

    Friend Shared Function DecodeText045() As String
        ' DecodeText320 starts at &H14C2, the byte after this range ends. With DecodeText313
        ' before it, the three ranges run unbroken for 104 bytes, from &H145E through &H14C5.
        Return _textEncoding.GetString(_encodedData, &H14BC, &H6)
    End Function

    Friend Shared Function DecodeText046() As String
        ' These 6 bytes end at &H143B, and DecodeText170 starts on the next byte, &H143C.
        Return _textEncoding.GetString(_encodedData, &H1436, &H6)
    End Function

    Friend Shared Function DecodeText047() As String
        ' Covers &H139A through &H139F. DecodeText099 starts six bytes later, at &H13A6.
        Return _textEncoding.GetString(_encodedData, &H139A, &H6)
    End Function

    Friend Shared Function DecodeText048() As String
        ' DecodeText384 reads &H1330 plus 16 bytes, which ends at &H133F. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H1340, &H6)
    End Function

    Friend Shared Function DecodeText049() As String
        ' Starts on the byte after DecodeText423's range, since &H126C plus &H10 is &H127C. It
        ' ends at &H1281.
        Return _textEncoding.GetString(_encodedData, &H127C, &H6)
    End Function

    ''' <summary>
    ''' Covers &amp;H1234 through &amp;H1239, which includes the 4 bytes at &amp;H1236 read by
    ''' DecodeText174. Both ranges end on the same byte.
    ''' </summary>
    Friend Shared Function DecodeText050() As String
        Return _textEncoding.GetString(_encodedData, &H1234, &H6)
    End Function

    Friend Shared Function DecodeText051() As String
        ' Covers &H118E through &H1193. DecodeText311 starts at &H11A2, after it.
        Return _textEncoding.GetString(_encodedData, &H118E, &H6)
    End Function

    Friend Shared Function DecodeText052() As String
        ' Covers &H1102 through &H1107.
        Return _textEncoding.GetString(_encodedData, &H1102, &H6)
    End Function

    Friend Shared Function DecodeText053() As String
        ' Covers &H6770 through &H6781, 18 bytes.
        Return _textEncoding.GetString(_encodedData, &H6770, &H12)
    End Function

    Friend Shared Function DecodeText054() As String
        ' Covers &H5F02 through &H5F1D. DecodeText356 starts at &H5F32, past its end.
        Return _textEncoding.GetString(_encodedData, &H5F02, &H1C)
    End Function

    Friend Shared Function DecodeText055() As String
        ' Covers &H1020 through &H102B. DecodeText305 ends at &H1011 and DecodeText427 starts at
        ' &H102E.
        Return _textEncoding.GetString(_encodedData, &H1020, &HC)
    End Function

    Friend Shared Function DecodeText056() As String
        Return _textEncoding.GetString(_encodedData, &H537A, &H2)
    End Function

    ''' <summary>
    ''' Covers &amp;H6A through &amp;H79, which includes the 2 bytes at &amp;H70 read by
    ''' DecodeText152.
    ''' </summary>
    Friend Shared Function DecodeText057() As String
        Return _textEncoding.GetString(_encodedData, &H6A, &H10)
    End Function

    Friend Shared Function DecodeText058() As String
        ' Covers &H1A8C through &H1A97.
        Return _textEncoding.GetString(_encodedData, &H1A8C, &HC)
    End Function

    Friend Shared Function DecodeText059() As String
        ' &H1D2 is byte 466, so the 16 bytes run through byte 481 (&H1E1). DecodeText178 ends at
        ' &H1CF and DecodeText105 starts at &H1E6, so neither borders this range.
        Return _textEncoding.GetString(_encodedData, &H1D2, &H10)
    End Function

    ''' <summary>
    ''' Covers &amp;HBA through &amp;HC5, which includes the 2 bytes at &amp;HC4 read by
    ''' DecodeText343.
    ''' </summary>
    Friend Shared Function DecodeText060() As String
        Return _textEncoding.GetString(_encodedData, &HBA, &HC)
    End Function

    Friend Shared Function DecodeText061() As String
        ' Covers &H5DC8 through &H5DE3, 28 bytes.
        Return _textEncoding.GetString(_encodedData, &H5DC8, &H1C)
    End Function

    Friend Shared Function DecodeText062() As String
        ' Covers &H6714 through &H6725. DecodeText419 starts later, at &H673C.
        Return _textEncoding.GetString(_encodedData, &H6714, &H12)
    End Function

    Friend Shared Function DecodeText063() As String
        ' &H7EA is byte 2026, so the range runs through byte 2043 (&H7FB).
        Return _textEncoding.GetString(_encodedData, &H7EA, &H12)
    End Function

    Friend Shared Function DecodeText064() As String
        ' These 14 bytes end at &H5D19. DecodeText268 starts on the next byte, &H5D1A.
        Return _textEncoding.GetString(_encodedData, &H5D0C, &HE)
    End Function

    Friend Shared Function DecodeText065() As String
        ' Covers &H968 through &H977. DecodeText385 ends at &H93D, before this start.
        Return _textEncoding.GetString(_encodedData, &H968, &H10)
    End Function

    ''' <summary>
    ''' Covers &amp;H112 through &amp;H11D, which includes the 2 bytes at &amp;H11C read by
    ''' DecodeText344. The very next byte, &amp;H11E, is where DecodeText395 starts.
    ''' </summary>
    Friend Shared Function DecodeText066() As String
        Return _textEncoding.GetString(_encodedData, &H112, &HC)
    End Function

    Friend Shared Function DecodeText067() As String
        ' Covers &H5C7A through &H5C95. DecodeText101 ends at &H5C75, four bytes before it.
        Return _textEncoding.GetString(_encodedData, &H5C7A, &H1C)
    End Function

    Friend Shared Function DecodeText068() As String
        ' Covers &H5BC6 through &H5BD7. DecodeText269 starts at &H5BDC, four bytes after its end.
        Return _textEncoding.GetString(_encodedData, &H5BC6, &H12)
    End Function

    Friend Shared Function DecodeText069() As String
        Return _textEncoding.GetString(_encodedData, &H5B56, &H12)
    End Function

    Friend Shared Function DecodeText070() As String
        ' Covers &H5ACC through &H5AD9. DecodeText093 starts at &H5AE2, after it.
        Return _textEncoding.GetString(_encodedData, &H5ACC, &HE)
    End Function

    Friend Shared Function DecodeText071() As String
        Return _textEncoding.GetString(_encodedData, &HB94, &H10)
    End Function

    ''' <summary>
    ''' Covers &amp;H220 through &amp;H22B, which includes the 2 bytes at &amp;H22A read by
    ''' DecodeText285. It starts on the byte after DecodeText394's range ends at &amp;H21F.
    ''' </summary>
    Friend Shared Function DecodeText072() As String
        Return _textEncoding.GetString(_encodedData, &H220, &HC)
    End Function

    Friend Shared Function DecodeText073() As String
        ' These 28 bytes end at &H2015. DecodeText360 and DecodeText372 both start on the next
        ' byte, &H2016, so raising this count reaches into both.
        Return _textEncoding.GetString(_encodedData, &H1FFA, &H1C)
    End Function

    Friend Shared Function DecodeText074() As String
        ' DecodeText249 reads &H598C plus 16 bytes, which ends at &H599B. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H599C, &H12)
    End Function

    Friend Shared Function DecodeText075() As String
        ' Covers &H58BC through &H58CD. DecodeText250 ends at &H589B.
        Return _textEncoding.GetString(_encodedData, &H58BC, &H12)
    End Function

    Friend Shared Function DecodeText076() As String
        Return _textEncoding.GetString(_encodedData, &H585C, &HC)
    End Function

    Friend Shared Function DecodeText077() As String
        ' &H2B2 plus &HE is &H2C0, so this range ends at &H2BF. That is also the last byte of
        ' DecodeText135.
        Return _textEncoding.GetString(_encodedData, &H2B2, &HE)
    End Function

    Friend Shared Function DecodeText078() As String
        Return _textEncoding.GetString(_encodedData, &H48EE, &H4)
    End Function

    Friend Shared Function DecodeText079() As String
        Return _textEncoding.GetString(_encodedData, &H32E, &HE)
    End Function

    Friend Shared Function DecodeText080() As String
        Return _textEncoding.GetString(_encodedData, &H6BEE, &HA)
    End Function

    Friend Shared Function DecodeText081() As String
        ' Covers &H57E0 through &H5801, 34 bytes. DecodeText252 ends at &H57CB.
        Return _textEncoding.GetString(_encodedData, &H57E0, &H22)
    End Function

    Friend Shared Function DecodeText082() As String
        ' These 32 bytes end at &H56D1, and DecodeText254 starts at &H56D2. Together the two run
        ' unbroken from &H56B2 through &H56E1.
        Return _textEncoding.GetString(_encodedData, &H56B2, &H20)
    End Function

    Friend Shared Function DecodeText083() As String
        Return _textEncoding.GetString(_encodedData, &H5F9A, &H8)
    End Function

    Friend Shared Function DecodeText084() As String
        Return _textEncoding.GetString(_encodedData, &HDCA, &HE)
    End Function

    Friend Shared Function DecodeText085() As String
        ' These 14 bytes end at &H5D45, and DecodeText158 starts on the next byte, &H5D46.
        ' DecodeText315 ends earlier, at &HD2D.
        Return _textEncoding.GetString(_encodedData, &HD38, &HE)
    End Function

    Friend Shared Function DecodeText086() As String
        ' Covers &H7504 through &H7515. DecodeText399 ends at &H74EF, before it.
        Return _textEncoding.GetString(_encodedData, &H7504, &H12)
    End Function

    Friend Shared Function DecodeText087() As String
        Return _textEncoding.GetString(_encodedData, &H74A2, &H12)
    End Function

    Friend Shared Function DecodeText088() As String
        ' These 18 bytes end at &H7445. DecodeText400 starts on the next byte, &H7446.
        Return _textEncoding.GetString(_encodedData, &H7434, &H12)
    End Function

    ''' <summary>
    ''' These 4 bytes are the opening bytes of DecodeText301's 114-byte range.
    ''' </summary>
    Friend Shared Function DecodeText089() As String
        Return _textEncoding.GetString(_encodedData, &H9C6, &H4)
    End Function

    Friend Shared Function DecodeText090() As String
        ' &H73B0 plus &H1C is &H73CC, the start of DecodeText284, so the two ranges are back to
        ' back.
        Return _textEncoding.GetString(_encodedData, &H73B0, &H1C)
    End Function

    Friend Shared Function DecodeText091() As String
        ' Sits between DecodeText287 (&H72DC through &H72EB) and DecodeText136 (&H72FC through
        ' &H7303). The three ranges are contiguous over 40 bytes, so changing the length of any of
        ' them shifts text into a neighbour.
        Return _textEncoding.GetString(_encodedData, &H72EC, &H10)
    End Function

    Friend Shared Function DecodeText092() As String
        ' Covers &H727A through &H7295, 28 bytes.
        Return _textEncoding.GetString(_encodedData, &H727A, &H1C)
    End Function

    Friend Shared Function DecodeText093() As String
        ' These 4 bytes end at &H5AE5, and DecodeText260 starts on the next byte, &H5AE6.
        Return _textEncoding.GetString(_encodedData, &H5AE2, &H4)
    End Function

    Friend Shared Function DecodeText094() As String
        ' DecodeText149 reads &HA38 plus &H3A bytes, which ends at &HA71. This range starts on the
        ' next byte and ends at &HA7D.
        Return _textEncoding.GetString(_encodedData, &HA72, &HC)
    End Function

    Friend Shared Function DecodeText095() As String
        ' Covers &H71E8 through &H71EF. DecodeText291 ends at &H71E3.
        Return _textEncoding.GetString(_encodedData, &H71E8, &H8)
    End Function

    Friend Shared Function DecodeText096() As String
        Return _textEncoding.GetString(_encodedData, &H71A4, &H1C)
    End Function

    Friend Shared Function DecodeText097() As String
        ' DecodeText406 reads &H706E plus 24 bytes, which ends at &H7085. This range begins on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H7086, &H16)
    End Function

    Friend Shared Function DecodeText098() As String
        Return _textEncoding.GetString(_encodedData, &H7028, &H1E)
    End Function

    Friend Shared Function DecodeText099() As String
        Return _textEncoding.GetString(_encodedData, &H13A6, &H6)
    End Function

    Friend Shared Function DecodeText100() As String
        Return _textEncoding.GetString(_encodedData, &H6EDC, &H1C)
    End Function

    Friend Shared Function DecodeText101() As String
        Return _textEncoding.GetString(_encodedData, &H5C6E, &H8)
    End Function

    Friend Shared Function DecodeText102() As String
        Return _textEncoding.GetString(_encodedData, &H1E92, &H22)
    End Function

    Friend Shared Function DecodeText103() As String
        ' Sits between DecodeText290, which ends at &H7245, and DecodeText288, which starts at
        ' &H724A. The three ranges run unbroken over 30 bytes from &H7236.
        Return _textEncoding.GetString(_encodedData, &H7246, &H4)
    End Function

    Friend Shared Function DecodeText104() As String
        ' These 18 bytes end at &H30B, and DecodeText392 starts at &H30C. DecodeText133 then
        ' starts at &H324, so bytes 762 through 827 (&H2FA through &H33B) form one unbroken run of
        ' 66 bytes across three texts.
        Return _textEncoding.GetString(_encodedData, &H2FA, &H12)
    End Function

    Friend Shared Function DecodeText105() As String
        Return _textEncoding.GetString(_encodedData, &H1E6, &H4)
    End Function

    Friend Shared Function DecodeText106() As String
        ' Covers &H6CE2 through &H6CFD. DecodeText411 starts two bytes later, at &H6D00.
        Return _textEncoding.GetString(_encodedData, &H6CE2, &H1C)
    End Function

    Friend Shared Function DecodeText107() As String
        ' These 8 bytes end at &H6C4D. DecodeText412 starts on the next byte, &H6C4E.
        Return _textEncoding.GetString(_encodedData, &H6C46, &H8)
    End Function

    Friend Shared Function DecodeText108() As String
        ' DecodeText426 reads &H6B76 plus 16 bytes, which ends at &H6B85. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H6B86, &H1C)
    End Function

    Friend Shared Function DecodeText109() As String
        ' Last in a contiguous chain of four: DecodeText265, DecodeText110 and DecodeText414, then
        ' this one. The chain runs from byte 27310 (&H6AAE) through byte 27405 (&H6B0D), which is
        ' 34+28+26+8 = 96 bytes.
        Return _textEncoding.GetString(_encodedData, &H6B06, &H8)
    End Function

    Friend Shared Function DecodeText110() As String
        ' Starts where DecodeText265 ends, and DecodeText414 starts at &H6AEC, right after this
        ' range's last byte.
        Return _textEncoding.GetString(_encodedData, &H6AD0, &H1C)
    End Function

    Friend Shared Function DecodeText111() As String
        ' Covers &H6A24 through &H6A35. DecodeText281 ends at &H6A15.
        Return _textEncoding.GetString(_encodedData, &H6A24, &H12)
    End Function

    Friend Shared Function DecodeText112() As String
        ' DecodeText416 reads &H6960 plus 24 bytes, which ends at &H6977. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H6978, &H12)
    End Function

    Friend Shared Function DecodeText113() As String
        Return _textEncoding.GetString(_encodedData, &H6908, &HC)
    End Function

    Friend Shared Function DecodeText114() As String
        ' Covers &H682C through &H6837. DecodeText282 starts at &H6844, after it.
        Return _textEncoding.GetString(_encodedData, &H682C, &HC)
    End Function

    Friend Shared Function DecodeText115() As String
        Return _textEncoding.GetString(_encodedData, &H6816, &H6)
    End Function

    Friend Shared Function DecodeText116() As String
        Return _textEncoding.GetString(_encodedData, &H3D88, &H6)
    End Function

    Friend Shared Function DecodeText117() As String
        ' Reads only 2 bytes, &H616C and &H616D.
        Return _textEncoding.GetString(_encodedData, &H616C, &H2)
    End Function

    Friend Shared Function DecodeText118() As String
        ' These 18 bytes end at &H6693. DecodeText420 starts on the next byte, &H6694.
        Return _textEncoding.GetString(_encodedData, &H6682, &H12)
    End Function

    Friend Shared Function DecodeText119() As String
        ' Middle range of the contiguous run from &H661C through &H6673 that it shares with
        ' DecodeText014 and DecodeText272.
        Return _textEncoding.GetString(_encodedData, &H663E, &H1A)
    End Function

    Friend Shared Function DecodeText120() As String
        Return _textEncoding.GetString(_encodedData, &H205E, &H12)
    End Function

    Friend Shared Function DecodeText121() As String
        ' &H1DCD is byte 7629. It is the only odd start offset in this class; every other offset
        ' and every count is even.
        Return _textEncoding.GetString(_encodedData, &H1DCD, &H4)
    End Function

    Friend Shared Function DecodeText122() As String
        Return _textEncoding.GetString(_encodedData, &H64BC, &H14)
    End Function

    Friend Shared Function DecodeText123() As String
        Return _textEncoding.GetString(_encodedData, &H44, &H4)
    End Function

    Friend Shared Function DecodeText124() As String
        ' Covers &H6468 through &H6489, 34 bytes.
        Return _textEncoding.GetString(_encodedData, &H6468, &H22)
    End Function

    Friend Shared Function DecodeText125() As String
        ' Covers &H6344 through &H6367. DecodeText270 ends at &H6341, two bytes before this start.
        Return _textEncoding.GetString(_encodedData, &H6344, &H24)
    End Function

    Friend Shared Function DecodeText126() As String
        ' These 28 bytes end at &H62CB. DecodeText261 starts on the next byte, &H62CC.
        Return _textEncoding.GetString(_encodedData, &H62B0, &H1C)
    End Function

    Friend Shared Function DecodeText127() As String
        Return _textEncoding.GetString(_encodedData, &H61EA, &H6)
    End Function

    Friend Shared Function DecodeText128() As String
        Return _textEncoding.GetString(_encodedData, &H61AE, &H20)
    End Function

    Friend Shared Function DecodeText129() As String
        Return _textEncoding.GetString(_encodedData, &H60AC, &H1E)
    End Function

    Friend Shared Function DecodeText130() As String
        ' DecodeText264 reads &H5FF8 plus 8 bytes, which ends at &H5FFF. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H6000, &HC)
    End Function

    Friend Shared Function DecodeText131() As String
        ' &HE0 is byte 224, and &H28 is 40 bytes, so this reads through byte 263 (&H107).
        Return _textEncoding.GetString(_encodedData, &HE0, &H28)
    End Function

    Friend Shared Function DecodeText132() As String
        ' Starts at &H2C0, right after DecodeText135 ends at &H2BF, and runs through &H2C7.
        Return _textEncoding.GetString(_encodedData, &H2C0, &H8)
    End Function

    ''' <summary>
    ''' Covers &amp;H324 through &amp;H33B and contains DecodeText079's range, &amp;H32E through
    ''' &amp;H33B, so both end on the same byte. DecodeText392 ends one byte before this range
    ''' starts.
    ''' </summary>
    Friend Shared Function DecodeText133() As String
        Return _textEncoding.GetString(_encodedData, &H324, &H18)
    End Function

    Friend Shared Function DecodeText134() As String
        ' These 8 bytes end at &H69. DecodeText057 starts on the next byte, &H6A.
        Return _textEncoding.GetString(_encodedData, &H62, &H8)
    End Function

    ''' <summary>
    ''' Covers &amp;H2A8 through &amp;H2BF and contains DecodeText077's 14 bytes at &amp;H2B2. It
    ''' ends one byte before DecodeText132 starts at &amp;H2C0.
    ''' </summary>
    Friend Shared Function DecodeText135() As String
        Return _textEncoding.GetString(_encodedData, &H2A8, &H18)
    End Function

    Friend Shared Function DecodeText136() As String
        Return _textEncoding.GetString(_encodedData, &H72FC, &H8)
    End Function

    Friend Shared Function DecodeText137() As String
        ' Covers &H25A through &H26F. DecodeText143 starts at &H272, two bytes later.
        Return _textEncoding.GetString(_encodedData, &H25A, &H16)
    End Function

    Friend Shared Function DecodeText138() As String
        Return _textEncoding.GetString(_encodedData, &H47AC, &H1C)
    End Function

    ''' <summary>
    ''' Reads the first two bytes of the array. Any bytes inserted at the front shift every other
    ''' text in this class.
    ''' </summary>
    Friend Shared Function DecodeText139() As String
        Return _textEncoding.GetString(_encodedData, &H0, &H2)
    End Function

    Friend Shared Function DecodeText140() As String
        Return _textEncoding.GetString(_encodedData, &H1C7A, &H4)
    End Function

    Friend Shared Function DecodeText141() As String
        ' Covers &H36 through &H39. DecodeText208 ends at &H33, two bytes earlier.
        Return _textEncoding.GetString(_encodedData, &H36, &H4)
    End Function

    Friend Shared Function DecodeText142() As String
        ' These 8 bytes end at &H4A61. DecodeText465 starts on the next byte, &H4A62.
        Return _textEncoding.GetString(_encodedData, &H4A5A, &H8)
    End Function

    Friend Shared Function DecodeText143() As String
        ' Reads &H272 and &H273. DecodeText413 starts on the next byte, &H274.
        Return _textEncoding.GetString(_encodedData, &H272, &H2)
    End Function

    Friend Shared Function DecodeText144() As String
        Return _textEncoding.GetString(_encodedData, &H100A, &H2)
    End Function

    Friend Shared Function DecodeText145() As String
        ' Covers &H5E6 through &H5ED. That span includes the two bytes at &H5EC read by
        ' DecodeText303, so both ranges end on the same byte.
        Return _textEncoding.GetString(_encodedData, &H5E6, &H8)
    End Function

    Friend Shared Function DecodeText146() As String
        Return _textEncoding.GetString(_encodedData, &H5A2, &H12)
    End Function

    Friend Shared Function DecodeText147() As String
        ' Covers &H522 through &H543, 34 bytes. DecodeText390 starts at &H550.
        Return _textEncoding.GetString(_encodedData, &H522, &H22)
    End Function

    Friend Shared Function DecodeText148() As String
        Return _textEncoding.GetString(_encodedData, &H3E0, &HC)
    End Function

    Friend Shared Function DecodeText149() As String
        ' &H3A is 58 bytes, &HA38 through &HA71. DecodeText094 starts on the byte after this range
        ' ends.
        Return _textEncoding.GetString(_encodedData, &HA38, &H3A)
    End Function

    ''' <summary>
    ''' Covers &amp;H7B8 through &amp;H7E9 and contains DecodeText154's 10 bytes at &amp;H7C8.
    ''' DecodeText063 starts on the very next byte, &amp;H7EA.
    ''' </summary>
    Friend Shared Function DecodeText150() As String
        Return _textEncoding.GetString(_encodedData, &H7B8, &H32)
    End Function

    Friend Shared Function DecodeText151() As String
        Return _textEncoding.GetString(_encodedData, &H67C, &H4)
    End Function

    Friend Shared Function DecodeText152() As String
        Return _textEncoding.GetString(_encodedData, &H70, &H2)
    End Function

    Friend Shared Function DecodeText153() As String
        ' DecodeText304 reads &H107A plus 12 bytes, which ends at &H1085. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H1086, &H1C)
    End Function

    Friend Shared Function DecodeText154() As String
        Return _textEncoding.GetString(_encodedData, &H7C8, &HA)
    End Function

    Friend Shared Function DecodeText155() As String
        Return _textEncoding.GetString(_encodedData, &HEEE, &H6)
    End Function

    Friend Shared Function DecodeText156() As String
        Return _textEncoding.GetString(_encodedData, &HE7A, &H1C)
    End Function

    Friend Shared Function DecodeText157() As String
        Return _textEncoding.GetString(_encodedData, &HD72, &H6)
    End Function

    Friend Shared Function DecodeText158() As String
        Return _textEncoding.GetString(_encodedData, &HD46, &H8)
    End Function

    Friend Shared Function DecodeText159() As String
        ' These 8 bytes end at &H5143. DecodeText022 starts on the next byte, &H5144.
        Return _textEncoding.GetString(_encodedData, &H513C, &H8)
    End Function

    ''' <summary>
    ''' Shares &amp;H1FB2 with DecodeText187. These 32 bytes are the first 32 of its 58.
    ''' </summary>
    Friend Shared Function DecodeText160() As String
        Return _textEncoding.GetString(_encodedData, &H1FB2, &H20)
    End Function

    Friend Shared Function DecodeText161() As String
        Return _textEncoding.GetString(_encodedData, &H2682, &H1A)
    End Function

    Friend Shared Function DecodeText162() As String
        ' These 32 bytes end at &HCFB. DecodeText431 starts on the next byte, &HCFC.
        Return _textEncoding.GetString(_encodedData, &HCDC, &H20)
    End Function

    Friend Shared Function DecodeText163() As String
        ' Covers &HBF6 through &HC23, 46 bytes. DecodeText421 starts on the next byte, &HC24.
        Return _textEncoding.GetString(_encodedData, &HBF6, &H2E)
    End Function

    Friend Shared Function DecodeText164() As String
        ' DecodeText179 reads &H1802 plus 14 bytes, which ends at &H180F. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H1810, &HC)
    End Function

    Friend Shared Function DecodeText165() As String
        Return _textEncoding.GetString(_encodedData, &H179E, &H14)
    End Function

    Friend Shared Function DecodeText166() As String
        ' DecodeText323 ends at &H1717, and this range starts on the next byte. Its 40 bytes end
        ' at &H173F.
        Return _textEncoding.GetString(_encodedData, &H1718, &H28)
    End Function

    Friend Shared Function DecodeText167() As String
        Return _textEncoding.GetString(_encodedData, &H159E, &HA)
    End Function

    Friend Shared Function DecodeText168() As String
        ' Last of three back-to-back ranges: DecodeText314, DecodeText267 and this one. Together
        ' they cover bytes 5412 through 5445 (&H1524 through &H1545), 34 bytes in all.
        Return _textEncoding.GetString(_encodedData, &H153E, &H8)
    End Function

    Friend Shared Function DecodeText169() As String
        Return _textEncoding.GetString(_encodedData, &H14D2, &H8)
    End Function

    Friend Shared Function DecodeText170() As String
        Return _textEncoding.GetString(_encodedData, &H143C, &H8)
    End Function

    Friend Shared Function DecodeText171() As String
        Return _textEncoding.GetString(_encodedData, &H13B4, &H8)
    End Function

    Friend Shared Function DecodeText172() As String
        Return _textEncoding.GetString(_encodedData, &H134C, &H4)
    End Function

    ''' <summary>
    ''' Shares &amp;H12A4 with DecodeText186, which reads only the first 4 of these 8 bytes.
    ''' </summary>
    Friend Shared Function DecodeText173() As String
        Return _textEncoding.GetString(_encodedData, &H12A4, &H8)
    End Function

    Friend Shared Function DecodeText174() As String
        Return _textEncoding.GetString(_encodedData, &H1236, &H4)
    End Function

    Friend Shared Function DecodeText175() As String
        ' These 8 bytes end at &H11DD. DecodeText424 starts on the next byte, &H11DE.
        Return _textEncoding.GetString(_encodedData, &H11D6, &H8)
    End Function

    Friend Shared Function DecodeText176() As String
        ' These 8 bytes end at &H1163. DecodeText425 starts on the next byte, &H1164.
        Return _textEncoding.GetString(_encodedData, &H115C, &H8)
    End Function

    Friend Shared Function DecodeText177() As String
        ' These 8 bytes end at &H10D3. DecodeText306 starts on the next byte, &H10D4.
        Return _textEncoding.GetString(_encodedData, &H10CC, &H8)
    End Function

    Friend Shared Function DecodeText178() As String
        Return _textEncoding.GetString(_encodedData, &H1CE, &H2)
    End Function

    Friend Shared Function DecodeText179() As String
        Return _textEncoding.GetString(_encodedData, &H1802, &HE)
    End Function

    Friend Shared Function DecodeText180() As String
        Return _textEncoding.GetString(_encodedData, &H1D94, &H4)
    End Function

    Friend Shared Function DecodeText181() As String
        ' Covers &H44EE through &H4525, 56 bytes.
        Return _textEncoding.GetString(_encodedData, &H44EE, &H38)
    End Function

    Friend Shared Function DecodeText182() As String
        ' Covers &H46C4 through &H46F9. DecodeText219 starts on the next byte, &H46FA.
        Return _textEncoding.GetString(_encodedData, &H46C4, &H36)
    End Function

    Friend Shared Function DecodeText183() As String
        Return _textEncoding.GetString(_encodedData, &H4926, &H3C)
    End Function

    Friend Shared Function DecodeText184() As String
        ' These 20 bytes end at &H2095. DecodeText370 starts on the next byte, &H2096.
        Return _textEncoding.GetString(_encodedData, &H2082, &H14)
    End Function

    Friend Shared Function DecodeText185() As String
        ' These 18 bytes end at &H203F. DecodeText371 starts on the next byte, &H2040.
        Return _textEncoding.GetString(_encodedData, &H202E, &H12)
    End Function

    Friend Shared Function DecodeText186() As String
        Return _textEncoding.GetString(_encodedData, &H12A4, &H4)
    End Function

    Friend Shared Function DecodeText187() As String
        ' Covers &H1FB2 through &H1FEB. DecodeText073 starts at &H1FFA, after this range.
        Return _textEncoding.GetString(_encodedData, &H1FB2, &H3A)
    End Function

    Friend Shared Function DecodeText188() As String
        Return _textEncoding.GetString(_encodedData, &H445A, &H2C)
    End Function

    Friend Shared Function DecodeText189() As String
        Return _textEncoding.GetString(_encodedData, &HB0, &H2)
    End Function

    Friend Shared Function DecodeText190() As String
        Return _textEncoding.GetString(_encodedData, &H90, &H2)
    End Function

    Friend Shared Function DecodeText191() As String
        Return _textEncoding.GetString(_encodedData, &H1E2E, &H30)
    End Function

    Friend Shared Function DecodeText192() As String
        Return _textEncoding.GetString(_encodedData, &H1C2A, &H2E)
    End Function

    Friend Shared Function DecodeText193() As String
        ' DecodeText332 reads &H1B02 plus 10 bytes, which ends at &H1B0B. This range starts on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H1B0C, &H2C)
    End Function

    Friend Shared Function DecodeText194() As String
        Return _textEncoding.GetString(_encodedData, &H19FC, &H2A)
    End Function

    Friend Shared Function DecodeText195() As String
        ' These 48 bytes end at &H3EF1. DecodeText007 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H3EC2, &H30)
    End Function

    Friend Shared Function DecodeText196() As String
        Return _textEncoding.GetString(_encodedData, &H3416, &H10)
    End Function

    Friend Shared Function DecodeText197() As String
        Return _textEncoding.GetString(_encodedData, &H3CFA, &H6)
    End Function

    Friend Shared Function DecodeText198() As String
        Return _textEncoding.GetString(_encodedData, &H3CA0, &H3A)
    End Function

    Friend Shared Function DecodeText199() As String
        Return _textEncoding.GetString(_encodedData, &H2AFC, &H2E)
    End Function

    Friend Shared Function DecodeText200() As String
        Return _textEncoding.GetString(_encodedData, &H2564, &H2A)
    End Function

    Friend Shared Function DecodeText201() As String
        Return _textEncoding.GetString(_encodedData, &H2986, &H3A)
    End Function

    Friend Shared Function DecodeText202() As String
        Return _textEncoding.GetString(_encodedData, &H23EE, &H36)
    End Function

    Friend Shared Function DecodeText203() As String
        ' Covers &H21EA through &H2221, 56 bytes. DecodeText367 starts on the next byte, &H2222.
        Return _textEncoding.GetString(_encodedData, &H21EA, &H38)
    End Function

    Friend Shared Function DecodeText204() As String
        ' These 4 bytes end at &H3D15. DecodeText484 starts on the next byte, &H3D16.
        Return _textEncoding.GetString(_encodedData, &H3D12, &H4)
    End Function

    ''' <summary>
    ''' Shares &amp;H2EB8 with DecodeText217. Its 42 bytes are the first 42 of that method's 50.
    ''' </summary>
    Friend Shared Function DecodeText205() As String
        Return _textEncoding.GetString(_encodedData, &H2EB8, &H2A)
    End Function

    Friend Shared Function DecodeText206() As String
        Return _textEncoding.GetString(_encodedData, &H27A2, &H38)
    End Function

    Friend Shared Function DecodeText207() As String
        Return _textEncoding.GetString(_encodedData, &H2BE8, &HC)
    End Function

    Friend Shared Function DecodeText208() As String
        Return _textEncoding.GetString(_encodedData, &H32, &H2)
    End Function

    Friend Shared Function DecodeText209() As String
        Return _textEncoding.GetString(_encodedData, &H9DE, &H4)
    End Function

    Friend Shared Function DecodeText210() As String
        Return _textEncoding.GetString(_encodedData, &H2B7C, &H8)
    End Function

    Friend Shared Function DecodeText211() As String
        Return _textEncoding.GetString(_encodedData, &H2D44, &HC)
    End Function

    Friend Shared Function DecodeText212() As String
        Return _textEncoding.GetString(_encodedData, &H2CF6, &H14)
    End Function

    Friend Shared Function DecodeText213() As String
        Return _textEncoding.GetString(_encodedData, &H1406, &H4)
    End Function

    Friend Shared Function DecodeText214() As String
        Return _textEncoding.GetString(_encodedData, &H2C7A, &H14)
    End Function

    Friend Shared Function DecodeText215() As String
        Return _textEncoding.GetString(_encodedData, &H337E, &H2E)
    End Function

    Friend Shared Function DecodeText216() As String
        Return _textEncoding.GetString(_encodedData, &H306A, &H34)
    End Function

    Friend Shared Function DecodeText217() As String
        Return _textEncoding.GetString(_encodedData, &H2EB8, &H32)
    End Function

    Friend Shared Function DecodeText218() As String
        Return _textEncoding.GetString(_encodedData, &H4804, &H10)
    End Function

    Friend Shared Function DecodeText219() As String
        Return _textEncoding.GetString(_encodedData, &H46FA, &H10)
    End Function

    Friend Shared Function DecodeText220() As String
        Return _textEncoding.GetString(_encodedData, &H3ACA, &H2E)
    End Function

    Friend Shared Function DecodeText221() As String
        Return _textEncoding.GetString(_encodedData, &H3964, &H2A)
    End Function

    Friend Shared Function DecodeText222() As String
        Return _textEncoding.GetString(_encodedData, &H381E, &H3A)
    End Function

    Friend Shared Function DecodeText223() As String
        Return _textEncoding.GetString(_encodedData, &H365A, &H38)
    End Function

    Friend Shared Function DecodeText224() As String
        Return _textEncoding.GetString(_encodedData, &H464C, &H2E)
    End Function

    Friend Shared Function DecodeText225() As String
        Return _textEncoding.GetString(_encodedData, &H42D2, &H2A)
    End Function

    Friend Shared Function DecodeText226() As String
        Return _textEncoding.GetString(_encodedData, &H416A, &H2E)
    End Function

    Friend Shared Function DecodeText227() As String
        Return _textEncoding.GetString(_encodedData, &H3FFE, &H28)
    End Function

    Friend Shared Function DecodeText228() As String
        Return _textEncoding.GetString(_encodedData, &H476E, &H10)
    End Function

    ''' <summary>
    ''' Same start as DecodeText231. These 20 bytes are the first 20 of its 24.
    ''' </summary>
    Friend Shared Function DecodeText229() As String
        Return _textEncoding.GetString(_encodedData, &H4AC6, &H14)
    End Function

    Friend Shared Function DecodeText230() As String
        Return _textEncoding.GetString(_encodedData, &H4DEA, &HC)
    End Function

    Friend Shared Function DecodeText231() As String
        Return _textEncoding.GetString(_encodedData, &H4AC6, &H18)
    End Function

    ''' <summary>
    ''' DecodeText183's range, &amp;H4926 plus 60 bytes, ends at &amp;H4961, so this starts on the
    ''' very next byte. DecodeText233 shares this start and reads 4 more bytes.
    ''' </summary>
    Friend Shared Function DecodeText232() As String
        Return _textEncoding.GetString(_encodedData, &H4962, &H12)
    End Function

    Friend Shared Function DecodeText233() As String
        Return _textEncoding.GetString(_encodedData, &H4962, &H16)
    End Function

    ''' <summary>
    ''' Same start as DecodeText235. These 18 bytes are the first 18 of its 22.
    ''' </summary>
    Friend Shared Function DecodeText234() As String
        Return _textEncoding.GetString(_encodedData, &H4C4A, &H12)
    End Function

    Friend Shared Function DecodeText235() As String
        Return _textEncoding.GetString(_encodedData, &H4C4A, &H16)
    End Function

    ''' <summary>
    ''' Same start as DecodeText237. These 18 bytes are the first 18 of its 22.
    ''' </summary>
    Friend Shared Function DecodeText236() As String
        Return _textEncoding.GetString(_encodedData, &H4D80, &H12)
    End Function

    Friend Shared Function DecodeText237() As String
        Return _textEncoding.GetString(_encodedData, &H4D80, &H16)
    End Function

    Friend Shared Function DecodeText238() As String
        Return _textEncoding.GetString(_encodedData, &H56EC, &H12)
    End Function

    Friend Shared Function DecodeText239() As String
        Return _textEncoding.GetString(_encodedData, &H188E, &H10)
    End Function

    Friend Shared Function DecodeText240() As String
        ' Covers &H4F38 through &H4F51. DecodeText027 starts at &H4F6C.
        Return _textEncoding.GetString(_encodedData, &H4F38, &H1A)
    End Function

    Friend Shared Function DecodeText241() As String
        Return _textEncoding.GetString(_encodedData, &H3254, &H28)
    End Function

    Friend Shared Function DecodeText242() As String
        ' Covers &H5332 through &H5353. DecodeText256 starts at &H5364.
        Return _textEncoding.GetString(_encodedData, &H5332, &H22)
    End Function

    Friend Shared Function DecodeText243() As String
        ' These 44 bytes end at &H5291. DecodeText451 starts on the next byte, &H5292 (byte
        ' 21138).
        Return _textEncoding.GetString(_encodedData, &H5266, &H2C)
    End Function

    Friend Shared Function DecodeText244() As String
        Return _textEncoding.GetString(_encodedData, &H50DE, &H2E)
    End Function

    Friend Shared Function DecodeText245() As String
        ' DecodeText258 ends at &H55FF, and these 4 bytes run from &H5600 through &H5603. Together
        ' with DecodeText436 they form a 96-byte run from &H55A4.
        Return _textEncoding.GetString(_encodedData, &H5600, &H4)
    End Function

    Friend Shared Function DecodeText246() As String
        Return _textEncoding.GetString(_encodedData, &H4CC, &H6)
    End Function

    Friend Shared Function DecodeText247() As String
        Return _textEncoding.GetString(_encodedData, &H4FDA, &H1C)
    End Function

    Friend Shared Function DecodeText248() As String
        Return _textEncoding.GetString(_encodedData, &H5A56, &H16)
    End Function

    Friend Shared Function DecodeText249() As String
        Return _textEncoding.GetString(_encodedData, &H598C, &H10)
    End Function

    Friend Shared Function DecodeText250() As String
        Return _textEncoding.GetString(_encodedData, &H5888, &H14)
    End Function

    Friend Shared Function DecodeText251() As String
        ' Covers &HB38 through &HB3F. DecodeText433 starts at &HB40 and DecodeText428 at &HB58, so
        ' bytes 2872 through 2921 hold three contiguous texts.
        Return _textEncoding.GetString(_encodedData, &HB38, &H8)
    End Function

    Friend Shared Function DecodeText252() As String
        Return _textEncoding.GetString(_encodedData, &H57BC, &H10)
    End Function

    Friend Shared Function DecodeText253() As String
        Return _textEncoding.GetString(_encodedData, &H20FC, &H6)
    End Function

    Friend Shared Function DecodeText254() As String
        Return _textEncoding.GetString(_encodedData, &H56D2, &H10)
    End Function

    Friend Shared Function DecodeText255() As String
        Return _textEncoding.GetString(_encodedData, &H5642, &H6)
    End Function

    Friend Shared Function DecodeText256() As String
        Return _textEncoding.GetString(_encodedData, &H5364, &H4)
    End Function

    Friend Shared Function DecodeText257() As String
        ' DecodeText395 reads &H11E plus 24 bytes, which ends at &H135. This range starts on the
        ' next byte, so bytes 274 through 325 (&H112 through &H145) hold three back-to-back texts.
        Return _textEncoding.GetString(_encodedData, &H136, &H10)
    End Function

    Friend Shared Function DecodeText258() As String
        ' These 32 bytes end at &H55FF. DecodeText245 starts on the next byte, &H5600.
        Return _textEncoding.GetString(_encodedData, &H55E0, &H20)
    End Function

    Friend Shared Function DecodeText259() As String
        Return _textEncoding.GetString(_encodedData, &H544C, &H1A)
    End Function

    Friend Shared Function DecodeText260() As String
        Return _textEncoding.GetString(_encodedData, &H5AE6, &H1A)
    End Function

    Friend Shared Function DecodeText261() As String
        Return _textEncoding.GetString(_encodedData, &H62CC, &H10)
    End Function

    Friend Shared Function DecodeText262() As String
        Return _textEncoding.GetString(_encodedData, &H6212, &H2C)
    End Function

    Friend Shared Function DecodeText263() As String
        ' Covers &H60CE through &H60F3. DecodeText129 ends at &H60C9.
        Return _textEncoding.GetString(_encodedData, &H60CE, &H26)
    End Function

    Friend Shared Function DecodeText264() As String
        Return _textEncoding.GetString(_encodedData, &H5FF8, &H8)
    End Function

    Friend Shared Function DecodeText265() As String
        ' These 34 bytes end at &H6ACF, and DecodeText110 starts at &H6AD0.
        Return _textEncoding.GetString(_encodedData, &H6AAE, &H22)
    End Function

    Friend Shared Function DecodeText266() As String
        Return _textEncoding.GetString(_encodedData, &H5E78, &H1C)
    End Function

    Friend Shared Function DecodeText267() As String
        Return _textEncoding.GetString(_encodedData, &H152A, &H14)
    End Function

    Friend Shared Function DecodeText268() As String
        Return _textEncoding.GetString(_encodedData, &H5D1A, &H12)
    End Function

    Friend Shared Function DecodeText269() As String
        ' Covers &H5BDC through &H5BF9, 30 bytes.
        Return _textEncoding.GetString(_encodedData, &H5BDC, &H1E)
    End Function

    Friend Shared Function DecodeText270() As String
        Return _textEncoding.GetString(_encodedData, &H632A, &H18)
    End Function

    Friend Shared Function DecodeText271() As String
        Return _textEncoding.GetString(_encodedData, &H9E2, &H26)
    End Function

    Friend Shared Function DecodeText272() As String
        Return _textEncoding.GetString(_encodedData, &H6658, &H1C)
    End Function

    Friend Shared Function DecodeText273() As String
        Return _textEncoding.GetString(_encodedData, &H16AC, &H1C)
    End Function

    Friend Shared Function DecodeText274() As String
        Return _textEncoding.GetString(_encodedData, &H656A, &H3A)
    End Function

    Friend Shared Function DecodeText275() As String
        Return _textEncoding.GetString(_encodedData, &H70F2, &H2C)
    End Function

    Friend Shared Function DecodeText276() As String
        Return _textEncoding.GetString(_encodedData, &H6F76, &H3E)
    End Function

    Friend Shared Function DecodeText277() As String
        Return _textEncoding.GetString(_encodedData, &H6DC8, &HE)
    End Function

    Friend Shared Function DecodeText278() As String
        Return _textEncoding.GetString(_encodedData, &H6D52, &H28)
    End Function

    Friend Shared Function DecodeText279() As String
        Return _textEncoding.GetString(_encodedData, &H6C68, &H28)
    End Function

    Friend Shared Function DecodeText280() As String
        Return _textEncoding.GetString(_encodedData, &H6B26, &H32)
    End Function

    Friend Shared Function DecodeText281() As String
        Return _textEncoding.GetString(_encodedData, &H69EC, &H2A)
    End Function

    ''' <summary>
    ''' Covers &amp;H6844 through &amp;H68A1, 94 bytes. DecodeText417 starts on the next byte,
    ''' &amp;H68A2.
    ''' </summary>
    Friend Shared Function DecodeText282() As String
        Return _textEncoding.GetString(_encodedData, &H6844, &H5E)
    End Function

    Friend Shared Function DecodeText283() As String
        ' These 18 bytes end at &HBE5. DecodeText352 starts on the next byte, &HBE6.
        Return _textEncoding.GetString(_encodedData, &HBD4, &H12)
    End Function

    Friend Shared Function DecodeText284() As String
        Return _textEncoding.GetString(_encodedData, &H73CC, &HE)
    End Function

    Friend Shared Function DecodeText285() As String
        Return _textEncoding.GetString(_encodedData, &H22A, &H2)
    End Function

    Friend Shared Function DecodeText286() As String
        ' These 14 bytes end at &H35F1. DecodeText449 starts on the next byte, &H35F2.
        Return _textEncoding.GetString(_encodedData, &H35E4, &HE)
    End Function

    Friend Shared Function DecodeText287() As String
        ' These 16 bytes end at &H72EB. DecodeText091 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H72DC, &H10)
    End Function

    Friend Shared Function DecodeText288() As String
        Return _textEncoding.GetString(_encodedData, &H724A, &HA)
    End Function

    Friend Shared Function DecodeText289() As String
        Return _textEncoding.GetString(_encodedData, &H769E, &H8)
    End Function

    Friend Shared Function DecodeText290() As String
        ' These 16 bytes end at &H7245. DecodeText103 starts on the next byte, &H7246.
        Return _textEncoding.GetString(_encodedData, &H7236, &H10)
    End Function

    Friend Shared Function DecodeText291() As String
        Return _textEncoding.GetString(_encodedData, &H71CC, &H18)
    End Function

    ''' <summary>
    ''' Covers &amp;H3EC through &amp;H43D, 82 bytes. It begins on the byte after DecodeText148's
    ''' range ends at &amp;H3EB.
    ''' </summary>
    Friend Shared Function DecodeText292() As String
        Return _textEncoding.GetString(_encodedData, &H3EC, &H52)
    End Function

    Friend Shared Function DecodeText293() As String
        Return _textEncoding.GetString(_encodedData, &H16A, &H26)
    End Function

    ''' <summary>
    ''' No range ends further into the array than this one. &amp;H774A plus &amp;H1C is &amp;H7766,
    ''' so the array must hold at least 30566 bytes or this call throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function DecodeText294() As String
        Return _textEncoding.GetString(_encodedData, &H774A, &H1C)
    End Function

    Friend Shared Function DecodeText295() As String
        ' DecodeText446 reads &H2D54 plus &H2A, which ends at &H2D7D. These 4 bytes start on the
        ' next byte.
        Return _textEncoding.GetString(_encodedData, &H2D7E, &H4)
    End Function

    Friend Shared Function DecodeText296() As String
        ' Covers &H7624 through &H7647. DecodeText398 starts on the next byte, &H7648.
        Return _textEncoding.GetString(_encodedData, &H7624, &H24)
    End Function

    Friend Shared Function DecodeText297() As String
        Return _textEncoding.GetString(_encodedData, &H6932, &H8)
    End Function

    Friend Shared Function DecodeText298() As String
        Return _textEncoding.GetString(_encodedData, &H1644, &H8)
    End Function

    Friend Shared Function DecodeText299() As String
        Return _textEncoding.GetString(_encodedData, &HF02, &H1A)
    End Function

    ''' <summary>
    ''' The longest range here, 120 bytes. &amp;HDD8 is byte 3544, so it reads bytes 3544 through
    ''' 3663 (&amp;HE4F). DecodeText084 ends on the byte just before it, &amp;HDD7.
    ''' </summary>
    Friend Shared Function DecodeText300() As String
        Return _textEncoding.GetString(_encodedData, &HDD8, &H78)
    End Function

    ''' <summary>
    ''' Covers &amp;H9C6 through &amp;HA37, 114 bytes. That span includes the ranges of
    ''' DecodeText089 (&amp;H9C6, 4 bytes), DecodeText209 (&amp;H9DE, 4 bytes) and DecodeText271
    ''' (&amp;H9E2, 38 bytes). DecodeText149 starts on the next byte, &amp;HA38.
    ''' </summary>
    Friend Shared Function DecodeText301() As String
        Return _textEncoding.GetString(_encodedData, &H9C6, &H72)
    End Function

    Friend Shared Function DecodeText302() As String
        ' &H48 is 72 bytes, covering &H62E through &H675. DecodeText151 starts at &H67C.
        Return _textEncoding.GetString(_encodedData, &H62E, &H48)
    End Function

    Friend Shared Function DecodeText303() As String
        ' These 2 bytes lie inside DecodeText145's range, which ends at &H5ED as this one does.
        Return _textEncoding.GetString(_encodedData, &H5EC, &H2)
    End Function

    Friend Shared Function DecodeText304() As String
        ' These 12 bytes end at &H1085. DecodeText153 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H107A, &HC)
    End Function

    ''' <summary>
    ''' Covers &amp;H1008 through &amp;H1011, which includes the 2 bytes at &amp;H100A read by
    ''' DecodeText144.
    ''' </summary>
    Friend Shared Function DecodeText305() As String
        Return _textEncoding.GetString(_encodedData, &H1008, &HA)
    End Function

    Friend Shared Function DecodeText306() As String
        Return _textEncoding.GetString(_encodedData, &H10D4, &HC)
    End Function

    Friend Shared Function DecodeText307() As String
        Return _textEncoding.GetString(_encodedData, &H38FE, &HC)
    End Function

    Friend Shared Function DecodeText308() As String
        Return _textEncoding.GetString(_encodedData, &H2848, &HE)
    End Function

    Friend Shared Function DecodeText309() As String
        Return _textEncoding.GetString(_encodedData, &H3800, &HC)
    End Function

    Friend Shared Function DecodeText310() As String
        ' These 12 bytes end at &H379B. DecodeText380 starts on the next byte, &H379C.
        Return _textEncoding.GetString(_encodedData, &H3790, &HC)
    End Function

    Friend Shared Function DecodeText311() As String
        Return _textEncoding.GetString(_encodedData, &H11A2, &HC)
    End Function

    Friend Shared Function DecodeText312() As String
        Return _textEncoding.GetString(_encodedData, &H1142, &HA)
    End Function

    ''' <summary>
    ''' Covers &amp;H145E through &amp;H14BB, 94 bytes. It ends one byte before DecodeText045 starts
    ''' at &amp;H14BC.
    ''' </summary>
    Friend Shared Function DecodeText313() As String
        Return _textEncoding.GetString(_encodedData, &H145E, &H5E)
    End Function

    Friend Shared Function DecodeText314() As String
        ' First of three back-to-back ranges from &H1524. DecodeText267 starts at &H152A, right
        ' after these 6 bytes.
        Return _textEncoding.GetString(_encodedData, &H1524, &H6)
    End Function

    Friend Shared Function DecodeText315() As String
        Return _textEncoding.GetString(_encodedData, &HD24, &HA)
    End Function

    Friend Shared Function DecodeText316() As String
        ' These 4 bytes end at &H14FF. DecodeText044 starts on the next byte, &H1500.
        Return _textEncoding.GetString(_encodedData, &H14FC, &H4)
    End Function

    Friend Shared Function DecodeText317() As String
        Return _textEncoding.GetString(_encodedData, &H1786, &HA)
    End Function

    Friend Shared Function DecodeText318() As String
        Return _textEncoding.GetString(_encodedData, &H3016, &H4)
    End Function

    ''' <summary>
    ''' Same start as DecodeText317 (&amp;H1786). These 8 bytes are the first 8 of its 10.
    ''' </summary>
    Friend Shared Function DecodeText319() As String
        Return _textEncoding.GetString(_encodedData, &H1786, &H8)
    End Function

    Friend Shared Function DecodeText320() As String
        Return _textEncoding.GetString(_encodedData, &H14C2, &H4)
    End Function

    Friend Shared Function DecodeText321() As String
        Return _textEncoding.GetString(_encodedData, &H16E2, &H6)
    End Function

    Friend Shared Function DecodeText322() As String
        Return _textEncoding.GetString(_encodedData, &H80, &H2)
    End Function

    Friend Shared Function DecodeText323() As String
        ' These 6 bytes end at &H1717. DecodeText166 starts on the next byte, &H1718.
        Return _textEncoding.GetString(_encodedData, &H1712, &H6)
    End Function

    Friend Shared Function DecodeText324() As String
        Return _textEncoding.GetString(_encodedData, &H52, &H2)
    End Function

    Friend Shared Function DecodeText325() As String
        Return _textEncoding.GetString(_encodedData, &HA82, &H2)
    End Function

    Friend Shared Function DecodeText326() As String
        Return _textEncoding.GetString(_encodedData, &H5A, &H2)
    End Function

    Friend Shared Function DecodeText327() As String
        ' Reads &H58 and &H59. DecodeText326 reads the next two bytes, &H5A and &H5B.
        Return _textEncoding.GetString(_encodedData, &H58, &H2)
    End Function

    Friend Shared Function DecodeText328() As String
        ' Reads &H503E and &H503F. DecodeText455 starts on the next byte, &H5040.
        Return _textEncoding.GetString(_encodedData, &H503E, &H2)
    End Function

    Friend Shared Function DecodeText329() As String
        Return _textEncoding.GetString(_encodedData, &H1C0A, &HA)
    End Function

    Friend Shared Function DecodeText330() As String
        Return _textEncoding.GetString(_encodedData, &H1BB2, &HC)
    End Function

    ''' <summary>
    ''' Covers &amp;H3C4 through &amp;H3CD. That span includes the 2-byte ranges of DecodeText349 at
    ''' &amp;H3CA and DecodeText345 at &amp;H3CC.
    ''' </summary>
    Friend Shared Function DecodeText331() As String
        Return _textEncoding.GetString(_encodedData, &H3C4, &HA)
    End Function

    Friend Shared Function DecodeText332() As String
        ' These 10 bytes end at &H1B0B. DecodeText193 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H1B02, &HA)
    End Function

    Friend Shared Function DecodeText333() As String
        Return _textEncoding.GetString(_encodedData, &H1AC2, &HC)
    End Function

    Friend Shared Function DecodeText334() As String
        Return _textEncoding.GetString(_encodedData, &H1A34, &HC)
    End Function

    Friend Shared Function DecodeText335() As String
        Return _textEncoding.GetString(_encodedData, &H19BE, &HC)
    End Function

    Friend Shared Function DecodeText336() As String
        Return _textEncoding.GetString(_encodedData, &H195E, &HA)
    End Function

    Friend Shared Function DecodeText337() As String
        Return _textEncoding.GetString(_encodedData, &H1874, &HC)
    End Function

    Friend Shared Function DecodeText338() As String
        Return _textEncoding.GetString(_encodedData, &H17E6, &HA)
    End Function

    Friend Shared Function DecodeText339() As String
        Return _textEncoding.GetString(_encodedData, &H1654, &HA)
    End Function

    Friend Shared Function DecodeText340() As String
        ' These 8 bytes end at &H15D5. DecodeText042 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H15CE, &H8)
    End Function

    Friend Shared Function DecodeText341() As String
        Return _textEncoding.GetString(_encodedData, &H158E, &H8)
    End Function

    Friend Shared Function DecodeText342() As String
        ' These 8 bytes end at &H157B. DecodeText043 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H1574, &H8)
    End Function

    Friend Shared Function DecodeText343() As String
        Return _textEncoding.GetString(_encodedData, &HC4, &H2)
    End Function

    Friend Shared Function DecodeText344() As String
        Return _textEncoding.GetString(_encodedData, &H11C, &H2)
    End Function

    Friend Shared Function DecodeText345() As String
        Return _textEncoding.GetString(_encodedData, &H3CC, &H2)
    End Function

    Friend Shared Function DecodeText346() As String
        Return _textEncoding.GetString(_encodedData, &H78A, &H2)
    End Function

    Friend Shared Function DecodeText347() As String
        Return _textEncoding.GetString(_encodedData, &HAF2, &H2)
    End Function

    Friend Shared Function DecodeText348() As String
        Return _textEncoding.GetString(_encodedData, &HC8A, &H2)
    End Function

    Friend Shared Function DecodeText349() As String
        Return _textEncoding.GetString(_encodedData, &H3CA, &H2)
    End Function

    Friend Shared Function DecodeText350() As String
        Return _textEncoding.GetString(_encodedData, &HAC, &H2)
    End Function

    Friend Shared Function DecodeText351() As String
        Return _textEncoding.GetString(_encodedData, &HDB0, &H6)
    End Function

    Friend Shared Function DecodeText352() As String
        Return _textEncoding.GetString(_encodedData, &HBE6, &H6)
    End Function

    Friend Shared Function DecodeText353() As String
        Return _textEncoding.GetString(_encodedData, &H8C4, &H6)
    End Function

    Friend Shared Function DecodeText354() As String
        Return _textEncoding.GetString(_encodedData, &H6B8, &H6)
    End Function

    Friend Shared Function DecodeText355() As String
        Return _textEncoding.GetString(_encodedData, &H3758, &H8)
    End Function

    Friend Shared Function DecodeText356() As String
        Return _textEncoding.GetString(_encodedData, &H5F32, &H8)
    End Function

    Friend Shared Function DecodeText357() As String
        ' Covers &H1FA through &H201. DecodeText394 starts at &H208, six bytes later.
        Return _textEncoding.GetString(_encodedData, &H1FA, &H8)
    End Function

    Friend Shared Function DecodeText358() As String
        Return _textEncoding.GetString(_encodedData, &H17D4, &H8)
    End Function

    Friend Shared Function DecodeText359() As String
        Return _textEncoding.GetString(_encodedData, &H260A, &HA)
    End Function

    ''' <summary>
    ''' Same start as DecodeText372 (&amp;H2016). These 10 bytes are the first 10 of its 14.
    ''' </summary>
    Friend Shared Function DecodeText360() As String
        Return _textEncoding.GetString(_encodedData, &H2016, &HA)
    End Function

    ''' <summary>
    ''' Same start as DecodeText373 (&amp;H1F7A). These 10 bytes are the first 10 of its 14.
    ''' </summary>
    Friend Shared Function DecodeText361() As String
        Return _textEncoding.GetString(_encodedData, &H1F7A, &HA)
    End Function

    Friend Shared Function DecodeText362() As String
        Return _textEncoding.GetString(_encodedData, &H76E6, &HC)
    End Function

    ''' <summary>
    ''' Same start as DecodeText374 (&amp;H1F34). These 10 bytes are the first 10 of its 14.
    ''' </summary>
    Friend Shared Function DecodeText363() As String
        Return _textEncoding.GetString(_encodedData, &H1F34, &HA)
    End Function

    ''' <summary>
    ''' Same start as DecodeText375 (&amp;H1EC0). These 10 bytes are the first 10 of its 14.
    ''' </summary>
    Friend Shared Function DecodeText364() As String
        Return _textEncoding.GetString(_encodedData, &H1EC0, &HA)
    End Function

    Friend Shared Function DecodeText365() As String
        ' Covers &H23B6 through &H23C1. DecodeText202 starts at &H23EE.
        Return _textEncoding.GetString(_encodedData, &H23B6, &HC)
    End Function

    Friend Shared Function DecodeText366() As String
        Return _textEncoding.GetString(_encodedData, &H234C, &H12)
    End Function

    Friend Shared Function DecodeText367() As String
        ' DecodeText203 ends at &H2221, and this range starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H2222, &H10)
    End Function

    Friend Shared Function DecodeText368() As String
        Return _textEncoding.GetString(_encodedData, &H21D0, &H12)
    End Function

    Friend Shared Function DecodeText369() As String
        Return _textEncoding.GetString(_encodedData, &H2E46, &H10)
    End Function

    Friend Shared Function DecodeText370() As String
        Return _textEncoding.GetString(_encodedData, &H2096, &H12)
    End Function

    Friend Shared Function DecodeText371() As String
        Return _textEncoding.GetString(_encodedData, &H2040, &H10)
    End Function

    Friend Shared Function DecodeText372() As String
        ' These 14 bytes end at &H2023, two bytes past the end of DecodeText360. They start on the
        ' byte after DecodeText073 ends.
        Return _textEncoding.GetString(_encodedData, &H2016, &HE)
    End Function

    Friend Shared Function DecodeText373() As String
        Return _textEncoding.GetString(_encodedData, &H1F7A, &HE)
    End Function

    Friend Shared Function DecodeText374() As String
        Return _textEncoding.GetString(_encodedData, &H1F34, &HE)
    End Function

    Friend Shared Function DecodeText375() As String
        Return _textEncoding.GetString(_encodedData, &H1EC0, &HE)
    End Function

    Friend Shared Function DecodeText376() As String
        Return _textEncoding.GetString(_encodedData, &H39C8, &HE)
    End Function

    Friend Shared Function DecodeText377() As String
        Return _textEncoding.GetString(_encodedData, &HCA, &HA)
    End Function

    Friend Shared Function DecodeText378() As String
        Return _textEncoding.GetString(_encodedData, &H704, &HE)
    End Function

    Friend Shared Function DecodeText379() As String
        Return _textEncoding.GetString(_encodedData, &H1C9C, &HC)
    End Function

    Friend Shared Function DecodeText380() As String
        Return _textEncoding.GetString(_encodedData, &H379C, &HC)
    End Function

    Friend Shared Function DecodeText381() As String
        Return _textEncoding.GetString(_encodedData, &HAC0, &H10)
    End Function

    Friend Shared Function DecodeText382() As String
        Return _textEncoding.GetString(_encodedData, &H4A00, &H12)
    End Function

    Friend Shared Function DecodeText383() As String
        Return _textEncoding.GetString(_encodedData, &H1360, &HC)
    End Function

    Friend Shared Function DecodeText384() As String
        ' These 16 bytes end at &H133F. DecodeText048 starts on the next byte, &H1340.
        Return _textEncoding.GetString(_encodedData, &H1330, &H10)
    End Function

    Friend Shared Function DecodeText385() As String
        Return _textEncoding.GetString(_encodedData, &H926, &H18)
    End Function

    Friend Shared Function DecodeText386() As String
        ' These 24 bytes end at &H84F. DecodeText404 starts on the next byte, &H850.
        Return _textEncoding.GetString(_encodedData, &H838, &H18)
    End Function

    Friend Shared Function DecodeText387() As String
        ' These 26 bytes end at &H789. DecodeText346 reads the next two bytes, &H78A and &H78B.
        Return _textEncoding.GetString(_encodedData, &H770, &H1A)
    End Function

    Friend Shared Function DecodeText388() As String
        Return _textEncoding.GetString(_encodedData, &H6C8, &H18)
    End Function

    Friend Shared Function DecodeText389() As String
        Return _textEncoding.GetString(_encodedData, &H5F2, &H18)
    End Function

    Friend Shared Function DecodeText390() As String
        Return _textEncoding.GetString(_encodedData, &H550, &H1A)
    End Function

    Friend Shared Function DecodeText391() As String
        Return _textEncoding.GetString(_encodedData, &H480, &H18)
    End Function

    Friend Shared Function DecodeText392() As String
        ' Between DecodeText104, which ends at &H30B, and DecodeText133, which starts at &H324.
        ' All three ranges touch.
        Return _textEncoding.GetString(_encodedData, &H30C, &H18)
    End Function

    Friend Shared Function DecodeText393() As String
        Return _textEncoding.GetString(_encodedData, &H3BE2, &H1A)
    End Function

    Friend Shared Function DecodeText394() As String
        ' Covers &H208 through &H21F. DecodeText357 ends at &H201.
        Return _textEncoding.GetString(_encodedData, &H208, &H18)
    End Function

    Friend Shared Function DecodeText395() As String
        ' Starts right after DecodeText066 ends at &H11D. DecodeText257 starts right after this
        ' range ends at &H135.
        Return _textEncoding.GetString(_encodedData, &H11E, &H18)
    End Function

    ''' <summary>
    ''' Covers &amp;H80 through &amp;H99, 26 bytes. That span includes the 2 bytes DecodeText322
    ''' reads at the same start and the 2 bytes DecodeText190 reads at &amp;H90.
    ''' </summary>
    Friend Shared Function DecodeText396() As String
        Return _textEncoding.GetString(_encodedData, &H80, &H1A)
    End Function

    Friend Shared Function DecodeText397() As String
        Return _textEncoding.GetString(_encodedData, &H7700, &H18)
    End Function

    Friend Shared Function DecodeText398() As String
        Return _textEncoding.GetString(_encodedData, &H7648, &H18)
    End Function

    Friend Shared Function DecodeText399() As String
        Return _textEncoding.GetString(_encodedData, &H74D6, &H1A)
    End Function

    Friend Shared Function DecodeText400() As String
        Return _textEncoding.GetString(_encodedData, &H7446, &H18)
    End Function

    Friend Shared Function DecodeText401() As String
        Return _textEncoding.GetString(_encodedData, &H73E6, &H18)
    End Function

    Friend Shared Function DecodeText402() As String
        Return _textEncoding.GetString(_encodedData, &H735E, &H1A)
    End Function

    Friend Shared Function DecodeText403() As String
        Return _textEncoding.GetString(_encodedData, &H72C0, &H18)
    End Function

    Friend Shared Function DecodeText404() As String
        Return _textEncoding.GetString(_encodedData, &H850, &H18)
    End Function

    Friend Shared Function DecodeText405() As String
        ' These 26 bytes end at &H7189. DecodeText012 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H7170, &H1A)
    End Function

    Friend Shared Function DecodeText406() As String
        ' These 24 bytes end at &H7085. DecodeText097 starts on the next byte, &H7086.
        Return _textEncoding.GetString(_encodedData, &H706E, &H18)
    End Function

    Friend Shared Function DecodeText407() As String
        Return _textEncoding.GetString(_encodedData, &H6FD0, &H18)
    End Function

    Friend Shared Function DecodeText408() As String
        Return _textEncoding.GetString(_encodedData, &H6F1C, &H1A)
    End Function

    Friend Shared Function DecodeText409() As String
        Return _textEncoding.GetString(_encodedData, &H6E70, &H18)
    End Function

    Friend Shared Function DecodeText410() As String
        Return _textEncoding.GetString(_encodedData, &H6D98, &H18)
    End Function

    Friend Shared Function DecodeText411() As String
        Return _textEncoding.GetString(_encodedData, &H6D00, &H1A)
    End Function

    Friend Shared Function DecodeText412() As String
        Return _textEncoding.GetString(_encodedData, &H6C4E, &H18)
    End Function

    Friend Shared Function DecodeText413() As String
        Return _textEncoding.GetString(_encodedData, &H274, &H18)
    End Function

    Friend Shared Function DecodeText414() As String
        ' These 26 bytes end at &H6B05. DecodeText109 starts on the next byte, &H6B06.
        Return _textEncoding.GetString(_encodedData, &H6AEC, &H1A)
    End Function

    Friend Shared Function DecodeText415() As String
        Return _textEncoding.GetString(_encodedData, &H6A4E, &H18)
    End Function

    Friend Shared Function DecodeText416() As String
        ' These 24 bytes end at &H6977. DecodeText112 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H6960, &H18)
    End Function

    Friend Shared Function DecodeText417() As String
        Return _textEncoding.GetString(_encodedData, &H68A2, &H1A)
    End Function

    Friend Shared Function DecodeText418() As String
        Return _textEncoding.GetString(_encodedData, &H67C2, &H18)
    End Function

    Friend Shared Function DecodeText419() As String
        Return _textEncoding.GetString(_encodedData, &H673C, &H18)
    End Function

    Friend Shared Function DecodeText420() As String
        Return _textEncoding.GetString(_encodedData, &H6694, &H1A)
    End Function

    Friend Shared Function DecodeText421() As String
        Return _textEncoding.GetString(_encodedData, &HC24, &H12)
    End Function

    Friend Shared Function DecodeText422() As String
        Return _textEncoding.GetString(_encodedData, &H13CE, &HE)
    End Function

    Friend Shared Function DecodeText423() As String
        ' These 16 bytes end at &H127B. DecodeText049 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H126C, &H10)
    End Function

    Friend Shared Function DecodeText424() As String
        Return _textEncoding.GetString(_encodedData, &H11DE, &H10)
    End Function

    Friend Shared Function DecodeText425() As String
        Return _textEncoding.GetString(_encodedData, &H1164, &H12)
    End Function

    Friend Shared Function DecodeText426() As String
        ' These 16 bytes end at &H6B85. DecodeText108 starts on the next byte.
        Return _textEncoding.GetString(_encodedData, &H6B76, &H10)
    End Function

    Friend Shared Function DecodeText427() As String
        Return _textEncoding.GetString(_encodedData, &H102E, &H10)
    End Function

    Friend Shared Function DecodeText428() As String
        Return _textEncoding.GetString(_encodedData, &HB58, &H12)
    End Function

    Friend Shared Function DecodeText429() As String
        Return _textEncoding.GetString(_encodedData, &HEBA, &H18)
    End Function

    Friend Shared Function DecodeText430() As String
        Return _textEncoding.GetString(_encodedData, &HD96, &H16)
    End Function

    Friend Shared Function DecodeText431() As String
        Return _textEncoding.GetString(_encodedData, &HCFC, &H18)
    End Function

    Friend Shared Function DecodeText432() As String
        Return _textEncoding.GetString(_encodedData, &HC4E, &H16)
    End Function

    Friend Shared Function DecodeText433() As String
        ' Middle of three back-to-back ranges from &HB38 to &HB69, between DecodeText251 and
        ' DecodeText428.
        Return _textEncoding.GetString(_encodedData, &HB40, &H18)
    End Function

    Friend Shared Function DecodeText434() As String
        Return _textEncoding.GetString(_encodedData, &HA92, &H16)
    End Function

    Friend Shared Function DecodeText435() As String
        ' These 30 bytes end at &H2C79. DecodeText214 starts on the next byte, &H2C7A.
        Return _textEncoding.GetString(_encodedData, &H2C5C, &H1E)
    End Function

    Friend Shared Function DecodeText436() As String
        Return _textEncoding.GetString(_encodedData, &H55A4, &H3C)
    End Function

    Friend Shared Function DecodeText437() As String
        ' These 26 bytes end at &H29FF. DecodeText476 starts on the next byte, &H2A00.
        Return _textEncoding.GetString(_encodedData, &H29E6, &H1A)
    End Function

    Friend Shared Function DecodeText438() As String
        Return _textEncoding.GetString(_encodedData, &H28D0, &H22)
    End Function

    Friend Shared Function DecodeText439() As String
        Return _textEncoding.GetString(_encodedData, &HFFC, &H4)
    End Function

    Friend Shared Function DecodeText440() As String
        Return _textEncoding.GetString(_encodedData, &H4DBC, &H4)
    End Function

    Friend Shared Function DecodeText441() As String
        ' Sits between DecodeText227, which ends at &H4025, and DecodeText457, which starts at
        ' &H402A. The three ranges cover bytes 16382 through 16443 without a gap.
        Return _textEncoding.GetString(_encodedData, &H4026, &H4)
    End Function

    Friend Shared Function DecodeText442() As String
        Return _textEncoding.GetString(_encodedData, &H2714, &H32)
    End Function

    Friend Shared Function DecodeText443() As String
        Return _textEncoding.GetString(_encodedData, &H343C, &H4E)
    End Function

    Friend Shared Function DecodeText444() As String
        Return _textEncoding.GetString(_encodedData, &H318E, &H50)
    End Function

    Friend Shared Function DecodeText445() As String
        Return _textEncoding.GetString(_encodedData, &H2F0E, &H32)
    End Function

    Friend Shared Function DecodeText446() As String
        Return _textEncoding.GetString(_encodedData, &H2D54, &H2A)
    End Function

    Friend Shared Function DecodeText447() As String
        Return _textEncoding.GetString(_encodedData, &H35A0, &H12)
    End Function

    Friend Shared Function DecodeText448() As String
        Return _textEncoding.GetString(_encodedData, &H36FA, &H18)
    End Function

    Friend Shared Function DecodeText449() As String
        Return _textEncoding.GetString(_encodedData, &H35F2, &H16)
    End Function

    Friend Shared Function DecodeText450() As String
        Return _textEncoding.GetString(_encodedData, &H4DF6, &H12)
    End Function

    Friend Shared Function DecodeText451() As String
        Return _textEncoding.GetString(_encodedData, &H5292, &H12)
    End Function

    Friend Shared Function DecodeText452() As String
        Return _textEncoding.GetString(_encodedData, &H5208, &H14)
    End Function

    Friend Shared Function DecodeText453() As String
        Return _textEncoding.GetString(_encodedData, &H5160, &H12)
    End Function

    Friend Shared Function DecodeText454() As String
        Return _textEncoding.GetString(_encodedData, &H50B0, &H12)
    End Function

    Friend Shared Function DecodeText455() As String
        Return _textEncoding.GetString(_encodedData, &H5040, &H14)
    End Function

    Friend Shared Function DecodeText456() As String
        Return _textEncoding.GetString(_encodedData, &H3166, &H12)
    End Function

    Friend Shared Function DecodeText457() As String
        Return _textEncoding.GetString(_encodedData, &H402A, &H12)
    End Function

    Friend Shared Function DecodeText458() As String
        Return _textEncoding.GetString(_encodedData, &H4EEE, &H14)
    End Function

    Friend Shared Function DecodeText459() As String
        Return _textEncoding.GetString(_encodedData, &H4E64, &H12)
    End Function

    Friend Shared Function DecodeText460() As String
        ' First of three back-to-back ranges. DecodeText230 starts at &H4DEA and DecodeText450 at
        ' &H4DF6, so bytes &H4DD8 through &H4E07 hold 48 contiguous bytes.
        Return _textEncoding.GetString(_encodedData, &H4DD8, &H12)
    End Function

    Friend Shared Function DecodeText461() As String
        Return _textEncoding.GetString(_encodedData, &H4CF8, &H14)
    End Function

    Friend Shared Function DecodeText462() As String
        Return _textEncoding.GetString(_encodedData, &H4C70, &H14)
    End Function

    Friend Shared Function DecodeText463() As String
        Return _textEncoding.GetString(_encodedData, &H4BC6, &H14)
    End Function

    Friend Shared Function DecodeText464() As String
        Return _textEncoding.GetString(_encodedData, &H4B62, &H14)
    End Function

    Friend Shared Function DecodeText465() As String
        Return _textEncoding.GetString(_encodedData, &H4A62, &H14)
    End Function

    Friend Shared Function DecodeText466() As String
        Return _textEncoding.GetString(_encodedData, &H49B2, &H14)
    End Function

    Friend Shared Function DecodeText467() As String
        Return _textEncoding.GetString(_encodedData, &H48F2, &H14)
    End Function

    Friend Shared Function DecodeText468() As String
        ' These 20 bytes end at &H4739. DecodeText469 starts on the next byte, &H473A.
        Return _textEncoding.GetString(_encodedData, &H4726, &H14)
    End Function

    Friend Shared Function DecodeText469() As String
        Return _textEncoding.GetString(_encodedData, &H473A, &H14)
    End Function

    Friend Shared Function DecodeText470() As String
        Return _textEncoding.GetString(_encodedData, &H4686, &H12)
    End Function

    Friend Shared Function DecodeText471() As String
        Return _textEncoding.GetString(_encodedData, &H45EC, &H12)
    End Function

    Friend Shared Function DecodeText472() As String
        Return _textEncoding.GetString(_encodedData, &H454C, &H14)
    End Function

    Friend Shared Function DecodeText473() As String
        Return _textEncoding.GetString(_encodedData, &H449A, &H12)
    End Function

    Friend Shared Function DecodeText474() As String
        Return _textEncoding.GetString(_encodedData, &H43C6, &H12)
    End Function

    Friend Shared Function DecodeText475() As String
        Return _textEncoding.GetString(_encodedData, &H431E, &H14)
    End Function

    Friend Shared Function DecodeText476() As String
        Return _textEncoding.GetString(_encodedData, &H2A00, &H12)
    End Function

    Friend Shared Function DecodeText477() As String
        Return _textEncoding.GetString(_encodedData, &H41CC, &H12)
    End Function

    Friend Shared Function DecodeText478() As String
        ' These 20 bytes end at &H4131. DecodeText004 starts on the next byte, &H4132.
        Return _textEncoding.GetString(_encodedData, &H411E, &H14)
    End Function

    Friend Shared Function DecodeText479() As String
        ' These 18 bytes end at &H4095. DecodeText005 starts on the next byte, &H4096.
        Return _textEncoding.GetString(_encodedData, &H4084, &H12)
    End Function

    Friend Shared Function DecodeText480() As String
        Return _textEncoding.GetString(_encodedData, &H3FC4, &H12)
    End Function

    Friend Shared Function DecodeText481() As String
        Return _textEncoding.GetString(_encodedData, &H3F42, &H14)
    End Function

    Friend Shared Function DecodeText482() As String
        Return _textEncoding.GetString(_encodedData, &H3E9C, &H14)
    End Function

    Friend Shared Function DecodeText483() As String
        Return _textEncoding.GetString(_encodedData, &H51C0, &H14)
    End Function

    Friend Shared Function DecodeText484() As String
        Return _textEncoding.GetString(_encodedData, &H3D16, &H14)
    End Function

    Friend Shared Function DecodeText485() As String
        ' Starts at &H3C70, the byte after DecodeText001's range ends.
        Return _textEncoding.GetString(_encodedData, &H3C70, &H14)
    End Function

    Friend Shared Function DecodeText486() As String
        Return _textEncoding.GetString(_encodedData, &H3C18, &H14)
    End Function

    Friend Shared Function DecodeText487() As String
        Return _textEncoding.GetString(_encodedData, &H3B4E, &H14)
    End Function

    Friend Shared Function DecodeText488() As String
        Return _textEncoding.GetString(_encodedData, &H3A64, &H14)
    End Function

    Friend Shared Function DecodeText489() As String
        Return _textEncoding.GetString(_encodedData, &H290A, &H14)
    End Function

    Friend Shared Function DecodeText490() As String
        ' Covers &H65F4 through &H65FF. DecodeText014 starts further on, at &H661C.
        Return _textEncoding.GetString(_encodedData, &H65F4, &HC)
    End Function

    End Class
End Namespace
