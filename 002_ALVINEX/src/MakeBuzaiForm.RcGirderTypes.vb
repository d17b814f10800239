' Resolves, and creates when absent, the Revit family type for one girder polygon on one floor,
' and fills a type-parameter record with its section sizes, bar diameters, counts, materials and
' marks. The type name starts as a floor prefix plus the member code. It is then extended by
' suffixes that BuildSolidGeometry reports, along with monitor coordinates and per-section
' visibility. The visible-section count and the shape suffix pick the family name, which is tried
' through Commons.MapFamilyName, then in the document, then as a family file on disk. Bar data
' read from SIRCADdata.RGS is routed into the S_, C_ and E_ parameter groups, and the method also
' lowers MakeLevelForm.ReferenceElevation and records type ids in RevitData.ParamSetIds.
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Runtime.InteropServices
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------------------------------------
    '  作図関連
    '---------------------------------------------------------------------------------------------------------------------

    Private Function ApplyFamilySymbol(ByVal doc As Document, ByVal polygonIndex As Integer, ByVal floorIndex As Integer, ByVal adjustSection As Boolean, ByVal recordMonitor As Boolean, ByRef param As BBBRC_TypeParam, Optional isFoundation As Boolean = False) As FamilySymbol

        'パラメータ設定用クラス

        ' 符号
        Dim fugo As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(polygonIndex).FgoName)
        ' typeName grows in stages, with prefix plus code here and suffixes after the geometry
        ' step; it is the key for type lookup, duplication and the difference filter.
        Dim typeName As String = ""
        Dim floorPrefix As String
        ' The prefix is the text after the first delimiter in the floor name. When the delimiter
        ' is absent, IndexOf gives -1, so +1 yields 0 and the whole name is used. When the name
        ' ends with the delimiter, the remainder is empty and a prefix is formatted from
        ' floorIndex instead.
        If SIRCADdata.Tnam.Z(floorIndex).Substring(SIRCADdata.Tnam.Z(floorIndex).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1) = "" Then
            floorPrefix = String.Format(EncodedStringTable.Decode25738_12(), floorIndex)
        Else
            floorPrefix = SIRCADdata.Tnam.Z(floorIndex).Substring(SIRCADdata.Tnam.Z(floorIndex).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1)
        End If
        ' With IsLastFlagSet, every occurrence of StripText is removed from the prefix.
        If IsLastFlagSet = True Then floorPrefix = floorPrefix.Replace(StripText, "")

        ' When code conversion is on, the member code is replaced by what FindOriginalFugo
        ' returns. Two BuzaiFlag values look it up by floor index and all others under one fixed
        ' key. An empty result restores the polygon's own code.
        If RevitData.ConvFugoFlag = True Then
            If RevitData.BuzaiFlag = EncodedStringTable.ш() OrElse RevitData.BuzaiFlag = EncodedStringTable.DecodeText351() Then
                fugo = FindOriginalFugo(RevitData.BuzaiFlag, floorIndex.ToString(), fugo)
            Else
                fugo = FindOriginalFugo(RevitData.BuzaiFlag, EncodedStringTable.К(), fugo)
            End If
            If fugo = "" Then fugo = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(polygonIndex).FgoName)
        End If

        ' Foundation girders use the bare code with no floor prefix; for example, code G1 with
        ' prefix 3 gives G1 here rather than 3G1.
        typeName = If(isFoundation, fugo, floorPrefix & fugo)


        'まずは荷重区分でモニタする座標を決定
        Dim pbY1 As Double = 0
        Dim pbZ1 As Double = 0
        Dim pbY4 As Double = 0
        Dim pbZ4 As Double = 0
        Dim pbZM1 As Double = 0
        Dim pbZM2 As Double = 0
        Dim danmen(3) As HariDanmenStructure
        Dim nameSuffix As String = ""
        Dim shapeSuffix As String = ""
        ' BuildSolidGeometry is given the locals above and the danmen array. The coordinates,
        ' suffixes and visibility flags left in them drive everything below, so it must run before
        ' naming and family choice.
        BuildSolidGeometry(polygonIndex, pbY1, pbZ1, pbZM1, pbY4, pbZ4, pbZM2, floorIndex, nameSuffix, shapeSuffix, danmen, adjustSection)

        ' For SystemType 3 the two end positions are stored, converted with mm2inch, at slot
        ' GirInfoForRebarN. The slot index is not advanced here, and the name stored is the one
        ' before the suffixes below are appended.
        If recordMonitor = True Then
            If GlobalClass.SystemType = 3 Then
                '断面のモニタを記録
                SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Fgo = typeName
                SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Pos1.X = ConvertTool.mm2inch(pbY1)
                SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Pos1.Y = ConvertTool.mm2inch(pbZ1)
                SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Pos1.Z = ConvertTool.mm2inch(pbZM1)
                SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Pos2.X = ConvertTool.mm2inch(pbY4)
                SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Pos2.Y = ConvertTool.mm2inch(pbZ4)
                SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Pos2.Z = ConvertTool.mm2inch(pbZM2)
            End If
        End If

        ' Suffixes are appended only after the monitor record. shapeSuffix is skipped when it
        ' equals one particular value, so that shape leaves the name unchanged.
        If nameSuffix <> "" Then
            typeName = typeName & nameSuffix
        End If
        If shapeSuffix <> "" Then
            If shapeSuffix <> EncodedStringTable.К() Then
                typeName = typeName & shapeSuffix
            End If
        End If

        ' Only elements 1 to 3 of danmen are counted and element 0 is never read, so the count
        ' ranges from 0 to 3.
        Dim visibleCount As Integer = 0
        For k = 1 To 3
            If danmen(k).Visible Then visibleCount = visibleCount + 1
        Next k

        Dim headTarget As Integer = 0

        ' A particular RGS.Type selects its own family outright. Otherwise a lone visible first
        ' section selects the single-section family. Any other case starts from the general
        ' family, which is replaced by a shape-specific one when shapeSuffix matches one of two
        ' values and one or two sections are visible. With three visible sections the general
        ' family stays.
        Dim famPrefix As String = EncodedStringTable.Decode730_12()
        Dim famName As String = ""
        If SIRCADdata.RGS.Type = EncodedStringTable.љ() Then
            famName = famPrefix & EncodedStringTable.Decode25682_22()
        Else
            If visibleCount = 1 And danmen(1).Visible = True Then
                famName = famPrefix & EncodedStringTable.Decode25086_6()
            Else
                famName = famPrefix & EncodedStringTable.Decode25086_14()
                If shapeSuffix = EncodedStringTable.Decode3824_2() Then
                    If visibleCount = 1 Then
                        famName = famPrefix & EncodedStringTable.Decode25370_14()
                    ElseIf visibleCount = 2 Then
                        famName = famPrefix & EncodedStringTable.Decode25310_16()
                    End If
                ElseIf shapeSuffix = EncodedStringTable.Ω() Then
                    If visibleCount = 1 Then
                        famName = famPrefix & EncodedStringTable.Decode25176_14()
                    ElseIf visibleCount = 2 Then
                        famName = famPrefix & EncodedStringTable.Decode25086_16()
                    End If
                End If
            End If
        End If
        ' With BottomOffset 1 and HeadIndex 0 the family is overridden, and visibleCount and
        ' danmen(1) are forced so the later parameter step takes the single-section path. The name
        ' suffixes already appended are kept.
        If BottomOffset = 1 Then
            If HeadIndex = headTarget Then
                famName = famPrefix & EncodedStringTable.Decode24992_10()
                visibleCount = 1
                danmen(1).Visible = True
            End If
        End If
        param.OriFamName = famName

        ' MappingReady is cleared on every call and set again below only when mapping or loading
        ' fails, so it reflects only the latest call.
        Dim mappedName As String = Commons.MapFamilyName(famName)
        Commons.MappingReady = False
        Dim familyPath As String = String.Format(EncodedStringTable.Decode24912_24(), SIRCADdata.FamilyPath, mappedName)
        Dim targetFamily As Family = RevitUtils.GetFamily(doc, mappedName)

        ' Fallback order is the mapped name in the document, then the unmapped name in the
        ' document, then loading the unmapped name from SIRCADdata.FamilyPath. A mapping miss is
        ' logged once per distinct message because LogItem is checked first. A load that yields no
        ' family, or a load that fails, logs and returns Nothing.
        If targetFamily Is Nothing Then
            If param.OriFamName <> mappedName Then
                Commons.MappingReady = True
                Dim message = EncodedStringTable.DecodeText160() & mappedName & EncodedStringTable.Decode10282_30() & param.OriFamName & EncodedStringTable.Decode9950_16()
                If Convertlog.Log.LogItem.Contains(message) = False Then Convertlog.Log.wm(message)
            End If

            mappedName = param.OriFamName
            familyPath = SIRCADdata.FamilyPath & EncodedStringTable.Decode24740_4() & mappedName & EncodedStringTable.DecodeText159()
            targetFamily = RevitUtils.GetFamily(doc, mappedName)
            If targetFamily Is Nothing Then
                If doc.LoadFamily(familyPath) = True Then
                    targetFamily = RevitUtils.GetFamily(doc, mappedName)
                    If targetFamily Is Nothing Then
                        Convertlog.Log.wm(EncodedStringTable.DecodeText161() & mappedName & EncodedStringTable.Ь() & familyPath)
                        Return Nothing
                    Else
                        Convertlog.Log.wm(EncodedStringTable.Decode24674_28() & mappedName & EncodedStringTable.Ь() & familyPath)
                    End If
                Else
                    Commons.MappingReady = True
                    Convertlog.Log.wm(EncodedStringTable.DecodeText160() & mappedName & EncodedStringTable.Ь() & familyPath)
                    Return Nothing
                End If
            End If
        End If

        ' isNewType becomes True only when a type is duplicated below, and it is passed on to
        ' SetRebarParameters.
        Dim isNewType As Boolean = False

        ' Existing types are first matched by name ignoring case; the second loop compares
        ' case-sensitively.
        Dim symbolIds As ISet(Of ElementId) = targetFamily.GetFamilySymbolIds()
        Dim symbol As FamilySymbol = Nothing
        Dim targetSymbol As FamilySymbol = Nothing
        Dim found As Boolean = False
        For Each symbolId As ElementId In symbolIds
            symbol = TryCast(doc.GetElement(symbolId), FamilySymbol)
            If symbol.Name.Equals(typeName, StringComparison.OrdinalIgnoreCase) Then
                found = True
                targetSymbol = symbol
                Exit For
            End If
        Next

        If Not found Then
            For Each symbolId As ElementId In symbolIds
                symbol = TryCast(doc.GetElement(symbolId), FamilySymbol)
                If symbol.Name.Equals(typeName) Then
                    found = True
                    targetSymbol = symbol
                    Exit For
                End If
            Next

            ' With no match, the symbol left from the loop, which is the last one enumerated, is
            ' duplicated under typeName. A Nothing result logs and returns Nothing; otherwise the
            ' creation is logged.
            If Not found Then
                targetSymbol = symbol.Duplicate(typeName)

                isNewType = True
                If targetSymbol Is Nothing Then
                    Convertlog.Log.wm(String.Format(EncodedStringTable.Decode24482_50(), targetFamily.Name, typeName))
                    Return Nothing
                Else
                    Convertlog.Log.wm(String.Format(EncodedStringTable.Decode24086_60(), targetFamily.Name, typeName))
                End If
            End If
        End If

        ' The type id is added to RevitData.ParamSetIds only if absent, so each type appears once
        ' however many polygons share it.
        If RevitData.ParamSetIds.Contains(targetSymbol.Id) Then
        Else
            RevitData.ParamSetIds.Add(targetSymbol.Id)
        End If

        param.Fugo = fugo

        ' Both branches set D and B. Multi-section layouts also get the left and right pairs,
        ' which the single-section case leaves as they already were in param.
        If visibleCount = 1 AndAlso danmen(1).Visible = True Then
            param.D = SIRCADdata.RGS.CDD
            param.B = SIRCADdata.RGS.CBB
        Else
            param.D = SIRCADdata.RGS.CDD
            param.B = SIRCADdata.RGS.CBB
            param.Leht_D = SIRCADdata.RGS.LDD
            param.Left_B = SIRCADdata.RGS.LBB
            param.Right_D = SIRCADdata.RGS.RDD
            param.Right_B = SIRCADdata.RGS.RBB
        End If

        ' The diameter fields are text. ExtractNumber turns each into a Double, which serves both
        ' as a parameter value and as a material lookup key.
        Dim lfKei As Double = ExtractNumber(SIRCADdata.RGS.LFKEI)
        Dim lhKei As Double = ExtractNumber(SIRCADdata.RGS.LHKEI)
        Dim cfKei As Double = ExtractNumber(SIRCADdata.RGS.CFKEI)
        Dim chKei As Double = ExtractNumber(SIRCADdata.RGS.CHKEI)
        Dim rfKei As Double = ExtractNumber(SIRCADdata.RGS.RFKEI)
        Dim rhKei As Double = ExtractNumber(SIRCADdata.RGS.RHKEI)
        Dim harKei As Double = ExtractNumber(SIRCADdata.RGS.HARK)
        Dim lStrKei As Double = ExtractNumber(SIRCADdata.RGS.LSTRK)
        Dim cStrKei As Double = ExtractNumber(SIRCADdata.RGS.CSTRK)
        Dim rStrKei As Double = ExtractNumber(SIRCADdata.RGS.RSTRK)

        Dim kai As String = SIRCADdata.Tnam.Z(floorIndex)
        Dim lStrMaterial As String = ""
        Dim cStrMaterial As String = ""
        Dim rStrMaterial As String = ""
        Dim lStrMark As String = ""
        Dim cStrMark As String = ""
        Dim rStrMark As String = ""

        ' shukinLabel is the fallback material for main bars whose lookup below finds nothing.
        Dim shukinLabel As String = MapCodeToLabel(SIRCADdata.PolygonArrayNew(polygonIndex).Shukin)
        Dim mateList As List(Of MateTable)

        ' The material table is one of four lists, chosen by isFoundation and by whether BuzaiFlag
        ' is one of two values in that branch.
        If isFoundation Then
            If RevitData.BuzaiFlag = EncodedStringTable.ъ() OrElse RevitData.BuzaiFlag = EncodedStringTable.DecodeText353() Then
                mateList = SIRCADdata.StairList
            Else
                mateList = SIRCADdata.OpeningList
            End If
        Else
            If RevitData.BuzaiFlag = EncodedStringTable.ш() OrElse RevitData.BuzaiFlag = EncodedStringTable.DecodeText351() Then
                mateList = SIRCADdata.SlabList
            Else
                mateList = SIRCADdata.BraceList
            End If
        End If

        ' Lookups use the previous floor index, clamped at 0. For example, floorIndex 5 reads
        ' floor 4, while floorIndex 0 and 1 both read floor 0.
        Dim prevFloor As Integer = Math.Max(0, floorIndex - 1)
        Dim lfMaterial = FindMatchingMaterial(mateList, prevFloor, 0, 0, lfKei)
        Dim lhMaterial = FindMatchingMaterial(mateList, prevFloor, 0, 0, lhKei)
        Dim cfMaterial = FindMatchingMaterial(mateList, prevFloor, 0, 0, cfKei)
        Dim chMaterial = FindMatchingMaterial(mateList, prevFloor, 0, 0, chKei)
        Dim rfMaterial = FindMatchingMaterial(mateList, prevFloor, 0, 0, rfKei)
        Dim rhMaterial = FindMatchingMaterial(mateList, prevFloor, 0, 0, rhKei)

        ' An unmatched main-bar diameter takes shukinLabel only when it is above 1, so a diameter
        ' of 1 or less keeps an empty material.
        If lfMaterial = "" Then
            If lfKei > 1 Then lfMaterial = shukinLabel
        End If
        If lhMaterial = "" Then
            If lhKei > 1 Then lhMaterial = shukinLabel
        End If
        If cfMaterial = "" Then
            If cfKei > 1 Then cfMaterial = shukinLabel
        End If
        If chMaterial = "" Then
            If chKei > 1 Then chMaterial = shukinLabel
        End If
        If rfMaterial = "" Then
            If rfKei > 1 Then rfMaterial = shukinLabel
        End If
        If rhMaterial = "" Then
            If rhKei > 1 Then rhMaterial = shukinLabel
        End If

        ' Each stirrup field takes one of two paths. Text matching the pattern gets its material
        ' from the polygon's ObiAbara code plus a fixed mark. Otherwise the first ShapeList entry
        ' whose Diameter equals the raw text supplies material and mark, and with no entry both
        ' stay empty.
        If Regex.IsMatch(SIRCADdata.RGS.LSTRK, EncodedStringTable.Decode29120_8()) Then
            lStrMaterial = MapCodeToLabel(SIRCADdata.PolygonArrayNew(polygonIndex).ObiAbara)
            lStrMark = EncodedStringTable.љ()
        Else
            Dim lMark = SIRCADdata.ShapeList.Find(Function(info) info.Diameter = SIRCADdata.RGS.LSTRK)
            If lMark IsNot Nothing Then
                lStrMaterial = lMark.Material
                lStrMark = lMark.Mark
            End If
        End If

        If Regex.IsMatch(SIRCADdata.RGS.CSTRK, EncodedStringTable.Decode29120_8()) Then
            cStrMaterial = MapCodeToLabel(SIRCADdata.PolygonArrayNew(polygonIndex).ObiAbara)
            cStrMark = EncodedStringTable.љ()
        Else
            Dim cMark = SIRCADdata.ShapeList.Find(Function(info) info.Diameter = SIRCADdata.RGS.CSTRK)
            If cMark IsNot Nothing Then
                cStrMaterial = cMark.Material
                cStrMark = cMark.Mark
            End If
        End If

        If Regex.IsMatch(SIRCADdata.RGS.RSTRK, EncodedStringTable.Decode29120_8()) Then
            rStrMaterial = MapCodeToLabel(SIRCADdata.PolygonArrayNew(polygonIndex).ObiAbara)
            rStrMark = EncodedStringTable.љ()
        Else
            Dim rMark = SIRCADdata.ShapeList.Find(Function(info) info.Diameter = SIRCADdata.RGS.RSTRK)
            If rMark IsNot Nothing Then
                rStrMaterial = rMark.Material
                rStrMark = rMark.Mark
            End If
        End If

        Dim lStrNum As Integer
        Dim strExtra As Integer
        Dim cStrNum As Integer
        Dim rStrNum As Integer
        ' The first output of ParseFloorPair is the stirrup count. strExtra is reused by all three
        ' calls and not read afterwards. A count of 0 falls back to the matching STRTN field; for
        ' example, LSTRT giving 0 with LSTRTN 4 makes S_Aba_Num 4.
        ParseFloorPair(SIRCADdata.RGS.LSTRT, lStrNum, strExtra)
        ParseFloorPair(SIRCADdata.RGS.CSTRT, cStrNum, strExtra)
        ParseFloorPair(SIRCADdata.RGS.RSTRT, rStrNum, strExtra)
        If lStrNum = 0 Then lStrNum = SIRCADdata.RGS.LSTRTN
        If cStrNum = 0 Then cStrNum = SIRCADdata.RGS.CSTRTN
        If rStrNum = 0 Then rStrNum = SIRCADdata.RGS.RSTRTN
        param.Fugo = fugo
        ' Kai1 and Kai2 both get the full floor-name string, not the trimmed prefix used in the
        ' type name.
        param.Kai1 = kai
        param.Kai2 = kai
        param.S_Main_Huto_Kei = lfKei
        param.S_Main_Hoso_Kei = lhKei
        param.S_Main_Huto_Kei_Syubetu = lfMaterial
        param.S_Main_Hoso_Kei_Syubetu = lhMaterial
        ' The L-prefixed data always fills the S_ group. LTEK(1..8) go in Huto/Hoso pairs to top
        ' Num1, top Num2, bottom Num1 and bottom Num2, and L3TK(1..4) go to the top and bottom
        ' Num3 pairs. The other groups use the same index layout.
        param.S_Top_Huto_Num1 = SIRCADdata.RGS.LTEK(1)
        param.S_Top_Hoso_Num1 = SIRCADdata.RGS.LTEK(2)
        param.S_Top_Huto_Num2 = SIRCADdata.RGS.LTEK(3)
        param.S_Top_Hoso_Num2 = SIRCADdata.RGS.LTEK(4)
        param.S_Btm_Huto_Num1 = SIRCADdata.RGS.LTEK(5)
        param.S_Btm_Hoso_Num1 = SIRCADdata.RGS.LTEK(6)
        param.S_Btm_Huto_Num2 = SIRCADdata.RGS.LTEK(7)
        param.S_Btm_Hoso_Num2 = SIRCADdata.RGS.LTEK(8)
        param.S_Top_Huto_Num3 = SIRCADdata.RGS.L3TK(1)
        param.S_Top_Hoso_Num3 = SIRCADdata.RGS.L3TK(2)
        param.S_Btm_Huto_Num3 = SIRCADdata.RGS.L3TK(3)
        param.S_Btm_Hoso_Num3 = SIRCADdata.RGS.L3TK(4)
        param.S_Aba_Kei = lStrKei
        param.S_Aba_Num = lStrNum
        param.S_Aba_Pitch = SIRCADdata.RGS.LSTRP
        param.S_Aba_Syubetu = lStrMaterial
        param.S_Aba_Kigo = lStrMark

        ' For the two shape suffixes that select shape-specific families, the CTEK-side data goes
        ' to E_ and the RTEK-side data to C_. For every other layout the two are swapped, with
        ' CTEK-side data going to C_ and RTEK-side data to E_.
        If shapeSuffix = EncodedStringTable.Decode3824_2() OrElse shapeSuffix = EncodedStringTable.Ω() Then
            param.E_Main_Huto_Kei = cfKei
            param.E_Main_Hoso_Kei = chKei
            param.E_Main_Huto_Kei_Syubetu = cfMaterial
            param.E_Main_Hoso_Kei_Syubetu = chMaterial
            param.E_Top_Huto_Num1 = SIRCADdata.RGS.CTEK(1)
            param.E_Top_Hoso_Num1 = SIRCADdata.RGS.CTEK(2)
            param.E_Top_Huto_Num2 = SIRCADdata.RGS.CTEK(3)
            param.E_Top_Hoso_Num2 = SIRCADdata.RGS.CTEK(4)
            param.E_Btm_Huto_Num1 = SIRCADdata.RGS.CTEK(5)
            param.E_Btm_Hoso_Num1 = SIRCADdata.RGS.CTEK(6)
            param.E_Btm_Huto_Num2 = SIRCADdata.RGS.CTEK(7)
            param.E_Btm_Hoso_Num2 = SIRCADdata.RGS.CTEK(8)
            param.E_Top_Huto_Num3 = SIRCADdata.RGS.C3TK(1)
            param.E_Top_Hoso_Num3 = SIRCADdata.RGS.C3TK(2)
            param.E_Btm_Huto_Num3 = SIRCADdata.RGS.C3TK(3)
            param.E_Btm_Hoso_Num3 = SIRCADdata.RGS.C3TK(4)
            param.E_Aba_Kei = cStrKei
            param.E_Aba_Num = cStrNum
            param.E_Aba_Pitch = SIRCADdata.RGS.CSTRP
            param.E_Aba_Syubetu = cStrMaterial
            param.E_Aba_Kigo = cStrMark
            param.C_Main_Huto_Kei = rfKei
            param.C_Main_Hoso_Kei = rhKei
            param.C_Main_Huto_Kei_Syubetu = rfMaterial
            param.C_Main_Hoso_Kei_Syubetu = rhMaterial
            param.C_Top_Huto_Num1 = SIRCADdata.RGS.RTEK(1)
            param.C_Top_Hoso_Num1 = SIRCADdata.RGS.RTEK(2)
            param.C_Top_Huto_Num2 = SIRCADdata.RGS.RTEK(3)
            param.C_Top_Hoso_Num2 = SIRCADdata.RGS.RTEK(4)
            param.C_Btm_Huto_Num1 = SIRCADdata.RGS.RTEK(5)
            param.C_Btm_Hoso_Num1 = SIRCADdata.RGS.RTEK(6)
            param.C_Btm_Huto_Num2 = SIRCADdata.RGS.RTEK(7)
            param.C_Btm_Hoso_Num2 = SIRCADdata.RGS.RTEK(8)
            param.C_Top_Huto_Num3 = SIRCADdata.RGS.R3TK(1)
            param.C_Top_Hoso_Num3 = SIRCADdata.RGS.R3TK(2)
            param.C_Btm_Huto_Num3 = SIRCADdata.RGS.R3TK(3)
            param.C_Btm_Hoso_Num3 = SIRCADdata.RGS.R3TK(4)
            param.C_Aba_Kei = rStrKei
            param.C_Aba_Num = rStrNum
            param.C_Aba_Pitch = SIRCADdata.RGS.RSTRP
            param.C_Aba_Syubetu = rStrMaterial
            param.C_Aba_Kigo = rStrMark
        Else
            param.C_Main_Huto_Kei = cfKei
            param.C_Main_Hoso_Kei = chKei
            param.C_Main_Huto_Kei_Syubetu = cfMaterial
            param.C_Main_Hoso_Kei_Syubetu = chMaterial
            param.C_Top_Huto_Num1 = SIRCADdata.RGS.CTEK(1)
            param.C_Top_Hoso_Num1 = SIRCADdata.RGS.CTEK(2)
            param.C_Top_Huto_Num2 = SIRCADdata.RGS.CTEK(3)
            param.C_Top_Hoso_Num2 = SIRCADdata.RGS.CTEK(4)
            param.C_Btm_Huto_Num1 = SIRCADdata.RGS.CTEK(5)
            param.C_Btm_Hoso_Num1 = SIRCADdata.RGS.CTEK(6)
            param.C_Btm_Huto_Num2 = SIRCADdata.RGS.CTEK(7)
            param.C_Btm_Hoso_Num2 = SIRCADdata.RGS.CTEK(8)
            param.C_Top_Huto_Num3 = SIRCADdata.RGS.C3TK(1)
            param.C_Top_Hoso_Num3 = SIRCADdata.RGS.C3TK(2)
            param.C_Btm_Huto_Num3 = SIRCADdata.RGS.C3TK(3)
            param.C_Btm_Hoso_Num3 = SIRCADdata.RGS.C3TK(4)
            param.C_Aba_Kei = cStrKei
            param.C_Aba_Num = cStrNum
            param.C_Aba_Pitch = SIRCADdata.RGS.CSTRP
            param.C_Aba_Syubetu = cStrMaterial
            param.C_Aba_Kigo = cStrMark
            param.E_Main_Huto_Kei = rfKei
            param.E_Main_Hoso_Kei = rhKei
            param.E_Main_Huto_Kei_Syubetu = rfMaterial
            param.E_Main_Hoso_Kei_Syubetu = rhMaterial
            param.E_Top_Huto_Num1 = SIRCADdata.RGS.RTEK(1)
            param.E_Top_Hoso_Num1 = SIRCADdata.RGS.RTEK(2)
            param.E_Top_Huto_Num2 = SIRCADdata.RGS.RTEK(3)
            param.E_Top_Hoso_Num2 = SIRCADdata.RGS.RTEK(4)
            param.E_Btm_Huto_Num1 = SIRCADdata.RGS.RTEK(5)
            param.E_Btm_Hoso_Num1 = SIRCADdata.RGS.RTEK(6)
            param.E_Btm_Huto_Num2 = SIRCADdata.RGS.RTEK(7)
            param.E_Btm_Hoso_Num2 = SIRCADdata.RGS.RTEK(8)
            param.E_Top_Huto_Num3 = SIRCADdata.RGS.R3TK(1)
            param.E_Top_Hoso_Num3 = SIRCADdata.RGS.R3TK(2)
            param.E_Btm_Huto_Num3 = SIRCADdata.RGS.R3TK(3)
            param.E_Btm_Hoso_Num3 = SIRCADdata.RGS.R3TK(4)
            param.E_Aba_Kei = rStrKei
            param.E_Aba_Num = rStrNum
            param.E_Aba_Pitch = SIRCADdata.RGS.RSTRP
            param.E_Aba_Syubetu = rStrMaterial
            param.E_Aba_Kigo = rStrMark
        End If
        ' The Hara values are written the same way for every layout.
        param.Hara_Kei = harKei
        param.Hara_Num = SIRCADdata.RGS.HARD
        ' The candidate elevation is the lower of pbZM1 and pbZM2, minus RGS.CDD, minus 1000, plus
        ' Z1level, converted with mm2inch. It only ever lowers ReferenceElevation. For example,
        ' pbZM1 3000, pbZM2 2800, CDD 700 and Z1level 0 give 1100 before conversion.
        If ConvertTool.mm2inch(Math.Min(pbZM1, pbZM2) - SIRCADdata.RGS.CDD - 1000 + SIRCADdata.Z1level) < MakeLevelForm.ReferenceElevation Then MakeLevelForm.ReferenceElevation = ConvertTool.mm2inch(Math.Min(pbZM1, pbZM2) - SIRCADdata.RGS.CDD - 1000 + SIRCADdata.Z1level)


        ' Only in difference mode does this method write parameters to the type. It does so only
        ' when the upper-cased typeName and floor are not in the filter list for girders or
        ' foundation girders. In other modes the caller receives the filled param and the type. If
        ' ShouldProcessChecks returns False, the method returns Nothing even though a type was
        ' found or created.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If Not IsInFilterList(If(isFoundation, DiffIndex.FoundationGirder, DiffIndex.Girder), typeName.ToUpper, floorIndex) Then
                SetRebarParameters(targetSymbol, Nothing, param, isFoundation, isNewType)
            End If
            If Not ShouldProcessChecks() Then Return Nothing
        End If

        Return targetSymbol
    End Function
End Class
