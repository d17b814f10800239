' Chooses a Revit family and type for one member entry and fills the ByRef parameter record `sb`
' with its values. The type name comes from the range text of `Tnam.Z(J)` plus the member code.
' `ArrangeSections` supplies the section sizes, the end markers and `Joint`, and must run before
' the visible ends are counted. The family name then follows from that end count and the left,
' center and right shape texts, and `Commons.MapFamilyName` may replace it, with the unmapped name
' as fallback. The family is found or loaded and the type is found or duplicated; in difference
' mode its parameters are also written.
Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "定数"

    ''' <summary>
    ''' Returns the found or new `FamilySymbol`, or Nothing when no family name is chosen, loading
    ''' fails or the type cannot be made. `K` indexes `PolygonArrayNew` and `J` indexes `Tnam.Z`;
    ''' `J` also reaches `FindOriginalFugo` and the filter check.
    ''' </summary>
    Private Function ApplyStructureParams(ByVal Revit_doc As Document,
                                     ByVal K As Integer, ByVal J As Integer,
                                     ByVal Hi As Boolean, _
                                     ByRef sb As BBBS_TypeParam,
                                     ByVal ConvFlag As Boolean, ByVal SSFlg As Byte) As FamilySymbol

        ' A zero `LRR`, `CRR` or `RRR` becomes 0.5, written back into the shared `SGS` record, so
        ' this call and any later call see 0.5 instead of zero.
        If SIRCADdata.SGS.LRR = 0 Then SIRCADdata.SGS.LRR = 0.5
        If SIRCADdata.SGS.CRR = 0 Then SIRCADdata.SGS.CRR = 0.5
        If SIRCADdata.SGS.RRR = 0 Then SIRCADdata.SGS.RRR = 0.5
        ' Both names start from the same space-stripped `FgoName`. `Syubetu` may later become the
        ' original code, while `Syubetu_SS` grows into the type name searched for below.
        Dim Syubetu As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(K).FgoName)
        Dim Syubetu_SS As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(K).FgoName)
        Dim hanni As String

        ' Takes the text after the first separator in `Tnam.Z(J)`. When the separator is absent,
        ' `IndexOf` gives -1, so +1 keeps the whole string. When nothing follows the separator, a
        ' default is built around `J`, e.g. with `J` = 3 the digit "3" sits between two fixed
        ' texts.
        If SIRCADdata.Tnam.Z(J).Substring(SIRCADdata.Tnam.Z(J).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1) = "" Then
            hanni = EncodedStringTable.DecodeText256() & J.ToString & EncodedStringTable.З()
        Else
            hanni = SIRCADdata.Tnam.Z(J).Substring(SIRCADdata.Tnam.Z(J).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1)
        End If

        ' Every occurrence of `StripText` is removed from the range text, not just the first.
        If IsLastFlagSet = True Then hanni = hanni.Replace(StripText, "")

        ' An empty result from `FindOriginalFugo` falls back to the stripped `FgoName`, so
        ' `Syubetu` is never left empty by this lookup.
        If RevitData.ConvFugoFlag = True Then
            Syubetu = FindOriginalFugo(RevitData.BuzaiFlag, J.ToString, Syubetu)
            If Syubetu = "" Then Syubetu = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(K).FgoName)
        End If

        ' With `ConvFlag` the type name is the code alone; otherwise the range text is prefixed,
        ' e.g. range "A" and code "G1" give "AG1".
        If ConvFlag = True Then Syubetu_SS = Syubetu Else Syubetu_SS = hanni + Syubetu

        Dim H梁 As Double = 0
        Dim B梁 As Double = 0
        Dim H梁ch As Double = 0
        Dim H蓋板 As Double = 0
        Dim H梁ch2 As Double = 0
        Dim B蓋板 As Double = 0
        Dim Joint(3) As SHariDanmenStructure
        Dim Left_トル As String = ""
        Dim Right_トル As String = ""
        ' Fills the dimensions, both end markers and `Joint` by reference. Index 1 is read later
        ' as the left end, 2 as the center and 3 as the right end.
        Call ArrangeSections(K, H梁, H梁ch, H梁ch2, B梁, H蓋板, B蓋板, J, Left_トル, Right_トル, Joint)
        ' The end markers are appended so members with different ends get different type names.
        ' The right marker is skipped when it equals one fixed text.
        If Left_トル <> "" Then Syubetu_SS += Left_トル
        If Right_トル <> EncodedStringTable.К() Then Syubetu_SS += Right_トル
        ' Counts the visible joints among indices 1 to 3, giving 0 to 3. A count of 0 matches none
        ' of the end-count branches below.
        Dim 端部数 As Integer = 0
        For i As Integer = 1 To 3
            If Joint(i).Visible = True Then 端部数 += 1
        Next

        Dim ProFileName As String = ""
        Dim Center_在 As String
        Dim Left_在 As String = SIRCADdata.SGS.LTP
        Center_在 = SIRCADdata.SGS.CTP
        Dim Right_在 As String = SIRCADdata.SGS.RTP

        Dim Left_材種 As String = GetSMat(SIRCADdata.SGS.LMM)
        Dim Center_材種 As String = GetSMat(SIRCADdata.SGS.CMM)
        Dim Right_材種 As String = GetSMat(SIRCADdata.SGS.RMM)

        Dim 同幅 As String = EncodedStringTable.Decode19740_24()
        Dim 延長 As String = EncodedStringTable.Decode5596_24()
        Dim 仕口 As String = EncodedStringTable.Decode5832_26()

        ' When both `LLL` and `RLL` are 9999, one end is assumed. `Right_トル` becomes one of two
        ' texts, depending on whether any left size is larger than its right counterpart. It was
        ' already appended to `Syubetu_SS` above, so the type name keeps the `ArrangeSections`
        ' value while only the family choice sees this one.
        If SIRCADdata.SGS.LLL = 9999 And SIRCADdata.SGS.RLL = 9999 Then
            端部数 = 1
            If SIRCADdata.SGS.LHH > SIRCADdata.SGS.RHH OrElse SIRCADdata.SGS.LBB > SIRCADdata.SGS.RBB OrElse SIRCADdata.SGS.LTW > SIRCADdata.SGS.RTW OrElse SIRCADdata.SGS.LTF > SIRCADdata.SGS.RTF Then
                Right_トル = EncodedStringTable.Decode3824_2()
            Else
                Right_トル = EncodedStringTable.Ω()
            End If
        End If

        ' Family name priority: a matching `Type` first, then either of two special shapes on any
        ' end, then the end count. For the end-count branches, the names set at the all-`Ц` and
        ' three-shape checks are the same texts held in `同幅`, `延長` and `仕口`.
        If SIRCADdata.SGS.Type = EncodedStringTable.љ() Then

            If (Center_在 = EncodedStringTable.DecodeAt124Len2() OrElse Center_在 = EncodedStringTable.Decode11228_4() OrElse Center_在 = EncodedStringTable.Decode5860_4()) AndAlso (Left_在 = EncodedStringTable.DecodeAt124Len2() OrElse Left_在 = EncodedStringTable.Decode11228_4() OrElse Left_在 = EncodedStringTable.Decode5860_4()) AndAlso (Right_在 = EncodedStringTable.DecodeAt124Len2() OrElse Right_在 = EncodedStringTable.Decode11228_4() OrElse Right_在 = EncodedStringTable.Decode5860_4()) Then
                ProFileName = EncodedStringTable.Decode5596_38()
            Else
                ProFileName = EncodedStringTable.Decode18994_40()
            End If

        ElseIf Center_在 = EncodedStringTable.DecodeText327() OrElse Left_在 = EncodedStringTable.DecodeText327() OrElse Right_在 = EncodedStringTable.DecodeText327() Then
            ProFileName = EncodedStringTable.Decode5052_18()
        ElseIf Center_在 = EncodedStringTable.DecodeAt94Len2() OrElse Left_在 = EncodedStringTable.DecodeAt94Len2() OrElse Right_在 = EncodedStringTable.DecodeAt94Len2() Then
            ProFileName = EncodedStringTable.Decode730_18()
        Else

            ' With one end, the center shape picks a base name and `Right_トル` may then override
            ' it. `Hi` only matters when the center is `Ц`.
            If 端部数 = 1 Then
                If Center_在 = EncodedStringTable.DecodeAt124Len2() OrElse Center_在 = EncodedStringTable.Decode11228_4() OrElse Center_在 = EncodedStringTable.Decode5860_4() Then
                    ProFileName = EncodedStringTable.Decode4738_18()
                    If Right_トル = EncodedStringTable.Decode3824_2() Then ProFileName = EncodedStringTable.Decode4606_26()
                    If Right_トル = EncodedStringTable.Ω() Then ProFileName = EncodedStringTable.Decode4392_26()
                ElseIf Center_在 = EncodedStringTable.Decode268_4() Then
                    ProFileName = EncodedStringTable.Decode4198_20()
                    If Right_トル = EncodedStringTable.Decode3824_2() Then ProFileName = EncodedStringTable.Decode3910_28()
                    If Right_トル = EncodedStringTable.Ω() Then ProFileName = EncodedStringTable.Decode3678_28()
                ElseIf Center_在 = EncodedStringTable.Ц() Then
                    If Hi Then
                        ProFileName = EncodedStringTable.Decode3406_20()
                    Else
                        ProFileName = EncodedStringTable.Decode3248_18()
                    End If
                    If Right_トル = EncodedStringTable.Decode3824_2() Then ProFileName = EncodedStringTable.Decode3910_28()
                    If Right_トル = EncodedStringTable.Ω() Then ProFileName = EncodedStringTable.Decode3678_28()
                Else
                    ProFileName = EncodedStringTable.Decode4198_20()
                    If Right_トル = EncodedStringTable.Decode3824_2() Then ProFileName = EncodedStringTable.Decode3910_28()
                    If Right_トル = EncodedStringTable.Ω() Then ProFileName = EncodedStringTable.Decode3678_28()
                End If

            ElseIf 端部数 = 2 Then
                If Center_在 = EncodedStringTable.Ц() AndAlso Left_在 = EncodedStringTable.Ц() AndAlso Right_在 = EncodedStringTable.Ц() Then
                    ProFileName = EncodedStringTable.Decode19740_24()
                ElseIf (Center_在 = EncodedStringTable.DecodeAt124Len2() OrElse Center_在 = EncodedStringTable.Decode11228_4() OrElse Center_在 = EncodedStringTable.Decode5860_4()) AndAlso (Left_在 = EncodedStringTable.DecodeAt124Len2() OrElse Left_在 = EncodedStringTable.Decode11228_4() OrElse Left_在 = EncodedStringTable.Decode5860_4()) AndAlso (Right_在 = EncodedStringTable.DecodeAt124Len2() OrElse Right_在 = EncodedStringTable.Decode11228_4() OrElse Right_在 = EncodedStringTable.Decode5860_4()) Then
                    ProFileName = EncodedStringTable.Decode5596_24()
                    If Right_トル = EncodedStringTable.Decode3824_2() Then ProFileName = EncodedStringTable.Decode4606_26()
                    If Right_トル = EncodedStringTable.Ω() Then ProFileName = EncodedStringTable.Decode4392_26()
                ElseIf Center_在 = EncodedStringTable.Decode268_4() AndAlso Left_在 = EncodedStringTable.Decode268_4() AndAlso Right_在 = EncodedStringTable.Decode268_4() Then
                    ProFileName = EncodedStringTable.Decode5832_26()
                    If Right_トル = EncodedStringTable.Decode3824_2() Then ProFileName = EncodedStringTable.Decode3910_28()
                    If Right_トル = EncodedStringTable.Ω() Then ProFileName = EncodedStringTable.Decode3678_28()
                Else
                    ProFileName = EncodedStringTable.Decode5596_24()
                    If Right_トル = EncodedStringTable.Decode3824_2() Then ProFileName = EncodedStringTable.Decode4606_26()
                    If Right_トル = EncodedStringTable.Ω() Then ProFileName = EncodedStringTable.Decode4392_26()
                End If
            ElseIf 端部数 = 3 Then
                If Center_在 = EncodedStringTable.Ц() AndAlso Left_在 = EncodedStringTable.Ц() AndAlso Right_在 = EncodedStringTable.Ц() Then
                    ProFileName = EncodedStringTable.Decode19740_24()
                ElseIf (Center_在 = EncodedStringTable.DecodeAt124Len2() OrElse Center_在 = EncodedStringTable.Decode11228_4() OrElse Center_在 = EncodedStringTable.Decode5860_4()) AndAlso (Left_在 = EncodedStringTable.DecodeAt124Len2() OrElse Left_在 = EncodedStringTable.Decode11228_4() OrElse Left_在 = EncodedStringTable.Decode5860_4()) AndAlso (Right_在 = EncodedStringTable.DecodeAt124Len2() OrElse Right_在 = EncodedStringTable.Decode11228_4() OrElse Right_在 = EncodedStringTable.Decode5860_4()) Then
                    ProFileName = EncodedStringTable.Decode5596_24()
                ElseIf Center_在 = EncodedStringTable.Decode268_4() AndAlso Left_在 = EncodedStringTable.Decode268_4() AndAlso Right_在 = EncodedStringTable.Decode268_4() Then
                    ProFileName = EncodedStringTable.Decode5832_26()
                Else
                    ProFileName = EncodedStringTable.Decode5596_24()
                End If
            End If
        End If

        Dim Hyoki As String = SIRCADdata.PolygonArrayNew(K).HaiFile

        Dim DankaiFlag As Integer = 0

        ' A matching `HaiFile` replaces whatever was chosen above. `DankaiFlag` is an Integer, so
        ' the mid-height of `SolidN(3)` points 1 and 4 is rounded. E.g. z of 100 and 300 give 200.
        ' If `SolidN(2)` spans it, say 150 to 250, the second name is used.
        If MyboxLib.NoSpc(Hyoki) = EncodedStringTable.Decode8094_16() Then

            ProFileName = EncodedStringTable.Decode3126_24()
            DankaiFlag = SIRCADdata.PolygonArrayNew(K).SolidN(3).XYZ(1).z
            DankaiFlag += SIRCADdata.PolygonArrayNew(K).SolidN(3).XYZ(4).z
            DankaiFlag = DankaiFlag / 2
            If SIRCADdata.PolygonArrayNew(K).SolidN(2).XYZ(4).z > DankaiFlag AndAlso SIRCADdata.PolygonArrayNew(K).SolidN(2).XYZ(1).z < DankaiFlag Then ProFileName = EncodedStringTable.Decode2804_26()

        End If

        ' With `QuavoniaFlag` 1 and `ConvFlag` set, two of the one-end base names are swapped for
        ' a third name.
        If SCNPCheck.QuavoniaFlag = 1 AndAlso ConvFlag = True Then
            If ProFileName = EncodedStringTable.Decode4738_18() OrElse ProFileName = EncodedStringTable.Decode4198_20() Then ProFileName = EncodedStringTable.DecodeAt2488Len14()
        End If

        ' `OriFamName` keeps the unmapped name. It is the fallback when the mapped family is
        ' missing, and it drives the steel-material skip test below.
        sb.OriFamName = ProFileName

        ' `MappingReady` is reset here and set True only when a mapped name differs and its family
        ' is absent.
        ProFileName = Commons.MapFamilyName(ProFileName)
        Commons.MappingReady = False

        ' The path joins `FamilyPath`, a fixed separator text, the family name and a fixed ending
        ' text.
        Dim Buzai_Family_Path As String = SIRCADdata.FamilyPath & EncodedStringTable.Decode24740_4() & ProFileName & EncodedStringTable.DecodeText159()

        '梁ファミリの読込
        If ProFileName = "" Then
            ' Reached, for instance, when the end count is 0 and no earlier rule named a family.
            Convertlog.Log.wm(EncodedStringTable.DecodeText160() & ProFileName & EncodedStringTable.Ь() & Buzai_Family_Path)
            Return Nothing
        End If

        '梁ファミリ取得
        Dim Family_梁 As Autodesk.Revit.DB.Family = RevitUtils.GetFamily(Revit_doc, ProFileName)

        ' The mapped family is missing, so the difference is logged once, using the `LogItem`
        ' check to avoid repeats. The original name and its path replace the mapped ones before
        ' the document lookup and the file load.
        If Family_梁 Is Nothing Then
            If sb.OriFamName <> ProFileName Then
                Commons.MappingReady = True
                Dim DiffStr As String = EncodedStringTable.DecodeText160() & ProFileName & EncodedStringTable.Decode10282_30() & sb.OriFamName & EncodedStringTable.Decode9950_16()
                If Convertlog.Log.LogItem.Contains(DiffStr) = False Then Convertlog.Log.wm(DiffStr)
            End If

            ProFileName = sb.OriFamName

            Buzai_Family_Path = SIRCADdata.FamilyPath & EncodedStringTable.Decode24740_4() & ProFileName & EncodedStringTable.DecodeText159()
            Family_梁 = RevitUtils.GetFamily(Revit_doc, ProFileName)

            If Family_梁 Is Nothing Then
                ' A False result from `LoadFamily` logs the path and gives Nothing.
                If Not Revit_doc.LoadFamily(Buzai_Family_Path) Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText160() & ProFileName & EncodedStringTable.Ь() & Buzai_Family_Path)
                    Return Nothing
                End If

                ' The lookup runs again after loading. If no family is found under `ProFileName`,
                ' the method still logs and returns Nothing.
                Family_梁 = RevitUtils.GetFamily(Revit_doc, ProFileName)

                If Family_梁 Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText161() & ProFileName & EncodedStringTable.Ь() & Buzai_Family_Path)
                    Return Nothing
                End If

                Convertlog.Log.wm(EncodedStringTable.Decode24674_28() & ProFileName & EncodedStringTable.Ь() & Buzai_Family_Path)
            End If
        End If

        Dim newflg As Boolean = False

        '梁ファミリのファミリタイプを取得
        Dim idsカーブ8 As ISet(Of ElementId) = Family_梁.GetFamilySymbolIds()
        Dim アセット8 As FamilySymbol = Nothing
        Dim Buzai_FamilyType_梁 As FamilySymbol = Nothing
        Dim b7 As Boolean = False
        ' The first pass ignores case and the second compares exactly; each stops at the first
        ' symbol whose name matches `Syubetu_SS`.
        For Each itCv8 As ElementId In idsカーブ8
            アセット8 = TryCast(Revit_doc.GetElement(itCv8), FamilySymbol)
            If アセット8.Name.Equals(Syubetu_SS, System.StringComparison.OrdinalIgnoreCase) = True Then
                b7 = True
                Buzai_FamilyType_梁 = アセット8
                Exit For
            End If
        Next

        If b7 = False Then
            For Each itCv8 As ElementId In idsカーブ8
                アセット8 = TryCast(Revit_doc.GetElement(itCv8), FamilySymbol)
                If アセット8.Name.Equals(Syubetu_SS) = True Then
                    b7 = True
                    Buzai_FamilyType_梁 = アセット8
                    Exit For
                End If
            Next
            If b7 = False Then
                ' With no match, the last symbol visited in the loop is duplicated under
                ' `Syubetu_SS`, so the new type starts from that symbol's values. `newflg` tells
                ' `ApplyFamilyParameters` the type is new.
                Buzai_FamilyType_梁 = DirectCast(アセット8.Duplicate(Syubetu_SS), FamilySymbol)
                newflg = True

                If Buzai_FamilyType_梁 Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText160() & Family_梁.Name & EncodedStringTable.Ь() & Syubetu_SS)
                    Return Nothing
                Else
                    Convertlog.Log.wm(EncodedStringTable.Decode2300_42() & Family_梁.Name & EncodedStringTable.Ь() & Syubetu_SS)
                End If
            End If
        End If

        ' Each type id is added to `ParamSetIds` at most once; an id already present is left as
        ' is.
        If RevitData.ParamSetIds.Contains(Buzai_FamilyType_梁.Id) Then
        Else
            RevitData.ParamSetIds.Add(Buzai_FamilyType_梁.Id)
        End If

        'パラメータのセット
        sb.Fgo = Syubetu

        '梁全体形状
        sb.H = SIRCADdata.SGS.CHH
        ' The overall `H` and `B` come from the `SGS` center values, while web, flange and `R`
        ' values come from `Joint(2)`.
        sb.B = SIRCADdata.SGS.CBB

        sb.tw = Joint(2).LTW
        sb.tf = Joint(2).LTF
        sb.R = Joint(2).LRR

        ' The left-end values come from `Joint(1)` and the right-end values from `Joint(3)`,
        ' matching the indices filled by `ArrangeSections`.
        sb.Left_H = Joint(1).LHH
        sb.Left_B = Joint(1).LBB

        sb.Left_tw = Joint(1).LTW
        sb.Left_tf = Joint(1).LTF
        sb.Left_R = Joint(1).LRR

        sb.Right_H = Joint(3).LHH
        sb.Right_B = Joint(3).LBB
        sb.Right_tw = Joint(3).LTW
        sb.Right_tf = Joint(3).LTF
        sb.Right_R = Joint(3).LRR

        ' `Kai1` and `Kai2` both receive the full `Tnam.Z(J)`, not the range text cut from it.
        Dim input梁_S As String = SIRCADdata.Tnam.Z(J)

        ' One shape text is swapped for another only after the family choice, so the selection
        ' above still saw the original text.
        If Left_在 = EncodedStringTable.DecodeAt94Len2() Then Left_在 = EncodedStringTable.Decode10202_4()
        If Center_在 = EncodedStringTable.DecodeAt94Len2() Then Center_在 = EncodedStringTable.Decode10202_4()
        If Right_在 = EncodedStringTable.DecodeAt94Len2() Then Right_在 = EncodedStringTable.Decode10202_4()

        sb.Kai1 = input梁_S
        sb.Kai2 = input梁_S
        sb.Danmen_Keizyo = Center_在
        sb.S_Danmem_Keizyo = Left_在
        sb.C_Danmen_Keizyo = Center_在
        sb.E_Danmen_Keizyo = Right_在

        sb.Steel_Zaisyu = Center_材種
        sb.S_Steel_Zaisyu = Left_材種
        sb.C_Steel_Zaisyu = Center_材種
        sb.E_Steel_Zaisyu = Right_材種

        ' Keeps `ReferenceElevation` as a running minimum across calls. E.g. min(`H梁ch2`, `B蓋板`) =
        ' 5000, `CHH` = 600 and `Z1level` = 0 give 3400 mm, converted with `mm2inch` and compared.
        If ConvertTool.mm2inch(Math.Min(H梁ch2, B蓋板) - SIRCADdata.SGS.CHH - 1000 + SIRCADdata.Z1level) < MakeLevelForm.ReferenceElevation Then MakeLevelForm.ReferenceElevation = ConvertTool.mm2inch(Math.Min(H梁ch2, B蓋板) - SIRCADdata.SGS.CHH - 1000 + SIRCADdata.Z1level)

        '出力図面が差分の時
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then

            ' The filter index is 2 with `ConvFlag` and 1 without, and the type name is
            ' upper-cased. Parameters are written only when the member is absent from that filter
            ' list.
            If IsInFilterList(CType(If(ConvFlag, 2, 1), DiffIndex), Syubetu_SS.ToUpper, J) = False Then

                ApplyFamilyParameters(Buzai_FamilyType_梁, Nothing, sb, newflg)
                ' Length parameters are chosen from the unmapped family name and `SSFlg`, using
                ' the same `Joint` array read above.
                SetLengthParameters(Buzai_FamilyType_梁, Nothing, sb.OriFamName, SSFlg, Joint)

                ' ConvertFlags(6) gates the steel material. With QuavoniaFlag 1, families whose
                ' original name holds either text are skipped.
                If ConvertFlags(6) = True Then
                    If SCNPCheck.QuavoniaFlag = 1 AndAlso (sb.OriFamName.Contains(EncodedStringTable.Decode5608_12()) OrElse sb.OriFamName.Contains(EncodedStringTable.Decode5844_14())) Then
                    Else
                        Call RevitUtils.SetParameter_Steel2(Buzai_FamilyType_梁, GetSteelMaterialIndex(K, DiffIndex.Girder, -1, True))
                    End If
                End If

            End If

            ' A False from `ShouldProcessChecks` returns Nothing even though the type already
            ' exists and may have been duplicated.
            If Not ShouldProcessChecks() Then Return Nothing

        End If

        ' Outside difference mode the type is returned without this method writing any of its
        ' parameters.
        Return Buzai_FamilyType_梁

    End Function

#End Region
End Class
