' Works out the start and end points and the sloped cross-section data for one girder solid,
' reading and writing the shared SIRCADdata state. The polygon's end points are first shifted by
' the converted origin. Unless the member's StaFile is one of the two excluded values or its
' LineID is 2302, each end is then moved onto a matching column from HashiraItemsB. Next, taType
' slots 1 to 3 are filled from the RGS widths and depths, the slots in use are marked visible from
' each solid's PointFlag digits, and ziku receives the axis name. Finally the haunch lengths
' LLL/RLL may be defaulted or rescaled, and for the DecodeTreeNameM axis with two RGS types the
' neighbouring RGhai cells choose stfile and the section data written back into RGS. Callers must
' pass a taType array that reaches index 3, because slots 1 to 3 are written whatever the input.
Imports System.Math
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>
    ''' 部材断面と部材位置のセット
    ''' </summary>
    ''' <param name="buzaiNum"></param>
    ''' <param name="CX"></param>
    ''' <param name="CY"></param>
    ''' <param name="CZ"></param>
    ''' <param name="CEX"></param>
    ''' <param name="CEY"></param>
    ''' <param name="CEZ"></param>
    ''' <param name="flr"></param>
    ''' <param name="stfile"></param>
    ''' <param name="ziku"></param>
    ''' <param name="taType"></param>
    ''' <param name="check"></param>
    Private Sub BuildSolidGeometry(ByVal buzaiNum As Integer, ByRef CX As Double, ByRef CY As Double, ByRef CZ As Double,
                                  ByRef CEX As Double, ByRef CEY As Double, ByRef CEZ As Double, ByVal flr As Integer,
                                  ByRef stfile As String, ByRef ziku As String, Optional ByRef taType() As HariDanmenStructure = Nothing, Optional ByVal check As Boolean = False)

        '確認
        'taType(0)・・・未定？
        'taType(1)・・・下面水平
        'taType(2)・・・左上がりがり勾配
        'taType(3)・・・右上がり勾配
        'taType(4)・・・上面水平

        stfile = ""

        ' The start point (SinS*) and end point (SinE*) are each shifted by the RevitData origin
        ' converted through ConvertTool.inch2mm; every later snap and the length TLen use these
        ' shifted values.
        CX = SIRCADdata.PolygonArrayNew(buzaiNum).SinSx + ConvertTool.inch2mm(RevitData.RevitOriginX)
        CY = SIRCADdata.PolygonArrayNew(buzaiNum).SinSy + ConvertTool.inch2mm(RevitData.RevitOriginY)
        CZ = SIRCADdata.PolygonArrayNew(buzaiNum).SinSz + ConvertTool.inch2mm(RevitData.RevitOriginZ)
        CEX = SIRCADdata.PolygonArrayNew(buzaiNum).SinEx + ConvertTool.inch2mm(RevitData.RevitOriginX)
        CEY = SIRCADdata.PolygonArrayNew(buzaiNum).SinEy + ConvertTool.inch2mm(RevitData.RevitOriginY)
        CEZ = SIRCADdata.PolygonArrayNew(buzaiNum).SinEz + ConvertTool.inch2mm(RevitData.RevitOriginZ)

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '内壁位置に柱のフランジ(スチフナー)が入っていた場合
        Dim haiti As Integer = SIRCADdata.PolygonArrayNew(buzaiNum).HaiRec
        ' Grid cell of the member's start (stx, sty) and end (enx, eny), read from RGH after
        ' AGhiRec and compared against the X/Y of each HashiraItemsB entry.
        Dim stx As Integer
        Dim sty As Integer
        Dim enx As Integer
        Dim eny As Integer
        ' staFLG and endFLG record whether an end was snapped in the first pass (column one level
        ' below, top point), so the second pass (same level, bottom point) runs only as a
        ' fallback.
        Dim staFLG As Boolean = False
        Dim endFLG As Boolean = False
        ' CTX/CTY receive the snapped plan point from CalcVertical and AA the matching height from
        ' CalcZpoint.
        Dim CTX As Double
        Dim CTY As Double
        Dim AA As Double

        '柱の勾配のための変数
        Dim CBX As Integer
        Dim CBY As Integer
        Dim CBZ As Integer
        Dim CBT As Integer
        Dim i As Integer

        'RGSの一時記憶変数
        Dim RGSTEMP As ScadSTAStructure.StaRecord
        ' Holds RGS as read before any section data is rewritten; the left/right parameter copies
        ' at the end take their source values from RGSTEMP.
        RGSTEMP = SIRCADdata.RGS

        '２２０９９ 追加
        'STAだけの場合、柱の位置を合わせる
        If SIRCADdata.PolygonArrayNew(buzaiNum).StaFile <> EncodedStringTable.Decode3504_12() AndAlso SIRCADdata.PolygonArrayNew(buzaiNum).StaFile <> EncodedStringTable.Decode3046_12() Then
            ' LineID 2302 also skips snapping.
            If SIRCADdata.PolygonArrayNew(buzaiNum).LineID <> 2302 Then

                '４１２１６　追加
                Call ScadTool.AGhiRec(haiti, CBX, CBY, CBZ, CBT)

                stx = SIRCADdata.RGH.STX
                sty = SIRCADdata.RGH.STY
                enx = SIRCADdata.RGH.ENX
                eny = SIRCADdata.RGH.ENY

                '横柱の場合、STA-YZとGHI-STAーyzもフランジを合わせる

                '**********************************************************
                If HashiraItemsB Is Nothing Then

                    ' With no column list yet, an empty one-element array is created and this call
                    ' does no snapping.
                    ReDim HashiraItemsB(0)

                Else

                    ' A first entry whose six CB/CT coordinates are all zero marks the list as
                    ' empty, so no snapping is done.
                    If HashiraItemsB(0).CBx = 0 And HashiraItemsB(0).CBy = 0 And HashiraItemsB(0).CBz = 0 _
                        And HashiraItemsB(0).CTx = 0 And HashiraItemsB(0).CTy = 0 And HashiraItemsB(0).CTz = 0 Then
                    Else
                        ' Start pass 1: a column at the start cell one level below (CBZ - 1)
                        ' supplies its top point CTx/CTy. CalcVertical derives CTX/CTY from that
                        ' point and the member's plan line, and CalcZpoint, with the end point
                        ' given first, gives the height AA there; the start is then replaced by
                        ' (CTX, CTY, AA).
                        For i = 0 To UBound(HashiraItemsB)

                            If HashiraItemsB(i).X = stx And HashiraItemsB(i).Y = sty And HashiraItemsB(i).Z = (CBZ - 1) Then

                                Call CalcFigure.CalcVertical(HashiraItemsB(i).CTx, HashiraItemsB(i).CTy, CX, CY, CEX, CEY, CTX, CTY)
                                Call CalcFigure.CalcZpoint(CEX, CEY, CEZ, CX, CY, CZ, CTX, CTY, AA)

                                CX = CTX
                                CY = CTY
                                CZ = AA

                                staFLG = True

                                ' Only the first matching entry is used; the jump also skips start
                                ' pass 2.
                                GoTo Gookei

                            End If
                        Next

                        If staFLG = False Then

                            ' Start pass 2, used only when pass 1 found nothing: a column at the
                            ' same level CBZ supplies its bottom point CBx/CBy instead.
                            For i = 0 To UBound(HashiraItemsB)

                                If HashiraItemsB(i).X = stx And HashiraItemsB(i).Y = sty And HashiraItemsB(i).Z = CBZ Then

                                    Call CalcFigure.CalcVertical(HashiraItemsB(i).CBx, HashiraItemsB(i).CBy, CX, CY, CEX, CEY, CTX, CTY)
                                    Call CalcFigure.CalcZpoint(CEX, CEY, CEZ, CX, CY, CZ, CTX, CTY, AA)

                                    CX = CTX
                                    CY = CTY
                                    CZ = AA

                                    GoTo Gookei

                                End If
                            Next

                        End If

' End pass, reached with or without a start match. CalcZpoint now gets the start point first, and
' that start may already be the snapped one, so the end is computed from the updated CX/CY/CZ.
Gookei:
                        For i = 0 To UBound(HashiraItemsB)

                            If HashiraItemsB(i).X = enx And HashiraItemsB(i).Y = eny And HashiraItemsB(i).Z = (CBZ - 1) Then

                                Call CalcFigure.CalcVertical(HashiraItemsB(i).CTx, HashiraItemsB(i).CTy, CX, CY, CEX, CEY, CTX, CTY)
                                Call CalcFigure.CalcZpoint(CX, CY, CZ, CEX, CEY, CEZ, CTX, CTY, AA)

                                CEX = CTX
                                CEY = CTY
                                CEZ = AA

                                endFLG = True

                                GoTo Gookei1

                            End If

                        Next

                        If endFLG = False Then
                            ' End fallback at the same level using the column's bottom point,
                            ' mirroring start pass 2.
                            For i = 0 To UBound(HashiraItemsB)

                                If HashiraItemsB(i).X = enx And HashiraItemsB(i).Y = eny And HashiraItemsB(i).Z = CBZ Then

                                    Call CalcFigure.CalcVertical(HashiraItemsB(i).CBx, HashiraItemsB(i).CBy, CX, CY, CEX, CEY, CTX, CTY)
                                    Call CalcFigure.CalcZpoint(CX, CY, CZ, CEX, CEY, CEZ, CTX, CTY, AA)

                                    CEX = CTX
                                    CEY = CTY
                                    CEZ = AA

                                    GoTo Gookei1

                                End If

                            Next
                        End If

                    End If

                End If
' Common exit for the end pass and for every case in which snapping was skipped.
Gookei1:
                '**********************************************************

            End If

        End If


        '下面水平
        taType(1).LBB = SIRCADdata.RGS.CBB
        ' Default slot data. Slot 1 uses the centre section at both ends with zero length, so its
        ' section does not change along the member. All three slots start hidden, and the
        ' PointFlag loop below turns on the ones in use.
        taType(1).LDD = SIRCADdata.RGS.CDD
        taType(1).RBB = SIRCADdata.RGS.CBB
        taType(1).RDD = SIRCADdata.RGS.CDD
        taType(1).Length = 0
        taType(1).Visible = False

        '左上がり勾配
        taType(2).LBB = SIRCADdata.RGS.LBB
        ' Slot 2 tapers from the left section to the centre over LLL.
        taType(2).LDD = SIRCADdata.RGS.LDD
        taType(2).RBB = SIRCADdata.RGS.CBB
        taType(2).RDD = SIRCADdata.RGS.CDD
        taType(2).Length = SIRCADdata.RGS.LLL
        taType(2).Visible = False

        '右上がり勾配
        taType(3).LBB = SIRCADdata.RGS.CBB
        ' Slot 3 tapers from the centre to the right section over RLL.
        taType(3).LDD = SIRCADdata.RGS.CDD
        taType(3).RBB = SIRCADdata.RGS.RBB
        taType(3).RDD = SIRCADdata.RGS.RDD
        taType(3).Length = SIRCADdata.RGS.RLL
        taType(3).Visible = False

        '20240514cpy
        Dim suu As Integer = SIRCADdata.PolygonArrayNew(buzaiNum).SolidNum
        ' Default axis name, kept unless some solid has position digit 1 or 2.
        ziku = EncodedStringTable.DecodeTreeNameM()

        For i = 1 To suu
            '確認
            '1/1000・・・部材の位置(1・・・下面水平 2・・・突上がり勾配 3・・・上面水平　4・・・つなぎ)
            '1/100・・・部材の断面形状（1・・・先細り台形　2・・・長方形　3・・・先広がり台形）
            '1/10・・・部材の断面形状（1・・・先細り台形　2・・・長方形　3・・・先広がり台形）
            '1/1・・・部材の勾配(断面形状)（1・・・片下がり　2・・・片上がり　3・・・山形）
            Dim nnn As Integer = CInt(SIRCADdata.PolygonArrayNew(buzaiNum).SolidN(i).PointFlag)
            ' PointFlag is split into decimal digits. For example, 1232 gives ichi 1, katati 2, t1
            ' 3 and t2 2; ziku becomes the Decode3824_2 value, slot 2 is shown with Yori from
            ' LSUIHEI, and t2 2 gives it the centre section at both ends. t1 is not used after
            ' this.
            Dim ichi As Integer = nnn \ 1000
            Dim katati As Integer = (nnn \ 100) Mod 10
            Dim t1 As Integer = (nnn \ 10) Mod 10
            Dim t2 As Integer = nnn Mod 10            '3（山形）・・・左右勾配

            '柱のスチフナーを抜く場合
            If check Then
                ' With check set, the slot comes from t2 instead, with 1 and 2 swapped: t2 1
                ' selects slot 2, t2 2 selects slot 1, and t2 3 stays at slot 3. The second test
                ' cannot undo the first, because t2 is not changed.
                katati = t2
                If t2 = 2 Then
                    katati = 1
                End If
                If t2 = 1 Then
                    'ｔ右勾配を左勾配に
                    katati = 2
                End If
            End If

            '追加 20130819
            If ichi = 1 Then
                ' Position 1 selects one axis name; position 2 selects another and moves a slot-2
                ' section into slot 3.
                ziku = EncodedStringTable.Decode3824_2()
            ElseIf ichi = 2 Then
                ziku = EncodedStringTable.DecodeTreeNameM2()
                If katati = 2 Then
                    katati = 3
                End If
            End If

            ' A member made of a single solid with any nonzero position digit is forced into slot
            ' 2.
            If ichi > 0 AndAlso SIRCADdata.PolygonArrayNew(buzaiNum).SolidNum = 1 Then
                katati = 2
            End If

            ' katati indexes taType directly, so a digit past the array's upper bound raises an
            ' IndexOutOfRangeException, and 0 addresses slot 0.
            taType(katati).Visible = True
            ' Only the sloped slots carry a Yori value: slot 2 takes RGH.LSUIHEI and slot 3 takes
            ' RGH.RSUIHEI.
            Select Case katati
                Case 2
                    taType(katati).Yori = SIRCADdata.RGH.LSUIHEI
                Case 3
                    taType(katati).Yori = SIRCADdata.RGH.RSUIHEI
            End Select

            ' t2 overrides the slot's end sections: 1 runs left to centre, 2 stays at the centre,
            ' and 3 runs centre to right. For example, t2 2 in slot 3 makes that slope a
            ' constant-section piece.
            Select Case t2
                Case 1
                    taType(katati).LBB = SIRCADdata.RGS.LBB
                    taType(katati).LDD = SIRCADdata.RGS.LDD
                    taType(katati).RBB = SIRCADdata.RGS.CBB
                    taType(katati).RDD = SIRCADdata.RGS.CDD
                Case 2
                    taType(katati).LBB = SIRCADdata.RGS.CBB
                    taType(katati).LDD = SIRCADdata.RGS.CDD
                    taType(katati).RBB = SIRCADdata.RGS.CBB
                    taType(katati).RDD = SIRCADdata.RGS.CDD
                Case 3
                    taType(katati).LBB = SIRCADdata.RGS.CBB
                    taType(katati).LDD = SIRCADdata.RGS.CDD
                    taType(katati).RBB = SIRCADdata.RGS.RBB
                    taType(katati).RDD = SIRCADdata.RGS.RDD
            End Select


        Next

        '断面情報が中央断面だけのとき
        If SIRCADdata.RGS.CBB = SIRCADdata.RGS.LBB AndAlso SIRCADdata.RGS.CBB = SIRCADdata.RGS.RBB Then
            ' When the left, centre and right widths and depths are all equal, the member is
            ' treated as constant: the axis returns to the default and only slot 1 is shown,
            ' whatever the loop chose.
            If SIRCADdata.RGS.CDD = SIRCADdata.RGS.LDD AndAlso SIRCADdata.RGS.CDD = SIRCADdata.RGS.RDD Then
                '下面水平
                ziku = EncodedStringTable.DecodeTreeNameM()

                taType(1).Visible = True
                taType(2).Visible = False
                taType(3).Visible = False
            End If
        End If

        '下段が１ヶ所左Ｒ変形、中AMSO
        If SIRCADdata.RGS.Type = EncodedStringTable.DecodeTypeAms() Then
            ' For the DecodeTypeAms type on the default axis, slot 2 takes slot 1's current ends,
            ' which the loop may have changed, and slot 1 is reset to the centre section.
            If ziku = EncodedStringTable.DecodeTreeNameM() Then
                '勾配左
                taType(2).LBB = taType(1).LBB
                taType(2).LDD = taType(1).LDD
                taType(2).RBB = taType(1).RBB
                taType(2).RDD = taType(1).RDD
                '下面水平
                taType(1).LBB = SIRCADdata.RGS.CBB
                taType(1).LDD = SIRCADdata.RGS.CDD
                taType(1).RBB = SIRCADdata.RGS.CBB
                taType(1).RDD = SIRCADdata.RGS.CDD
            End If
        End If
        '下段が１ヶ所右Ｌ変形、中MSO
        If SIRCADdata.RGS.Type = EncodedStringTable.DecodeTypeMs() Then
            ' For the DecodeTypeMs type on a non-default axis with both haunch lengths zero, the
            ' member collapses to slot 1 alone with the centre section.
            If ziku <> EncodedStringTable.DecodeTreeNameM() Then
                If (SIRCADdata.RGS.LLL = 0.0F) AndAlso (SIRCADdata.RGS.RLL = 0.0F) Then
                    taType(1).LBB = SIRCADdata.RGS.CBB
                    taType(1).LDD = SIRCADdata.RGS.CDD
                    taType(1).RBB = SIRCADdata.RGS.CBB
                    taType(1).RDD = SIRCADdata.RGS.CDD
                    taType(1).Visible = True
                    taType(2).Visible = False
                    taType(3).Visible = False

                End If
            End If
        End If

        Dim TLen As Double

        ' Straight 3D distance between the possibly snapped ends.
        TLen = Sqrt((CX - CEX) * (CX - CEX) + (CY - CEY) * (CY - CEY) + (CZ - CEZ) * (CZ - CEZ))

        ' With DELNG zero and a type other than DecodeTypeA, each zero haunch length defaults to a
        ' quarter of TLen. For example, TLen 8000 gives LLL = RLL = 2000, which sum to half the
        ' span and so do not trigger the rescale below.
        If SIRCADdata.RGH.DELNG = 0.0F Then

            If SIRCADdata.RGS.Type <> EncodedStringTable.DecodeTypeA() Then

                ' 左の長さが0の時
                If SIRCADdata.RGS.LLL = 0.0F Then
                    SIRCADdata.RGS.LLL = TLen / 4
                End If

                ' 右の長さが0の時
                If SIRCADdata.RGS.RLL = 0.0F Then
                    SIRCADdata.RGS.RLL = TLen / 4
                End If

            End If

        End If

        '20230321add
        If SIRCADdata.RGH.DELNG = 0.0F AndAlso SIRCADdata.RGS.LLL > 0.0F AndAlso SIRCADdata.RGS.RLL > 0.0F AndAlso _
            (SIRCADdata.RGS.LLL + SIRCADdata.RGS.RLL - TLen) > -0.00001 Then
            ' When the two haunches together reach TLen (within 1e-5), TLen is split in the ratio
            ' LLL:RLL and 100 is taken from each share. For example, TLen 6000, LLL 4000 and RLL
            ' 2000 give len1 4000, so LLL becomes 3900 and RLL 1900.
            Dim len1 As Double
            len1 = TLen * SIRCADdata.RGS.LLL / (SIRCADdata.RGS.LLL + SIRCADdata.RGS.RLL)
            SIRCADdata.RGS.LLL = len1 - 100
            SIRCADdata.RGS.RLL = (TLen - len1) - 100
        End If

        '下段が１ヶ所左Ｒ変形、中MSO
        Dim stx1 As Integer
        Dim sty1 As Integer
        Dim stz1 As Integer
        Dim enx1 As Integer
        Dim eny1 As Integer
        Dim enz1 As Integer
        ' Grid ends of the member on floor flr; these index RGhai for the neighbour checks below.
        stx1 = SIRCADdata.RGH.STX
        sty1 = SIRCADdata.RGH.STY
        stz1 = flr
        enx1 = SIRCADdata.RGH.ENX
        eny1 = SIRCADdata.RGH.ENY
        enz1 = flr
        Dim solidPointNum As Integer = 0
        Dim staHai As Boolean = False
        Dim endHai As Boolean = False
        Dim staHaiS As Boolean = False
        Dim endHaiS As Boolean = False

        ' solidPointNum is 1 when start and end share the X grid line (the member runs along Y)
        ' and 0 otherwise. It picks both RGhai's last index and which neighbour cells are checked.
        If stx1 = enx1 Then
            solidPointNum = 1
        Else
            solidPointNum = 0
        End If

        ' The neighbour-dependent rewrite applies only on the default axis and only to the two RGS
        ' types DecodeText326 and DecodeText344.
        If ziku = EncodedStringTable.DecodeTreeNameM() Then

            If SIRCADdata.RGS.Type = EncodedStringTable.DecodeText326() OrElse SIRCADdata.RGS.Type = EncodedStringTable.DecodeText344() Then

                If solidPointNum = 1 Then '、縦材の上面と同じに生成

                    ' In an RGhai cell, zero STX, STY, ENX and ENY together mean no member is
                    ' there. At the last Y line (eny1 = Nspy + 1), only the cell before the start
                    ' (sty1 - 1) is checked and endHai stays False. At the first line (sty1 = 1),
                    ' only the end cell is checked and staHai stays False.
                    If eny1 = SIRCADdata.Nspy + 1 Then

                        If SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).STY = 0 AndAlso
                                SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).ENY = 0 Then
                            endHai = False
                            staHai = False
                        Else
                            endHai = False
                            staHai = True
                        End If

                    ElseIf sty1 = 1 Then

                        If SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).STY = 0 AndAlso
                                SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).ENY = 0 Then
                            endHai = False
                            staHai = False
                        Else
                            endHai = True
                            staHai = False
                        End If

                    Else
                        '確認015年02月03日追記

                        '先付柱の下部に縦壁がきている場合
                        If SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).STY = 0 AndAlso
                            SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(stx1, sty1 - 1, flr, solidPointNum).ENY = 0 Then
                            staHai = False
                        Else
                            staHai = True
                        End If

                        '先付柱の上部に縦壁がきている場合
                        If SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).STY = 0 AndAlso
                            SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(enx1, eny1, flr, solidPointNum).ENY = 0 Then
                            endHai = False
                        Else
                            endHai = True
                        End If

                    End If

                    ' Both neighbours present: slot 2 runs from the right section to the centre
                    ' and slot 3 from the centre to the right section, and both take RLL, so the
                    ' two ends are built the same way.
                    If staHai AndAlso endHai Then
                        stfile = EncodedStringTable.Decode23630_6()
                        '下段が１ヶ所右Ｒ変形、中AMSO
                        taType(2).LBB = SIRCADdata.RGS.RBB
                        taType(2).LDD = SIRCADdata.RGS.RDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.RBB
                        taType(3).RDD = SIRCADdata.RGS.RDD
                        taType(2).Length = SIRCADdata.RGS.RLL
                        taType(3).Length = SIRCADdata.RGS.RLL

                    ElseIf staHai AndAlso Not endHai Then
                        stfile = EncodedStringTable.Decode14350_6()
                        '下段が１ヶ所右Rの右開斜面の壁が付く場合
                        taType(2).LBB = SIRCADdata.RGS.RBB
                        taType(2).LDD = SIRCADdata.RGS.RDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.LBB
                        taType(3).RDD = SIRCADdata.RGS.LDD

                    ElseIf Not staHai AndAlso endHai Then
                        stfile = EncodedStringTable.Decode23488_6()
                        'Ｒのを長くする
                        taType(2).LBB = SIRCADdata.RGS.LBB
                        taType(2).LDD = SIRCADdata.RGS.LDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.RBB
                        taType(3).RDD = SIRCADdata.RGS.RDD
                        taType(2).Length = SIRCADdata.RGS.LLL
                        taType(3).Length = SIRCADdata.RGS.RLL

                    ElseIf Not staHai AndAlso Not endHai Then
                        stfile = EncodedStringTable.Decode23478_6()
                        taType(2).LBB = SIRCADdata.RGS.LBB
                        taType(2).LDD = SIRCADdata.RGS.LDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.LBB
                        taType(3).RDD = SIRCADdata.RGS.LDD
                    End If

                Else
                    ' X-running member: at the first X line (stx1 = 1), only the cell at the end
                    ' is checked; at the last (enx1 = Nspx + 1), only the cell before the start
                    ' (stx1 - 1); in between, both are checked.
                    If stx1 = 1 Then
                        If SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).STY = 0 AndAlso
                            SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).ENY = 0 Then
                            staHaiS = False
                            endHaiS = False
                        Else
                            staHaiS = False
                            endHaiS = True
                        End If
                    ElseIf enx1 = SIRCADdata.Nspx + 1 Then
                        'add20240702
                        If SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).STY = 0 AndAlso SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).ENY = 0 Then
                            staHaiS = False
                            endHaiS = False
                        Else
                            staHaiS = True
                            endHaiS = False
                        End If
                    Else
                        '確認015年02月03日追記

                        '先付柱の右側に縦壁がきている場合
                        If SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).STY = 0 AndAlso
                            SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(enx1, sty1, flr, solidPointNum).ENY = 0 Then
                            endHaiS = False
                        Else
                            endHaiS = True
                        End If

                        '先付柱の左側に縦壁がきている場合
                        If SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).STX = 0 AndAlso SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).STY = 0 AndAlso
                            SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).ENX = 0 AndAlso SIRCADdata.RGhai(stx1 - 1, sty1, flr, solidPointNum).ENY = 0 Then
                            staHaiS = False
                        Else
                            staHaiS = True
                        End If
                    End If

                    ' Same four section layouts as the Y-running case, except that here every case
                    ' also sets the lengths. Start only uses RLL for slot 2 and LLL for slot 3,
                    ' and the no-neighbour case uses LLL for both.
                    If staHaiS AndAlso endHaiS Then
                        stfile = EncodedStringTable.Decode23630_6()
                        '下段が１ヶ所右Ｒ変形、中AMSO
                        taType(2).LBB = SIRCADdata.RGS.RBB
                        taType(2).LDD = SIRCADdata.RGS.RDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.RBB
                        taType(3).RDD = SIRCADdata.RGS.RDD
                        taType(2).Length = SIRCADdata.RGS.RLL
                        taType(3).Length = SIRCADdata.RGS.RLL
                    ElseIf staHaiS AndAlso Not endHaiS Then
                        stfile = EncodedStringTable.Decode14350_6()
                        '下段が１ヶ所右Rの右開斜面の壁が付く場合
                        taType(2).LBB = SIRCADdata.RGS.RBB
                        taType(2).LDD = SIRCADdata.RGS.RDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.LBB
                        taType(3).RDD = SIRCADdata.RGS.LDD
                        taType(2).Length = SIRCADdata.RGS.RLL
                        taType(3).Length = SIRCADdata.RGS.LLL
                    ElseIf Not staHaiS AndAlso endHaiS Then
                        stfile = EncodedStringTable.Decode23488_6()
                        taType(2).LBB = SIRCADdata.RGS.LBB
                        taType(2).LDD = SIRCADdata.RGS.LDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.RBB
                        taType(3).RDD = SIRCADdata.RGS.RDD
                        taType(2).Length = SIRCADdata.RGS.LLL
                        taType(3).Length = SIRCADdata.RGS.RLL
                    ElseIf Not staHaiS AndAlso Not endHaiS Then
                        stfile = EncodedStringTable.Decode23478_6()
                        taType(2).LBB = SIRCADdata.RGS.LBB
                        taType(2).LDD = SIRCADdata.RGS.LDD
                        taType(2).RBB = SIRCADdata.RGS.CBB
                        taType(2).RDD = SIRCADdata.RGS.CDD
                        taType(3).LBB = SIRCADdata.RGS.CBB
                        taType(3).LDD = SIRCADdata.RGS.CDD
                        taType(3).RBB = SIRCADdata.RGS.LBB
                        taType(3).RDD = SIRCADdata.RGS.LDD
                        taType(2).Length = SIRCADdata.RGS.LLL
                        taType(3).Length = SIRCADdata.RGS.LLL
                    End If
                End If


                ' Writes the slots back into RGS. CBB and CDD are assigned several times in turn,
                ' so the values that remain are those from slot 3's left end, written last.
                SIRCADdata.RGS.CBB = taType(1).LBB
                SIRCADdata.RGS.CDD = taType(1).LDD
                SIRCADdata.RGS.CBB = taType(1).RBB
                SIRCADdata.RGS.CDD = taType(1).RDD
                taType(1).Length = 0

                ' LLL becomes slot 2's length and RLL slot 3's length; slot 1 contributes no
                ' length.
                SIRCADdata.RGS.LBB = taType(2).LBB
                SIRCADdata.RGS.LDD = taType(2).LDD
                SIRCADdata.RGS.CBB = taType(2).RBB
                SIRCADdata.RGS.CDD = taType(2).RDD
                SIRCADdata.RGS.LLL = taType(2).Length

                SIRCADdata.RGS.CBB = taType(3).LBB
                SIRCADdata.RGS.CDD = taType(3).LDD
                SIRCADdata.RGS.RBB = taType(3).RBB
                SIRCADdata.RGS.RDD = taType(3).RDD
                SIRCADdata.RGS.RLL = taType(3).Length

                ' Side parameters follow stfile. With Decode23630_6, the left side takes the right
                ' values from RGSTEMP. With Decode14350_6, left and right are exchanged. With
                ' Decode23488_6, nothing changes. With Decode23478_6, the right side takes the
                ' left values.
                If stfile = EncodedStringTable.Decode23630_6() Then
                    SIRCADdata.RGS.LFKEI = RGSTEMP.RFKEI
                    SIRCADdata.RGS.LHKEI = RGSTEMP.RHKEI
                    SIRCADdata.RGS.LTEK = RGSTEMP.RTEK
                    SIRCADdata.RGS.LSTRK = RGSTEMP.RSTRK
                    SIRCADdata.RGS.LSTRT = RGSTEMP.RSTRT
                    SIRCADdata.RGS.LSTRP = RGSTEMP.RSTRP
                    SIRCADdata.RGS.L3TK = RGSTEMP.R3TK
                    SIRCADdata.RGS.LSTRTN = RGSTEMP.RSTRTN
                    SIRCADdata.RGS.LSTRTS = RGSTEMP.RSTRTS

                ElseIf stfile = EncodedStringTable.Decode14350_6() Then
                    SIRCADdata.RGS.LFKEI = RGSTEMP.RFKEI
                    SIRCADdata.RGS.LHKEI = RGSTEMP.RHKEI
                    SIRCADdata.RGS.LTEK = RGSTEMP.RTEK
                    SIRCADdata.RGS.LSTRK = RGSTEMP.RSTRK
                    SIRCADdata.RGS.LSTRT = RGSTEMP.RSTRT
                    SIRCADdata.RGS.LSTRP = RGSTEMP.RSTRP
                    SIRCADdata.RGS.L3TK = RGSTEMP.R3TK
                    SIRCADdata.RGS.LSTRTN = RGSTEMP.RSTRTN
                    SIRCADdata.RGS.LSTRTS = RGSTEMP.RSTRTS
                    SIRCADdata.RGS.RFKEI = RGSTEMP.LFKEI
                    SIRCADdata.RGS.RHKEI = RGSTEMP.LHKEI
                    SIRCADdata.RGS.RTEK = RGSTEMP.LTEK
                    SIRCADdata.RGS.RSTRK = RGSTEMP.LSTRK
                    SIRCADdata.RGS.RSTRT = RGSTEMP.LSTRT
                    SIRCADdata.RGS.RSTRP = RGSTEMP.LSTRP
                    SIRCADdata.RGS.R3TK = RGSTEMP.L3TK
                    SIRCADdata.RGS.RSTRTN = RGSTEMP.LSTRTN
                    SIRCADdata.RGS.RSTRTS = RGSTEMP.LSTRTS
                ElseIf stfile = EncodedStringTable.Decode23488_6() Then
                ElseIf stfile = EncodedStringTable.Decode23478_6() Then
                    SIRCADdata.RGS.RFKEI = RGSTEMP.LFKEI
                    SIRCADdata.RGS.RHKEI = RGSTEMP.LHKEI
                    SIRCADdata.RGS.RTEK = RGSTEMP.LTEK
                    SIRCADdata.RGS.RSTRK = RGSTEMP.LSTRK
                    SIRCADdata.RGS.RSTRT = RGSTEMP.LSTRT
                    SIRCADdata.RGS.RSTRP = RGSTEMP.LSTRP
                    SIRCADdata.RGS.R3TK = RGSTEMP.L3TK
                    SIRCADdata.RGS.RSTRTN = RGSTEMP.LSTRTN
                    SIRCADdata.RGS.RSTRTS = RGSTEMP.LSTRTS
                End If

            End If
        End If

    End Sub

End Class
