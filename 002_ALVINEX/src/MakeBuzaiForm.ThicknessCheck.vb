' Part lookups and a thickness check for wall and slab polygons that runs before conversion. The
' instance helpers turn part codes into display labels: FindOriginalFugo searches a
' RevitData.ConvFugo table, ParseFloorPair and ExtractNumber pull numbers out of text, and
' MatchMaterialKeyword, MapCodeToLabel and FindMatchingMaterial map keywords and BraceKeyFilter
' matches to labels. The shared check starts at ValidateConvertAreas, which passes each qualifying
' polygon in SIRCADdata.PolygonArrayNew to CheckWallConvertArea or CheckSlabConvertArea. Each of
' those resolves a layout record, scans its grid cells or corners with ScadTool.CheckConvertArea
' and, on a hit, reads the section thickness. Failures pile up in Convertlog.Log.LogItem, which
' ValidateConvertAreas then shows in a LogForm.
Imports ClientDll
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>
    ''' Picks one ConvFugo table by kind key and returns the orgFugo of the first entry whose Z
    ''' equals Bname and whose sirFugo equals Bzai. An unknown kind or no matching entry gives an
    ''' empty string.
    ''' </summary>
    Private Function FindOriginalFugo(ByVal MyFgoName As String, ByVal Bname As String, ByVal Bzai As String) As String
        Dim i As Integer
        Dim strFgo As String
        strFgo = ""
        ' One-element placeholder: if no Case matches, UBound stays 0, the search loop below never
        ' runs and the empty string is returned.
        Dim FgoDataAry(0) As SIRCADReadFile.subReadLogFileStructure

        Select Case MyFgoName
            Case EncodedStringTable.FffKindKey()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.FFF))
                FgoDataAry = RevitData.ConvFugo.FFF
            Case EncodedStringTable.CccKindKey()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.CCC))
                FgoDataAry = RevitData.ConvFugo.CCC
            Case EncodedStringTable.GggKindKey()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.GGG))
                FgoDataAry = RevitData.ConvFugo.GGG
            Case EncodedStringTable.DecodeText351()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.CGG))
                FgoDataAry = RevitData.ConvFugo.CGG
            Case EncodedStringTable.DecodeAt556Len6()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.FGG))
                FgoDataAry = RevitData.ConvFugo.FGG
            Case EncodedStringTable.DecodeText352()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.CFG))
                FgoDataAry = RevitData.ConvFugo.CFG
            Case EncodedStringTable.BbbKindKey()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.BBB))
                FgoDataAry = RevitData.ConvFugo.BBB
            Case EncodedStringTable.DecodeText353()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.CBB))
                FgoDataAry = RevitData.ConvFugo.CBB
            Case EncodedStringTable.FbbKindKey()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.FBB))
                FgoDataAry = RevitData.ConvFugo.FBB
            Case EncodedStringTable.DecodeText354()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.CFB))
                FgoDataAry = RevitData.ConvFugo.CFB
            Case EncodedStringTable.DecodeText355()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.WALL))
                FgoDataAry = RevitData.ConvFugo.WALL
            Case EncodedStringTable.DecodeText356()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.SLAB))
                FgoDataAry = RevitData.ConvFugo.SLAB
            Case EncodedStringTable.DecodeText357()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.VBRA))
                FgoDataAry = RevitData.ConvFugo.VBRA
            Case EncodedStringTable.DecodeText358()
                ReDim FgoDataAry(UBound(RevitData.ConvFugo.BRAC))
                FgoDataAry = RevitData.ConvFugo.BRAC
        End Select
        ' Starts at index 1, so element 0 of the chosen table is never compared. The first entry
        ' that matches both fields wins.
        For i = 1 To UBound(FgoDataAry)
            If FgoDataAry(i).Z = Bname Then
                If FgoDataAry(i).sirFugo = Bzai Then
                    strFgo = FgoDataAry(i).orgFugo
                    Exit For
                End If
            End If
        Next
        Return strFgo
    End Function

    ''' <summary>
    ''' Splits a numeric item into two numbers returned through nN1 and nN2. A single digit 1 to 9
    ''' fills both with that digit. For values above 10, nN1 gets everything but the last digit and
    ''' nN2 gets the last digit: 23 gives i=20, j=3, so nN1=2 and nN2=3, and 123 gives nN1=12 and
    ''' nN2=3. Any other value, including 0, 10, negatives and unparseable text, gives 0 and 0.
    ''' </summary>
    Private Sub ParseFloorPair(ByVal strItem As String, ByRef nN1 As Integer, ByRef nN2 As Integer)
        If strItem.Contains(EncodedStringTable.DecodeText322()) Then
            ' Remove(index, 1) deletes only one character, at the first place the marker is found.
            ' Later occurrences stay in the string.
            strItem = strItem.Remove(strItem.IndexOf(EncodedStringTable.DecodeText322()), 1)
        End If
        If strItem.Contains(EncodedStringTable.DecodeText350()) Then
            strItem = strItem.Remove(strItem.IndexOf(EncodedStringTable.DecodeText350()), 1)
        End If
        Dim TmpNum As Integer
        ' When parsing fails, TmpNum stays 0, which leads to the 0/0 branch.
        Integer.TryParse(strItem, TmpNum)
        If TmpNum = 1 Or TmpNum = 2 Or TmpNum = 3 Or TmpNum = 4 _
            Or TmpNum = 5 Or TmpNum = 6 Or TmpNum = 7 Or TmpNum = 8 Or TmpNum = 9 Then
            nN1 = TmpNum
            nN2 = TmpNum
        ElseIf TmpNum > 10 Then
            Dim i As Integer
            Dim j As Integer
            ' i is the value with its last digit zeroed, so i / 10 below is exact and CInt does no
            ' rounding.
            i = CInt((Math.Floor(TmpNum / 10)) * 10)
            j = TmpNum - i

            nN1 = CInt(i / 10)
            nN2 = j
        Else
            nN1 = 0
            nN2 = 0
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the characters that equal one of the listed single-character keys and joins them
    ''' in their original order. The result is parsed with Double.TryParse under the current
    ''' culture. If nothing is kept, or the kept characters do not form a number, the result is 0.
    ''' </summary>
    Private Function ExtractNumber(ByVal itm As String) As Double
        Dim TmpDanSu As Double
        Dim DanStr As String
        TmpDanSu = 0.0#
        DanStr = ""
        Dim i As Integer
        For i = 0 To itm.Length - 1
            If itm.Substring(i, 1) = EncodedStringTable.NumberCharKeyA() _
                Or itm.Substring(i, 1) = EncodedStringTable.NumberCharKeyB() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText343() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText344() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText285() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText345() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText346() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText347() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText348() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeText349() _
                Or itm.Substring(i, 1) = EncodedStringTable.DecodeAt74Len2() Then
                ' Characters that are not kept are dropped, not treated as separators, so kept
                ' characters from separate parts of the string run together into one number.
                DanStr = DanStr & itm.Substring(i, 1)
            End If
        Next
        Double.TryParse(DanStr, TmpDanSu)
        Return TmpDanSu
    End Function

    ''' <summary>
    ''' Fixed code-to-label lookup. Select Case compares the cases in order, so the first equal key
    ''' decides, and an unknown code gives an empty string. Several of these labels are the same
    ''' strings that MatchMaterialKeyword returns.
    ''' </summary>
    Private Function MapCodeToLabel(ByVal MyGenba As String) As String
        Dim strGenba As String
        strGenba = ""
        Select Case MyGenba
            Case EncodedStringTable.CodeKey01()
                strGenba = EncodedStringTable.DecodeText329()
            Case EncodedStringTable.DecodeAt94Len2()
                strGenba = EncodedStringTable.DecodeText330()
            Case EncodedStringTable.CodeKey03()
                strGenba = EncodedStringTable.DecodeText331()
            Case EncodedStringTable.CodeKey04()
                strGenba = EncodedStringTable.DecodeText332()
            Case EncodedStringTable.CodeKey05()
                strGenba = EncodedStringTable.DecodeText333()
            Case EncodedStringTable.CodeKey06()
                strGenba = EncodedStringTable.DecodeText058()
            Case EncodedStringTable.CodeKey07()
                strGenba = EncodedStringTable.DecodeText334()
            Case EncodedStringTable.DecodeAt124Len2()
                strGenba = EncodedStringTable.DecodeText335()
            Case EncodedStringTable.CodeKey09()
                strGenba = EncodedStringTable.DecodeText336()
            Case EncodedStringTable.CodeKey10()
                strGenba = EncodedStringTable.DecodeText337()
            Case EncodedStringTable.CodeKey11()
                strGenba = EncodedStringTable.DecodeText338()
            Case EncodedStringTable.CodeKey12()
                strGenba = EncodedStringTable.DecodeText319()
            Case EncodedStringTable.CodeKey13()
                strGenba = EncodedStringTable.DecodeText317()
            Case EncodedStringTable.DecodeText325()
                strGenba = EncodedStringTable.DecodeText323()
            Case EncodedStringTable.DecodeText326()
                strGenba = EncodedStringTable.DecodeText321()
            Case EncodedStringTable.DecodeText327()
                strGenba = EncodedStringTable.DecodeText315()
            Case EncodedStringTable.DecodeText328()
                strGenba = EncodedStringTable.DecodeText339()
            Case EncodedStringTable.CodeKey18()
                strGenba = EncodedStringTable.DecodeText340()
            Case EncodedStringTable.CodeKey19()
                strGenba = EncodedStringTable.DecodeText341()
            Case EncodedStringTable.CodeKey20()
                strGenba = EncodedStringTable.DecodeText342()
        End Select

        Return strGenba
    End Function

    ''' <summary>
    ''' Checks the keywords in a fixed order and stops at the first one contained in strItem. It
    ''' returns that keyword's label and puts the keyword itself in Bagari. If strItem contains two
    ''' keywords, the one tested earlier wins.
    ''' </summary>
    Private Function MatchMaterialKeyword(ByVal strItem As String, ByRef Bagari As String) As String
        Dim BnameX As String
        BnameX = ""
        ' The default is set before any test, so Bagari always has a value even when no keyword
        ' matches and the return value is empty.
        Bagari = EncodedStringTable.CodeKey04()
        If strItem.Contains(EncodedStringTable.DecodeText314()) = True Then
            BnameX = EncodedStringTable.DecodeText315()
            Bagari = EncodedStringTable.DecodeText314()
        ElseIf strItem.Contains(EncodedStringTable.DecodeText316()) = True Then
            BnameX = EncodedStringTable.DecodeText317()
            Bagari = EncodedStringTable.DecodeText316()
        ElseIf strItem.Contains(EncodedStringTable.DecodeText318()) = True Then
            BnameX = EncodedStringTable.DecodeText319()
            Bagari = EncodedStringTable.DecodeText318()
        ElseIf strItem.Contains(EncodedStringTable.DecodeText320()) = True Then
            BnameX = EncodedStringTable.DecodeText321()
            Bagari = EncodedStringTable.DecodeText320()
        ElseIf strItem.Contains(EncodedStringTable.DecodeAt124Len2()) = True Then
            BnameX = EncodedStringTable.DecodeText315()
            Bagari = EncodedStringTable.DecodeAt124Len2()
        ElseIf strItem.Contains(EncodedStringTable.CodeKey11()) = True Then
            BnameX = EncodedStringTable.DecodeText317()
            Bagari = EncodedStringTable.CodeKey11()
        ElseIf strItem.Contains(EncodedStringTable.DecodeText322()) = True Then
            BnameX = EncodedStringTable.DecodeText323()
            Bagari = EncodedStringTable.DecodeText322()
        ElseIf strItem.Contains(EncodedStringTable.DecodeText324()) = True Then
            BnameX = EncodedStringTable.DecodeText319()
            Bagari = EncodedStringTable.DecodeText324()
        End If
        Return BnameX
    End Function

    ''' <summary>
    ''' Loads floor, type and direction into a BraceKeyFilter. A floor-specific match is tried first
    ''' and a ground match second. GetMate(nS) on the found entry gives a code, which MapCodeToLabel
    ''' turns into the returned label. The existence test and the fetch use separate predicates of
    ''' the same filter. If neither test matches, the result is an empty string.
    ''' </summary>
    Private Function FindMatchingMaterial(
        ByVal itm As System.Collections.Generic.List(Of MateTable),
        ByVal nF As Integer, ByVal nN1 As Integer, ByVal nN2 As Integer,
        ByVal nS As Double) As String

        Dim filter As New BraceKeyFilter
        filter.Floor = nF
        filter.Type = nN1
        filter.Direction = nN2

        If itm.Any(AddressOf filter.MatchesFloorTypeDirection) = True Then
            Return MapCodeToLabel(
                itm.Find(AddressOf filter.MatchesFloorTypeDirectionAlt).GetMate(nS))
        ElseIf itm.Any(AddressOf filter.MatchesGroundTypeDirection) = True Then
            Return MapCodeToLabel(
                itm.Find(AddressOf filter.MatchesGroundTypeDirectionAlt).GetMate(nS))
        Else
            Return ""
        End If
    End Function

#Region "静的関数"
    ''' <summary>
    ''' Looks the key up in Commons.PartNameMap and returns an empty string for a missing key
    ''' instead of failing.
    ''' </summary>
    Public Shared Function GetSMat(ByVal mat As String) As String
        If Commons.PartNameMap.ContainsKey(mat) = True Then
            Return Commons.PartNameMap(mat)
        Else
            Return ""
        End If
    End Function
#End Region

#Region "空所チェック"
    ''' <summary>
    ''' Runs the thickness check on every active wall (LineID 2403) and slab (LineID 2502) polygon,
    ''' each kind only when its settings flag is on. The result is False if any check fails or if
    ''' the log holds any message at all.
    ''' </summary>
    Friend Shared Function ValidateConvertAreas() As Boolean
        Dim rc As Boolean = True
        Dim i As Integer
        Dim nikaime As Integer = 0
        Dim solidnum As Integer = 0
        ' The polygon array is read from index 1 up to Polygon3DArrayNewNum, so slot 0 is never
        ' checked.
        For i = 1 To SIRCADdata.Polygon3DArrayNewNum
            nikaime = SIRCADdata.PolygonArrayNew(i).LineID
            solidnum = SIRCADdata.PolygonArrayNew(i).SolidNum
            ' Polygons with a SolidNum of zero or less are skipped.
            If solidnum <= 0 Then Continue For
            Select Case nikaime
                Case 2403
                    If ConvertSIRCADSettingData.WWhaiFlag = True Then
                        ' VB's And evaluates both operands, so every polygon is still checked
                        ' after a failure and all their messages are logged.
                        rc = rc And CheckWallConvertArea(i)
                    End If
                Case 2502
                    If ConvertSIRCADSettingData.SLhaiFlag = True Then
                        rc = rc And CheckSlabConvertArea(i)
                    End If
            End Select
        Next i
        ' The count includes any message already in the log before this call, not only those added
        ' by these checks. The header goes in at index 0 so it appears first. ShowDialog blocks
        ' until the form closes, and the result is then forced to False.
        If Convertlog.Log.LogItem.Count > 0 Then
            Dim str As String
            str = EncodedStringTable.DecodeText313()
            Convertlog.Log.LogItem.Insert(0, str)
            Dim LogFormI As New LogForm With {._kind = LogForm.KindEnum.AtusaCheck}
            LogFormI.ShowDialog()
            rc = False
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Resolves the polygon's layout record into a grid rectangle and scans its cells for any that
    ''' lies in the convert area. Only on a hit is the section thickness read. A thickness of
    ''' 9998.99999 or more is logged and returns False. No hit, an unknown section file or a smaller
    ''' thickness returns True. An Hfile that matches no case leaves every bound at 0, so only cell
    ''' (0, 0) on layer 0 is checked.
    ''' </summary>
    Private Shared Function CheckWallConvertArea(ByRef i As Integer) As Boolean
        Dim CheckOK As Boolean = True
        Dim Hfile As String = SIRCADdata.PolygonArrayNew(i).HaiFile
        Dim Hrec As Integer = SIRCADdata.PolygonArrayNew(i).HaiRec
        Dim Sfile As String = SIRCADdata.PolygonArrayNew(i).StaFile
        Dim Srec As Integer = SIRCADdata.PolygonArrayNew(i).StaRec
        Dim myFugoName As String = SIRCADdata.PolygonArrayNew(i).FgoName

        Dim sinSx As Double = SIRCADdata.PolygonArrayNew(i).SinSx
        Dim sinSy As Double = SIRCADdata.PolygonArrayNew(i).SinSy
        Dim sinEx As Double = SIRCADdata.PolygonArrayNew(i).SinEx
        Dim sinEy As Double = SIRCADdata.PolygonArrayNew(i).SinEy

        Dim ISEC As Integer = 0
        Dim ISV As Integer = 0
        Dim ISH As Integer = 0
        Dim ISW As Integer = 0
        Dim SEIbool As Boolean = False
        Dim IX As Integer = 0
        Dim STX As Integer = 0
        Dim STY As Integer = 0
        Dim KouZ As Integer = 0
        Select Case Hfile
            Case EncodedStringTable.DecodeText307()
                '(ScadHAIStructure.WWHAITI)
                ScadTool.AGhiRec(Hrec, ISEC, ISV, ISH, ISW)
                ' The record is stored in the shared SIRCADdata.WWH, so this check overwrites that
                ' field as a side effect.
                SIRCADdata.WWH = SIRCADdata.WWhai(ISEC, ISV, ISH, ISW)
                ' In every branch, IX and STY end up as the low and high X cell bounds, taken from
                ' STX and ENX, while STX and KouZ end up as the Y bounds, taken from STY and ENY.
                IX = SIRCADdata.WWH.STX
                STY = SIRCADdata.WWH.ENX
                STX = SIRCADdata.WWH.STY
                KouZ = SIRCADdata.WWH.ENY
                '内-外
                If (IX > STY) Then
                    IX = SIRCADdata.WWH.ENX
                    STY = SIRCADdata.WWH.STX
                End If
                If STX > KouZ Then
                    STX = SIRCADdata.WWH.ENY
                    KouZ = SIRCADdata.WWH.STY
                End If

            Case EncodedStringTable.XwHaiFileKey()
                Dim XWIsec As Integer = 0
                Dim XWIs As Integer = 0
                Dim XWI As Integer = 0
                Dim XWh As Integer = 0
                Dim XWI2 As Integer = 0
                '配列数をカウントし、格納する
                For XWI = 0 To UBound(SIRCADdata.XWnum)
                    If SIRCADdata.XWnum(XWI) > 0 Then
                        XWI2 = XWh + 1
                    Else
                        XWI2 = XWh
                    End If
                    XWh = XWh + SIRCADdata.XWnum(XWI)
                    If XWI2 <= Hrec AndAlso Hrec <= XWh Then
                        XWIsec = XWI
                        XWIs = Hrec - XWI2 + 1
                        Exit For
                    End If
                Next
                ' The section index doubles as the third index passed to CheckConvertArea in the
                ' scan below.
                ISH = XWIsec
                SIRCADdata.XWH = SIRCADdata.XWhai(ISH, XWIs)
                IX = SIRCADdata.XWH.STX
                STY = SIRCADdata.XWH.ENX
                STX = SIRCADdata.XWH.STY
                KouZ = SIRCADdata.XWH.ENY
                '内-外
                If (IX > STY) Then
                    IX = SIRCADdata.XWH.ENX
                    STY = SIRCADdata.XWH.STX
                End If
                If STX > KouZ Then
                    STX = SIRCADdata.XWH.ENY
                    KouZ = SIRCADdata.XWH.STY
                End If

            Case EncodedStringTable.DecodeText308()
                '(ScadHAIStructure.YUKAHAITI)
                ScadTool.AIndNode(Hrec, ISEC, ISV, ISH)
                ' ISW is 0 when the segment runs mainly along X and 1 when it runs mainly along Y.
                ' Sx=0, Ex=100, Sy=0, Ey=40 gives 0, and a tie also gives 0.
                Dim DifX As Double = Math.Abs(sinEx - sinSx)
                Dim DifY As Double = Math.Abs(sinEy - sinSy)
                If DifX >= DifY Then
                    ISW = 0
                Else
                    ISW = 1
                End If
                SIRCADdata.YUKAH = SIRCADdata.YUKAhai(ISEC, ISV, ISH)
                IX = SIRCADdata.YUKAH.STX
                STY = SIRCADdata.YUKAH.ENX
                STX = SIRCADdata.YUKAH.STY
                KouZ = SIRCADdata.YUKAH.ENY
                '内-外
                If (IX > STY) Then
                    IX = SIRCADdata.YUKAH.ENX
                    STY = SIRCADdata.YUKAH.STX
                End If
                If STX > KouZ Then
                    STX = SIRCADdata.YUKAH.ENY
                    KouZ = SIRCADdata.YUKAH.STY
                End If

            Case EncodedStringTable.WwtHaiFileKey()
                ' Unlike the other branches, this one also passes the layout file key to the index
                ' lookup.
                ScadTool.AIndNodeTN(Hfile, Hrec, ISH, ISW)
                SIRCADdata.WWTH = SIRCADdata.WWThai(ISH, ISW)
                IX = SIRCADdata.WWTH.STX
                STY = SIRCADdata.WWTH.ENX
                STX = SIRCADdata.WWTH.STY
                KouZ = SIRCADdata.WWTH.ENY
                '内-外
                If (IX > STY) Then
                    IX = SIRCADdata.WWTH.ENX
                    STY = SIRCADdata.WWTH.STX
                End If
                If STX > KouZ Then
                    STX = SIRCADdata.WWTH.ENY
                    KouZ = SIRCADdata.WWTH.STY
                End If
        End Select

        ' Scans the rectangle on layer ISH. Exit For leaves only the innermost loop, so both loops
        ' test SEIbool to stop the scan at the first hit.
        Dim II As Integer = 0
        Dim IJ As Integer = 0
        For II = IX To STY
            For IJ = STX To KouZ
                If ScadTool.CheckConvertArea(II, IJ, ISH, SIRCADdata.ConvAllSkeleton, DiffIndex.Wall) Then
                    SEIbool = True
                End If

                If SEIbool = True Then Exit For
            Next
            If SEIbool = True Then Exit For
        Next

        If SEIbool = True Then
            '厚みを求める
            Dim AtuD As Double = 0.0#
            ' The key is passed through MyboxLib.NoSpc before comparison. Any section file other
            ' than the two shown leaves AtuD at 0, so the check passes.
            Dim Sta_CZ As String = MyboxLib.NoSpc(Sfile)
            Select Case Sta_CZ
                Case EncodedStringTable.DecodeText309()
                    AtuD = SIRCADdata.WWWsta(Srec).ATU
                Case EncodedStringTable.DecodeText310()
                    AtuD = SIRCADdata.BWWsta(Srec).ATU
            End Select

            ' A thickness of 9999, or anything from 9998.99999 up, fails the check.
            If AtuD >= 9998.99999 Then
                Dim myStr As String = EncodedStringTable.DecodeText311() + myFugoName + EncodedStringTable.DecodeText312() + AtuD.ToString + EncodedStringTable.DecodeText306()
                ' The same message text (same part code and thickness) is logged only once, but
                ' CheckOK is still False for every polygon that hits it.
                If Convertlog.Log.LogItem.Contains(myStr) = False Then
                    Convertlog.Log.AddMessage(myStr)
                End If
                CheckOK = False
            ElseIf AtuD < 1.0# Then
            End If
        End If
        Return CheckOK
    End Function

    ''' <summary>
    ''' Same flow as the wall check. Slab layout records are tested corner by corner, and any other
    ''' layout file is treated as a floor record and scanned as a rectangle. Thickness comes from a
    ''' slab or void section record, and the same failure limit applies.
    ''' </summary>
    Private Shared Function CheckSlabConvertArea(ByRef i As Integer) As Boolean
        Dim CheckOK As Boolean = True
        Dim Hfile As String = SIRCADdata.PolygonArrayNew(i).HaiFile
        Dim Hrec As Integer = SIRCADdata.PolygonArrayNew(i).HaiRec
        Dim Sfile As String = SIRCADdata.PolygonArrayNew(i).StaFile
        Dim Srec As Integer = SIRCADdata.PolygonArrayNew(i).StaRec
        Dim myFugoName As String = SIRCADdata.PolygonArrayNew(i).FgoName

        Dim ISEC As Integer = 0
        Dim ISV As Integer = 0
        Dim ISH As Integer = 0
        ' Resets the shared SLABH on every call, so outside the slab-layout case it holds an empty
        ' record, not one left over from an earlier polygon.
        SIRCADdata.SLABH = New ScadHAIStructure.SLABxHAITI
        Dim SEIbool As Boolean = False
        Select Case Hfile
            Case EncodedStringTable.SlabHaiFileKey()
                Dim XSIsec As Integer = 0
                Dim XSIs As Integer = 0
                Dim XSI As Integer = 0
                Dim XSh As Integer = 0
                Dim XSI2 As Integer = 0
                For XSI = 0 To UBound(SIRCADdata.SLABnum)
                    If SIRCADdata.SLABnum(XSI) > 0 Then
                        XSI2 = XSh + 1
                    Else
                        XSI2 = XSh
                    End If
                    XSh = XSh + SIRCADdata.SLABnum(XSI)
                    ' Uses the same cumulative-count lookup as the XW walls. With SLABnum = {2, 5}
                    ' and Hrec=4, section 1 covers records 3 to 7, so XSIsec=1 and XSIs=2.
                    If XSI2 <= Hrec And Hrec <= XSh Then
                        XSIsec = XSI
                        XSIs = Hrec - XSI2 + 1
                        Exit For
                    End If
                Next
                ISH = XSIsec
                SIRCADdata.SLABH = SIRCADdata.SLABhai(ISH, XSIs)

                Dim II As Integer = 0
                Dim IJ As Integer = 0
                Dim IZ As Integer = 0

                ' Only the corner points are tested, indexed from 1, and the loop stops at the
                ' first one inside the convert area. A Corner of 0 means nothing is tested and the
                ' check passes.
                For II = 1 To SIRCADdata.SLABH.Corner
                    IJ = SIRCADdata.SLABH.Point(II).Tx 'X
                    IZ = SIRCADdata.SLABH.Point(II).Ty 'Y

                    If ScadTool.CheckConvertArea(IJ, IZ, ISH, SIRCADdata.ConvAllSkeleton, DiffIndex.Slab) Then
                        SEIbool = True
                    End If
                    If SEIbool = True Then Exit For
                Next

            Case Else
                ScadTool.AIndNode(Hrec, ISEC, ISV, ISH)
                SIRCADdata.YUKAH = SIRCADdata.YUKAhai(ISEC, ISV, ISH)

                ' The roles differ from the wall check: here IX and STX are the X bounds and KouY
                ' and STY are the Y bounds. The swaps below put each pair in ascending order.
                Dim IX As Integer = SIRCADdata.YUKAH.STX
                Dim KouY As Integer = SIRCADdata.YUKAH.STY
                Dim STX As Integer = SIRCADdata.YUKAH.ENX
                Dim STY As Integer = SIRCADdata.YUKAH.ENY

                If (IX > STX) Then
                    IX = SIRCADdata.YUKAH.ENX
                    STX = SIRCADdata.YUKAH.STX
                End If
                If KouY > STY Then   '外-内
                    KouY = SIRCADdata.YUKAH.ENY
                    STY = SIRCADdata.YUKAH.STY '内-外
                End If

                Dim II As Integer = 0
                Dim IJ As Integer = 0
                Dim IZ As Integer = 0

                ' The layer index found by AIndNode is used as the grid Z.
                IZ = ISH 'Z
                For II = IX To STX
                    For IJ = KouY To STY
                        If ScadTool.CheckConvertArea(II, IJ, IZ, SIRCADdata.ConvAllSkeleton, DiffIndex.Slab) Then
                            SEIbool = True
                        End If
                        If SEIbool = True Then Exit For
                    Next
                    If SEIbool = True Then Exit For
                Next

        End Select
        If SEIbool = True Then
            '厚みを求める
            Dim AtuD As Double = 0.0#
            Dim Sta_CZ As String = MyboxLib.NoSpc(Sfile)
            Select Case Sta_CZ
                ' Slab sections supply ATU and void sections supply HATU. Any other section file
                ' leaves AtuD at 0, so the check passes.
                Case EncodedStringTable.SlabStaFileKey()
                    AtuD = SIRCADdata.SLBsta(Srec).ATU
                Case EncodedStringTable.VoidStaFileKey()
                    AtuD = SIRCADdata.VOIDsta(Srec).HATU
            End Select

            If AtuD >= 9998.99999 Then
                ' This message uses its own prefix and middle text but shares the wall message's
                ' ending, and it is deduplicated in the same way.
                Dim myStr As String = EncodedStringTable.DecodeText304() + myFugoName + EncodedStringTable.DecodeText305() + AtuD.ToString + EncodedStringTable.DecodeText306()
                If Convertlog.Log.LogItem.Contains(myStr) = False Then
                    Convertlog.Log.AddMessage(myStr)
                End If
                CheckOK = False
            ElseIf AtuD < 1.0# Then
            End If
        End If
        Return CheckOK
    End Function
#End Region

End Class
