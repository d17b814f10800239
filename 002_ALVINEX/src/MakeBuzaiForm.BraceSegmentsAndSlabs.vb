' Resolves the Revit family type for a steel member, computes the endpoint coordinates used to
' place it, and converts a slab or floor record into Revit floors when the record lies in the
' conversion area. GetOrCreateFamilySymbol picks a family from the section code in VBS.KEI and
' loads it if the document lacks it. It then finds or duplicates the type named from
' Tnam.Z(typeIndex) and the mark, and copies the VBS.PP values into the ByRef typeParam.
' ApplyFloorParams reads the solids of PolygonArrayNew(polyIndex) to produce one or two pairs of
' top and bottom points. ConvertHaiLayer locates the record, tests it against the conversion area,
' and then calls GetOrCreateFloorType and BuildFloors in that order. The methods share form-level
' state such as VBS, PolygonArrayNew, ParamSetIds and the conversion log.
Option Explicit On

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the FamilySymbol for the member at polyIndex. It returns Nothing when the family
    ''' cannot be loaded, the type cannot be duplicated, or a difference run is interrupted.
    ''' typeParam is filled as a side effect, and its OriFamName is set before any of those failures
    ''' can occur.
    ''' </summary>
    Private Function GetOrCreateFamilySymbol(ByVal doc As Document, ByVal polyIndex As Integer, ByVal typeIndex As Integer,
                        ByRef typeParam As VVV_TypeParam) As FamilySymbol
        'タイプ名称集を参照して名称によりメンバーを作成する 2009/06/30

        Dim fugo As String = MyboxLib.NoSpc(PolygonArrayNew(polyIndex).FgoName) '符号．HV工区を除いた符号
        Dim typeName As String = ""  '族及びタイプに付す名称 2009/06/30
        Dim prefix As String = ""
        ' The prefix is the text after the first separator in Tnam.Z(typeIndex); if the separator
        ' is absent, IndexOf gives -1 and the whole entry is used. When nothing follows the
        ' separator, a default prefix is built from two fixed strings placed around typeIndex, so
        ' type 3 gets the first string, then "3", then the closing string.
        If Tnam.Z(typeIndex).Substring(Tnam.Z(typeIndex).IndexOf(EncodedStringTable.DecodeAt74Len2) + 1) = "" Then
            prefix = EncodedStringTable.DecodeText256 & typeIndex.ToString & EncodedStringTable.З
        Else
            prefix = Tnam.Z(typeIndex).Substring(Tnam.Z(typeIndex).IndexOf(EncodedStringTable.DecodeAt74Len2) + 1)
        End If
        If IsLastFlagSet Then
            ' With IsLastFlagSet, every occurrence of StripText is removed from the prefix.
            prefix = prefix.Replace(StripText, "")
        End If

        If ConvFugoFlag Then '変換フラグ 2009/06/15
            'A符号を使用するとき付属番号にA付きが存在するとき接頭文字を削除する
            fugo = FindOriginalFugo(BuzaiFlag, typeIndex.ToString, fugo)
            ' FindOriginalFugo may return an empty string, and the mark then falls back to the
            ' space-stripped FgoName.
            If fugo = "" Then fugo = MyboxLib.NoSpc(PolygonArrayNew(polyIndex).FgoName)
        End If
        ' The type name is the prefix followed by the mark, and it is later matched against
        ' existing type names with case-sensitive String.Equals.
        typeName = prefix & fugo

        Dim familyName As String = ""  '形状毎のファミリ名称 2009/06/30

        Dim isNewType As Boolean
        Dim symbolIds As ISet(Of Autodesk.Revit.DB.ElementId)
        Dim symbol As FamilySymbol
        Dim targetSymbol As FamilySymbol
        Dim found As Boolean
        ' The family is chosen from the section code in VBS.KEI, and a code matching no case
        ' leaves familyName empty. For the DecodeText327 code the choice depends on proportions:
        ' with PP1 = 200, a PP2 of 100 or more selects the first family and a PP2 of 99 selects
        ' the second.
        Select Case VBS.KEI
            Case EncodedStringTable.Ц
                familyName = EncodedStringTable.Decode28748_24
            Case EncodedStringTable.я
                familyName = EncodedStringTable.Decode28480_24
            Case EncodedStringTable.Decode28376_4
                familyName = EncodedStringTable.Decode28354_26
            Case EncodedStringTable.џ
                familyName = EncodedStringTable.Decode28118_24
            Case EncodedStringTable.Decode14284_4
                familyName = EncodedStringTable.Decode27960_26
            Case EncodedStringTable.DecodeAt124Len2
                familyName = EncodedStringTable.Decode27846_24
            Case EncodedStringTable.DecodeAt96Len2
                familyName = EncodedStringTable.Decode27554_24
                VBS.PP1 = VBS.PP1 'ブレース使用は全てH形鋼 2010/03/16
            Case EncodedStringTable.DecodeText327
                If VBS.PP2 >= VBS.PP1 / 2 Then
                    familyName = EncodedStringTable.Decode27554_24 'H形鋼を書き込む
                    VBS.PP1 = VBS.PP1 'ブレース使用は全てH形鋼 2010/03/16
                Else
                    familyName = EncodedStringTable.Decode27406_24 '縦方向丸鋼を書き込む
                End If
            Case EncodedStringTable.DecodeAt94Len2
                familyName = EncodedStringTable.Decode27090_24
            Case EncodedStringTable.Decode268_4
                familyName = EncodedStringTable.Decode27090_26
        End Select
        typeParam.OriFamName = familyName '読み込み前にエラーのときコールされる場合を考慮する 2017/03/06

        ' The fallback below compares the mapped name against the unmapped name stored in
        ' OriFamName just above.
        familyName = Commons.MapFamilyName(familyName) '鉄骨ファイルの使用開始前にコールしパスを指定する

        ' MappingReady is cleared on every call and set True only when the mapped family is absent
        ' and its name differs from the unmapped one.
        Commons.MappingReady = False 'デフォルトは正常条件 2017/03/06

        Dim familyFile As String = FamilyPath & EncodedStringTable.Decode26938_10 & familyName & EncodedStringTable.DecodeText159
        '基準との比較を行ったのち既存の場合コメント行にメッセージを残す 2017/03/06
        Dim targetFamily As Family = RevitUtils.GetFamily(doc, familyName)
        If targetFamily Is Nothing Then
            If typeParam.OriFamName <> familyName Then
                Commons.MappingReady = True   '不一致中 2017/03/06
                Dim Msg As String = EncodedStringTable.DecodeText160 & familyName & EncodedStringTable.Decode10282_30 & typeParam.OriFamName & EncodedStringTable.Decode9950_16
                ' The mismatch message is written only if the log does not already hold it, so
                ' many members of one family log it once.
                If Not Convertlog.Log.LogItem.Contains(Msg) Then Convertlog.Log.wm(Msg)
            End If
            familyName = typeParam.OriFamName '公開版に合わせたファイル名称を得る 2017/03/06
            familyFile = FamilyPath & EncodedStringTable.Decode26938_10 & familyName & EncodedStringTable.DecodeText159
            targetFamily = RevitUtils.GetFamily(doc, familyName)
            If targetFamily Is Nothing Then
                ' If LoadFamily returns False, or the family still cannot be found by name after
                ' loading, the name and file path are logged and the call ends with Nothing.
                If doc.LoadFamily(familyFile) = False Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText160 & familyName & EncodedStringTable.Ь & familyFile) : Return Nothing
                End If
                targetFamily = RevitUtils.GetFamily(doc, familyName)
                If targetFamily Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText161 & familyName & EncodedStringTable.Ь & familyFile) : Return Nothing
                End If
                Convertlog.Log.wm(String.Format(EncodedStringTable.Decode26812_28, EncodedStringTable.Decode25072_14) & familyName & EncodedStringTable.Ь & familyFile)
            End If
        End If
        isNewType = False  '新規のタイプ作成フラグ 2017/02/15
        symbolIds = targetFamily.GetFamilySymbolIds()
        symbol = Nothing
        targetSymbol = Nothing
        found = False
        ' Types are matched by exact name. When no match exists, symbol holds the last type
        ' enumerated, and that type is duplicated under typeName so the new type starts from its
        ' values.
        For Each symbolId As ElementId In symbolIds
            symbol = TryCast(doc.GetElement(symbolId), FamilySymbol)
            If symbol.Name.Equals(typeName) = True Then
                found = True : targetSymbol = symbol : Exit For
            End If
        Next
        If found = False Then
            '新規のタイプ作成 2008/03/13
            'タイプオブジェクトとして複製する
            targetSymbol = DirectCast(symbol.Duplicate(typeName), FamilySymbol)
            ' isNewType is passed to ApplySymbolParameters, and it also forces the material to be
            ' written below.
            isNewType = True   '新規作成する 2017/02/15
            If targetSymbol Is Nothing Then
                Convertlog.Log.wm(EncodedStringTable.DecodeText160 & targetFamily.Name & EncodedStringTable.Ь & typeName) : Return Nothing
            End If
            Convertlog.Log.wm(EncodedStringTable.Decode24944_48 & targetFamily.Name & EncodedStringTable.Ь & typeName)
        End If
        '1度書き込んでいればParamSetIdsに登録する 2016/03/22
        If ParamSetIds.Contains(targetSymbol.Id) Then
        Else
            ' ParamSetIds receives each type id at most once, whether the type was found or
            ' duplicated.
            ParamSetIds.Add(targetSymbol.Id)
        End If
        typeParam.fgo = fugo  '符号をFgoタイプパラメータに付す
        ' typeParam takes the current VBS.PP values. A PP5 of 0 is replaced by 0.5 in VBS itself
        ' before it is copied, so later readers of VBS.PP5 also see 0.5.
        typeParam.P1 = VBS.PP1 : typeParam.P2 = VBS.PP2 : typeParam.P3 = VBS.PP3 : typeParam.P4 = VBS.PP4
        'add default 0.5m 2009/10/22
        If VBS.PP5 = 0 Then VBS.PP5 = 0.5
        typeParam.P5 = VBS.PP5
        typeParam.SectionType = VBS.KEI
        ' Parameters and material are written only in Difference mode, and only when the brace
        ' filter does not exclude the upper-cased type name. In the other modes the symbol is
        ' returned without parameter writes here.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If Not IsInFilterList(DiffIndex.Brace, typeName.ToUpper, typeIndex) Then
                ApplySymbolParameters(targetSymbol, Nothing, typeParam, isNewType)
                '材料名称を設定する 2024/10/22
                Dim materialIndex As Integer = GetSteelMaterialIndex(polyIndex, DiffIndex.Brace, -1, True) '符号種別ADD 2024/12/11
                ' The material is written when ConvertFlags(6) is set or the type was just
                ' created, so an existing type keeps its material unless that flag is on.
                If ConvertFlags(6) OrElse isNewType Then RevitUtils.SetParameter_Steel2(targetSymbol, materialIndex)
            End If
            ' A False from ShouldProcessChecks makes the call return Nothing, even though the type
            ' may already have been created and registered in ParamSetIds.
            If Not ShouldProcessChecks() Then
                Return Nothing '差分中断
            End If
        End If
        Return targetSymbol

    End Function
    ''' <summary>
    ''' Returns two point pairs in the ByRef arguments: top and bottom for the first half, and top
    ''' and bottom for the second half, all already shifted by the Revit origin. hasSecondHalf tells
    ''' the caller whether the second pair was computed from solids.
    ''' </summary>
    Private Sub ApplyFloorParams(ByVal polyIndex As Integer, _
                  ByRef topX1 As Double, ByRef topY1 As Double, ByRef topZ1 As Double, ByRef botX1 As Double, _
                  ByRef botY1 As Double, ByRef botZ1 As Double, ByRef topX2 As Double, ByRef topY2 As Double, _
                  ByRef topZ2 As Double, ByRef botX2 As Double, ByRef botY2 As Double, ByRef botZ2 As Double, _
               ByRef hasSecondHalf As Boolean)
        '各ソリッドエレメントを作成する始終点座標を得る

        Dim solidCount As Integer = PolygonArrayNew(polyIndex).SolidNum
        Dim halfCount As Integer
        Dim lastSolid As Integer = solidCount
        Dim solidIdx As Integer = 0
        Dim pointIdx As Integer = 0
        Dim pointCount As Integer = 0
        Dim endSolid As Integer

        ' pointCount is the divisor for the averaging branch and depends only on VBS.KEI, not on
        ' how many solids are summed; for example, 12 matches three solids times four points.
        Select Case VBS.KEI
            Case EncodedStringTable.DecodeAt124Len2, EncodedStringTable.Decode268_4, EncodedStringTable.я
                pointCount = 12
            Case EncodedStringTable.DecodeAt94Len2
                pointCount = 16
            Case EncodedStringTable.џ
                pointCount = 8
            Case EncodedStringTable.Decode14284_4
                pointCount = 16
            Case EncodedStringTable.Decode28376_4
                pointCount = 24
            Case EncodedStringTable.Ц
                pointCount = 20
        End Select

        ' Patterns in the first case treat all solids as one member, and other patterns split them
        ' into two halves. CInt rounds half to even, so 5 solids give halfCount 2 and 7 solids
        ' give 4.
        Select Case VBS.Pat
            Case EncodedStringTable.џ, EncodedStringTable.DecodeAt96Len2
                hasSecondHalf = False
                halfCount = solidCount
            Case Else
                hasSecondHalf = True
                halfCount = CInt(solidCount / 2)
        End Select

        endSolid = 0
        Select Case VBS.KEI
            ' For these two codes the points are taken directly rather than averaged: points 1 and
            ' 2 of solid 1 form the first pair, and the same points of solid 2 or solid 3 form the
            ' second pair.
            Case EncodedStringTable.DecodeAt96Len2, EncodedStringTable.DecodeText327    'ブレース、丸鋼
                If VBS.KEI = EncodedStringTable.DecodeAt96Len2 Then
                    endSolid = 2
                Else
                    endSolid = 3
                End If
                '前半の上フランジの座標
                topX1 = PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).X
                topY1 = PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).Y
                topZ1 = PolygonArrayNew(polyIndex).SolidN(1).XYZ(1).z
                '前半の下フランジの座標
                botX1 = PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).X
                botY1 = PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).Y
                botZ1 = PolygonArrayNew(polyIndex).SolidN(1).XYZ(2).z
                If hasSecondHalf Then
                    '後半の上フランジの座標
                    topX2 = PolygonArrayNew(polyIndex).SolidN(endSolid).XYZ(1).X
                    topY2 = PolygonArrayNew(polyIndex).SolidN(endSolid).XYZ(1).Y
                    topZ2 = PolygonArrayNew(polyIndex).SolidN(endSolid).XYZ(1).z
                    '後半の下フランジの座標
                    botX2 = PolygonArrayNew(polyIndex).SolidN(endSolid).XYZ(2).X
                    botY2 = PolygonArrayNew(polyIndex).SolidN(endSolid).XYZ(2).Y
                    botZ2 = PolygonArrayNew(polyIndex).SolidN(endSolid).XYZ(2).z
                End If
            Case Else
                solidIdx = 0
                ' The sums are added onto the incoming ByRef values, so callers must pass zeros.
                ' Points 1 to 4 of each solid count as top and points 5 to 8 as bottom.
                For solidIdx = 1 To halfCount
                    For pointIdx = 1 To 4
                        topX1 = topX1 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).X
                        topY1 = topY1 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).Y
                        topZ1 = topZ1 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).z
                    Next
                    For pointIdx = 5 To 8
                        botX1 = botX1 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).X
                        botY1 = botY1 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).Y
                        botZ1 = botZ1 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).z
                    Next
                Next
                ' With pointCount 12 and halfCount 3, twelve top points are summed and divided by
                ' 12, which gives their mean position.
                topX1 = topX1 / pointCount '集計数で平均する 2009/05/28
                topY1 = topY1 / pointCount
                topZ1 = topZ1 / pointCount
                botX1 = botX1 / pointCount
                botY1 = botY1 / pointCount
                botZ1 = botZ1 / pointCount
                If hasSecondHalf Then
                    '4部材の時は位置を半分にズラス
                    solidIdx = 0
                    ' The second half runs from halfCount + 1 to the last solid, so with 7 solids
                    ' it covers solids 5 to 7.
                    For solidIdx = halfCount + 1 To lastSolid
                        For pointIdx = 1 To 4
                            topX2 = topX2 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).X
                            topY2 = topY2 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).Y
                            topZ2 = topZ2 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).z
                        Next
                        For pointIdx = 5 To 8
                            botX2 = botX2 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).X
                            botY2 = botY2 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).Y
                            botZ2 = botZ2 + PolygonArrayNew(polyIndex).SolidN(solidIdx).XYZ(pointIdx).z
                        Next
                    Next
                    topX2 = topX2 / pointCount
                    topY2 = topY2 / pointCount
                    topZ2 = topZ2 / pointCount
                    botX2 = botX2 / pointCount
                    botY2 = botY2 / pointCount
                    botZ2 = botZ2 / pointCount
                End If
        End Select

        ' All twelve values are shifted by the origin converted with inch2mm, including the second
        ' pair when hasSecondHalf is False.
        topX1 = topX1 + inch2mm(RevitOriginX)
        topY1 = topY1 + inch2mm(RevitOriginY)
        topZ1 = topZ1 + inch2mm(RevitOriginZ)
        botX1 = botX1 + inch2mm(RevitOriginX)
        botY1 = botY1 + inch2mm(RevitOriginY)
        botZ1 = botZ1 + inch2mm(RevitOriginZ)
        topX2 = topX2 + inch2mm(RevitOriginX)
        topY2 = topY2 + inch2mm(RevitOriginY)
        topZ2 = topZ2 + inch2mm(RevitOriginZ)
        botX2 = botX2 + inch2mm(RevitOriginX)
        botY2 = botY2 + inch2mm(RevitOriginY)
        botZ2 = botZ2 + inch2mm(RevitOriginZ)

    End Sub

    ''' <summary>
    ''' Returns True when the record lies outside the conversion area, in which case nothing is
    ''' created, or when the floor type and floors are built. Returns False for an unknown Sta key,
    ''' a Nothing floor type, a failed build, or a second exception in either step.
    ''' </summary>
    Private Function ConvertHaiLayer(ByRef polyIndex As Integer) As Boolean
        '差分用にスラブデータと鉄骨符号を設定する 2008/08/06
        Dim ConvUIdoc As Autodesk.Revit.UI.UIApplication = RevitCommandData.Application
        Dim ConvDoc As Document = ConvUIdoc.ActiveUIDocument.Document
        Dim HaiInFile As String = PolygonArrayNew(polyIndex).HaiFile
        Dim HaiInRecord As Integer = PolygonArrayNew(polyIndex).HaiRec
        Dim StaInFile As String = PolygonArrayNew(polyIndex).StaFile
        Dim StaInRecord As Integer = PolygonArrayNew(polyIndex).StaRec

        Dim FloorSortIndex As Integer = 0
        Dim RallPosGrid As Integer = 0
        Dim RallWarashi As Integer = 0
        ' SLABH is reset before either branch runs, so in the floor-record branch it remains a new
        ' empty structure.
        SLABH = New ScadHAIStructure.SLABxHAITI  'スラブ配筋データの初期化
        Dim SlabConv As Boolean = False

        Dim KaAStart As Integer
        Dim KaAStep As Integer
        Dim KaASkey As Integer
        Dim setFloorType As FloorType

        If HaiInFile = EncodedStringTable.Λ Then
            'スラブのとき
            KaAStart = 0
            KaASkey = 0
            KaAStep = 0
            Dim FirstRec As Integer = 0
            Dim AstartRec As Integer = 0
            ' SLABnum(k) is the number of slab records at level k, and the loop walks the running
            ' total to find the level holding the 1-based HaiInRecord and its 1-based position
            ' there. With SLABnum = {2, 0, 3} and HaiInRecord 4, level 2 covers records 3 to 5, so
            ' KaAStart = 2 and KaASkey = 2. If no level matches, both stay 0.
            For KaAStep = 0 To UBound(SLABnum)
                If SLABnum(KaAStep) > 0 Then
                    FirstRec = AstartRec + 1
                Else
                    FirstRec = AstartRec
                End If
                AstartRec = AstartRec + SLABnum(KaAStep)
                If FirstRec <= HaiInRecord And HaiInRecord <= AstartRec Then
                    KaAStart = KaAStep
                    KaASkey = HaiInRecord - FirstRec + 1
                    Exit For
                End If
            Next

            RallWarashi = KaAStart
            SLABH = SLABhai(RallWarashi, KaASkey)

            Dim PointX As Integer = 0
            Dim PointY As Integer = 0
            Dim SlabLevel As Integer = RallWarashi
            ' The slab is converted if any one corner lies in the conversion area for its level,
            ' and the loop stops at the first such corner.
            For KaAStep = 1 To SLABH.Corner  'スラブコーナー数だけループ　xy成分をカウント
                PointX = SLABH.Point(KaAStep).Tx    'X成分
                PointY = SLABH.Point(KaAStep).Ty    'Y成分
                If ScadTool.CheckConvertArea(PointX, PointY, SlabLevel, ConvAllSkeleton,
                    DiffIndex.Slab) = True Then
                    SlabConv = True
                End If
                If SlabConv = True Then
                    Exit For
                End If
            Next
        Else
            ' AIndNode fills the sort index, grid position and level for the floor record through
            ' its ByRef arguments.
            ScadTool.AIndNode(HaiInRecord, FloorSortIndex, RallPosGrid, RallWarashi)
            YUKAH = YUKAhai(FloorSortIndex, RallPosGrid, RallWarashi)
            Dim KaAStartX As Integer = YUKAH.STX
            Dim KaAStartY As Integer = YUKAH.STY
            Dim KaAEndX As Integer = YUKAH.ENX
            Dim KaAEndY As Integer = YUKAH.ENY
            ' Start and end are swapped where needed so the grid loops run upward; a For whose
            ' start is above its end would run zero times.
            If KaAStartX > KaAEndX Then
                KaAStartX = YUKAH.ENX
                KaAEndX = YUKAH.STX
            End If
            If KaAStartY > KaAEndY Then
                KaAStartY = YUKAH.ENY
                KaAEndY = YUKAH.STY
            End If
            Dim KaALevel As Integer = RallWarashi
            'それぞれエレメントを構成する座標について範囲を判定する
            For KaAX As Integer = KaAStartX To KaAEndX
                For KaAY As Integer = KaAStartY To KaAEndY
                    '単一座標でも有効ならば変換する 2011/01/20
                    If ScadTool.CheckConvertArea(KaAX, KaAY, KaALevel, ConvAllSkeleton,
                        DiffIndex.Slab) = True Then
                        SlabConv = True
                    End If
                    If SlabConv = True Then
                        Exit For
                    End If
                Next
                If SlabConv = True Then
                    Exit For
                End If
            Next
        End If

        If SlabConv = False Then
            Return True
        End If

        Dim KaACkey As String
        ' Spaces are removed from the Sta file name before matching. The void case reads the void
        ' record and copies only its HATU into SLS.ATU, leaving the other SLS fields as they were.
        KaACkey = MyboxLib.NoSpc(StaInFile) 'スペース文字を除く一致判定のため
        Select Case KaACkey
            Case EncodedStringTable.ε
                SLS = SLBsta(StaInRecord)
                GoTo SET_STAFUGO
            Case EncodedStringTable.α
                VOIDS = VOIDsta(StaInRecord)
                SLS.ATU = VOIDS.HATU
                GoTo SET_STAFUGO
            Case Else  '該当なし
                Return False
        End Select
SET_STAFUGO:
        setFloorType = Nothing
        BuzaiFlag = EncodedStringTable.DecodeText356    'ワラシフラグ初期化 2009/09/07

        Dim retry As Integer
        Dim Ok1 As Boolean
        ' Two attempts at most. An exception causes one retry, and after a second exception the
        ' function returns False.
        For retry = 1 To 2
            Ok1 = False
            ' A Return False inside the Try leaves at once without a retry, because only
            ' exceptions lead to a second attempt. Application.DoEvents lets the progress label
            ' repaint before the long call.
            Try
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = EncodedStringTable.Decode24222_28
                GuageLbl2.Refresh()
                Application.DoEvents()
                'スラブとして扱う
                setFloorType = GetOrCreateFloorType(ConvUIdoc, polyIndex, RallWarashi, StaInFile)
                If setFloorType Is Nothing Then Return False
                GuageLbl2.Visible = False
                GuageLbl2.Text = ""
                GuageLbl2.Refresh()
            Catch
                Application.DoEvents()
                Ok1 = True
            End Try
            If Not Ok1 Then Exit For
        Next
        If Ok1 Then Return False

        ' BuildFloors uses setFloorType from the first loop and follows the same two-attempt rule,
        ' and a False result ends the call without a retry.
        For retry = 1 To 2
            Ok1 = False
            Try
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = EncodedStringTable.Decode23946_26
                GuageLbl2.Refresh()
                Application.DoEvents()
                Dim Built As Boolean = BuildFloors(ConvUIdoc, ConvDoc, setFloorType, polyIndex, RallWarashi)
                If Not Built Then Return False
            Catch
                Application.DoEvents()
                Ok1 = True
            End Try
            If Not Ok1 Then Exit For
        Next
        If Ok1 Then Return False

        Return True

    End Function

End Class
