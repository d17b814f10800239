' Reads a text log into a shared line buffer, then walks it section by section and appends each
' section's three-field entries to one of the RevitData.ConvFugo arrays. Reading must finish
' successfully before parsing starts, and parsing indexes lu by the Count of lines read. Each
' section starts with a line that exactly equals one of the EncodedStringTable header strings. It
' runs until the next line whose first character equals the string from DecodeAt624Len2, or until
' a slot holding Nothing. A second class holds one shared settings structure whose array fields
' exist only after its Initialize has run.
Option Strict Off
Option Explicit On

Imports App.Resources

Public Class SIRCADReadlogFile
    ''' <summary>
    ''' Line buffer shared by every call, starting with 201 slots (upper bound 200); ReadLogFile
    ''' grows it and never shrinks it.
    ''' </summary>
    Shared lu(200) As String

    ''' <summary>
    ''' Returns True only when the file was found and read to EOF; only then does it parse lu into
    ''' the ConvFugo tables.
    ''' </summary>
    Public Shared Function ReadLogFile() As Boolean
        Dim Filename As String = ""
        Dim iFileNo As Integer = 0
        Dim opflag As Boolean = False
        Dim tmp As String = ""
        Dim Count As Integer = 0

        ' Stays False on every path that does not reach EOF, including a missing file or an empty
        ' name.
        ReadLogFile = False

        ' Filename comes from DataIO.ReadIn with a key from EncodedStringTable, and that same
        ' trimmed value is passed to DataIO.ReadOut afterwards.
        Filename = DataIO.ReadIn(EncodedStringTable.DecodeAt29276Len30())
        ' Keeps only the text before the last occurrence of the DecodeAt74Len2 string; if that
        ' string starts at position 10, the first 9 characters remain.
        Filename = Left(Filename, InStrRev(Filename, EncodedStringTable.DecodeAt74Len2()) - 1)

        If Filename <> "" Then
            Try

                ' Dir returns an empty string when no such file exists, so iFileNo stays 0,
                ' nothing is read and the result stays False.
                If Dir(Filename, FileAttribute.Normal) <> "" Then
                    ' FreeFile hands out an unused file number greater than zero, which the
                    ' iFileNo > 0 checks below rely on.
                    iFileNo = FreeFile()
                    FileOpen(iFileNo, Filename, OpenMode.Input)
                End If

                If iFileNo > 0 Then
                    Do While Not EOF(iFileNo)

                        ' Count is both the next free slot and, after the loop, the number of
                        ' lines read.
                        lu(Count) = LineInput(iFileNo)
                        Count += 1
                        ' Grows the buffer before the next write; after 201 lines Count is 201 >
                        ' 200, so the upper bound becomes 300.
                        If UBound(lu) < Count Then
                            ReDim Preserve lu(UBound(lu) + 100)
                        End If
                    Loop
                    ' Set only after EOF, so a partial read never reports success.
                    ReadLogFile = True
                End If
            Catch ex As Exception
                ' Any error while opening or reading ends the method with False, so DataIO.ReadOut
                ' below is not reached on this path.
                ReadLogFile = False
                Return False
            Finally
                ' The Finally runs on success and on error, closing the file only if a number was
                ' assigned.
                If iFileNo > 0 Then
                    FileClose(iFileNo)
                End If
            End Try
        End If

        ' Reached when reading succeeded, the file was absent or the name was empty, but not after
        ' the Catch returned.
        DataIO.ReadOut(Filename)

        '読込データ判定
        Dim p As String = ""
        Dim i0 As Integer = 0

        ' Parsing uses lu only after a complete read, so Count matches the filled lines.
        If ReadLogFile = True Then

            ' Runs once before any section is parsed; every section loop below appends to the
            ' arrays in the state it leaves.
            RevitData.ConvFugo.Initialize()

            ' i0 walks lu; the outer loop stops once i0 reaches Count - 1, so with 5 lines read it
            ' ends when i0 is 4.
            Do

                p = lu(i0)

                ' Each Case compares the whole line with one header string; a match moves i0 past
                ' the header and reads entries into the matching ConvFugo array.
                Select Case p
                    ' Entries after this header go to CCC; the thirteen Cases below repeat the
                    ' same steps for their own arrays.
                    Case EncodedStringTable.DecodeAt29156Len4()
                        i0 += 1

                        ' The loop tests at its end, so the line right after a header is always
                        ' taken as one entry, even if it already starts with the end marker.
                        Do
                            ' Appends one slot by raising the upper bound by one and keeping the
                            ' existing entries; k is then the new last index.
                            ReDim Preserve RevitData.ConvFugo.CCC(UBound(RevitData.ConvFugo.CCC) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.CCC)
                            ' The line needs at least three fields; a shorter one throws
                            ' IndexOutOfRangeException here, outside the Try, and it reaches the
                            ' caller.
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            ' Fields map in order: for a line with fields a, b, c, Z is a, sirFugo
                            ' is b and orgFugo is c, and any further fields are ignored.
                            RevitData.ConvFugo.CCC(k).Z = TMP0(0)
                            RevitData.ConvFugo.CCC(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.CCC(k).orgFugo = TMP0(2)
                            i0 += 1
                            ' p now holds the next line, which the loop test checks for the end
                            ' marker and which the outer Select sees after the section ends.
                            p = lu(i0)
                            ' A slot holding Nothing ends the section, as after the last line read
                            ' on a first call; Left would accept Nothing, but the end-marker test
                            ' would then fail and the loop would go on.
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps as the CCC section, appending to FFF.
                    Case EncodedStringTable.DecodeAt28470Len6()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.FFF(UBound(RevitData.ConvFugo.FFF) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.FFF)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.FFF(k).Z = TMP0(0)
                            RevitData.ConvFugo.FFF(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.FFF(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to GGG.
                    Case EncodedStringTable.DecodeAt29022Len4()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.GGG(UBound(RevitData.ConvFugo.GGG) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.GGG)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.GGG(k).Z = TMP0(0)
                            RevitData.ConvFugo.GGG(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.GGG(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to CGG.
                    Case EncodedStringTable.DecodeAt28988Len8()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.CGG(UBound(RevitData.ConvFugo.CGG) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.CGG)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.CGG(k).Z = TMP0(0)
                            RevitData.ConvFugo.CGG(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.CGG(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to CFG.
                    Case EncodedStringTable.DecodeAt28870Len12()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.CFG(UBound(RevitData.ConvFugo.CFG) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.CFG)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.CFG(k).Z = TMP0(0)
                            RevitData.ConvFugo.CFG(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.CFG(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to FGG.
                    Case EncodedStringTable.DecodeAt28774Len8()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.FGG(UBound(RevitData.ConvFugo.FGG) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.FGG)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.FGG(k).Z = TMP0(0)
                            RevitData.ConvFugo.FGG(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.FGG(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to BBB.
                    Case EncodedStringTable.DecodeAt28742Len6()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.BBB(UBound(RevitData.ConvFugo.BBB) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.BBB)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.BBB(k).Z = TMP0(0)
                            RevitData.ConvFugo.BBB(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.BBB(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to CBB.
                    Case EncodedStringTable.DecodeAt29876Len10()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.CBB(UBound(RevitData.ConvFugo.CBB) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.CBB)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.CBB(k).Z = TMP0(0)
                            RevitData.ConvFugo.CBB(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.CBB(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to CFB.
                    Case EncodedStringTable.DecodeAt28520Len14()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.CFB(UBound(RevitData.ConvFugo.CFB) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.CFB)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.CFB(k).Z = TMP0(0)
                            RevitData.ConvFugo.CFB(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.CFB(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to FBB.
                    Case EncodedStringTable.DecodeAt28470Len10()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.FBB(UBound(RevitData.ConvFugo.FBB) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.FBB)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.FBB(k).Z = TMP0(0)
                            RevitData.ConvFugo.FBB(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.FBB(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to WALL.
                    Case EncodedStringTable.DecodeAt624Len4()
                        i0 += 1
                        Do
                            ReDim Preserve RevitData.ConvFugo.WALL(UBound(RevitData.ConvFugo.WALL) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.WALL)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.WALL(k).Z = TMP0(0)
                            RevitData.ConvFugo.WALL(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.WALL(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to SLAB.
                    Case EncodedStringTable.DecodeAt28346Len8()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.SLAB(UBound(RevitData.ConvFugo.SLAB) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.SLAB)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.SLAB(k).Z = TMP0(0)
                            RevitData.ConvFugo.SLAB(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.SLAB(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to VBRA.
                    Case EncodedStringTable.DecodeAt28296Len10()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.VBRA(UBound(RevitData.ConvFugo.VBRA) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.VBRA)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.VBRA(k).Z = TMP0(0)
                            RevitData.ConvFugo.VBRA(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.VBRA(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                    ' Same steps, appending to BRAC.
                    Case EncodedStringTable.DecodeAt28220Len14()
                        i0 += 1

                        Do
                            ReDim Preserve RevitData.ConvFugo.BRAC(UBound(RevitData.ConvFugo.BRAC) + 1)
                            Dim k As Integer = UBound(RevitData.ConvFugo.BRAC)
                            Dim TMP0 As String() = Split(lu(i0), EncodedStringTable.DecodeFieldSeparator())
                            RevitData.ConvFugo.BRAC(k).Z = TMP0(0)
                            RevitData.ConvFugo.BRAC(k).sirFugo = TMP0(1)
                            RevitData.ConvFugo.BRAC(k).orgFugo = TMP0(2)
                            i0 += 1
                            p = lu(i0)
                            If p Is Nothing Then
                                Exit Do
                            End If
                        Loop While Not Left(p, 1) = EncodedStringTable.DecodeAt624Len2()

                End Select

            Loop While i0 < (Count - 1)

        End If

    End Function

End Class

Public Class TALTANORFormatStructure

    ''' <summary>
    ''' One shared copy; because ConvertSettingStructure is a value type, Initialize must be called
    ''' on this field itself, since calling it on a local copy allocates arrays only in that copy.
    ''' </summary>
    Public Shared SettingData As ConvertSettingStructure

    Structure ConvertSettingStructure
        Dim AreaFlag As Integer
        ''' <summary>
        ''' AreaX, AreaY and AreaZ are Nothing until Initialize gives each an upper bound of 1,
        ''' meaning indices 0 and 1.
        ''' </summary>
        Dim AreaX() As Integer
        Dim AreaY() As Integer
        Dim AreaZ() As Integer
        ''' <summary>
        ''' Initialize gives Buzai an upper bound of 15, which means 16 elements.
        ''' </summary>
        Dim Buzai() As Integer
        ''' <summary>
        ''' Initialize gives Stretch an upper bound of 3, which means 4 elements.
        ''' </summary>
        Dim Stretch() As Integer
        Dim PinAki As Double
        Dim DeleteFlag As Integer
        Dim RemakeFloor As Integer
        Dim MakeGrid As Integer
        Dim ReadBuildData As Integer
        Dim ReadStaData As Integer
        Dim ReadHaiData As Integer
        Dim RebarFlag As Integer
        ''' <summary>
        ''' Rebar and the RbArea arrays below also get indices 0 and 1 from Initialize.
        ''' </summary>
        Dim Rebar() As Integer
        Dim RbAreaFlag As Integer
        Dim RbAreaX() As Integer
        Dim RbAreaY() As Integer
        Dim RbAreaZ() As Integer
        Dim SKAreaFlag As Integer
        Dim Col_Syu As Integer      ' 柱符号
        Dim Col_Obi As Integer      ' 柱帯筋
        Dim Gir_Syu_0 As Integer    ' 未接合端の梁符号
        Dim Gir_Aba_0 As Integer    ' 未接合端の梁あばら筋
        Dim Gir_Syu_1 As Integer    ' 接合端の梁符号
        Dim Gir_Aba_1 As Integer    ' 接合端の梁あばら筋
        Dim RbSumupFlag As Integer
        ''' <summary>
        ''' Uses ReDim without Preserve, so calling it again replaces each array and drops any
        ''' values already stored; call it before filling the fields.
        ''' </summary>
        Public Sub Initialize()
            ReDim AreaX(1)
            ReDim AreaY(1)
            ReDim AreaZ(1)
            ReDim Buzai(15)
            ReDim Stretch(3)
            ReDim Rebar(1)
            ReDim RbAreaX(1)
            ReDim RbAreaY(1)
            ReDim RbAreaZ(1)
        End Sub
    End Structure
End Class
