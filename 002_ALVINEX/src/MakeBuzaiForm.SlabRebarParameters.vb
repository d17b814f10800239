' Copies slab reinforcement data from the shared SIRCADdata.SLS record onto the parameters of a
' Revit FloorType. It does this only when the compared material name equals the decoded concrete
' name. SCNPCheck.QuavoniaFlag picks one of two exclusive layouts. When the flag is 1, bar entries
' are written verbatim as text, each paired with a FindMatchingMaterial result, and the structural
' material may be assigned. Otherwise bar entries are reduced to numbers through ExtractNumber and
' written alongside the slab name, SLS.JYU, the HaikinT comment and a rebar label picked from
' MaterialArray_Rebar by thickness. In both layouts, HaikinT decides whether the intermediate rows
' are copied from HAI1/HAI2 or overwritten with blanks and zeros, so SIRCADdata must be filled
' before this runs.
Option Explicit On
Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits Form

    '壁材パラメータを追加する。2015.01.21
    Private Sub SetFloorParameters(act As FloorType, kouzokubuzaiName0 As String, kouzokubuzaiName As String, Thick As Integer, SameMatNum As Integer, Tekiyo As Boolean)
        ' The name compared here is kouzokubuzaiName, but the value written to the type is
        ' kouzokubuzaiName0. Any other name leaves act completely untouched. Of the numeric
        ' arguments, SameMatNum is used only in the flag-1 branch, for FindMatchingMaterial. Thick
        ' is used only in the other branch, for the rebar-label search at the end.
        If kouzokubuzaiName = EncodedStringTable.DecodeConcreteName() Then
            '=====================================================================================================================
            '■コンクリートを変更
            If SCNPCheck.QuavoniaFlag = 1 Then
                ' Tekiyo does two jobs. On its own it decides whether the structural material is
                ' assigned. Together with ConvertFlags(3) it also decides whether the rebar block
                ' below runs. So a call with Tekiyo False and ConvertFlags(3) False writes nothing
                ' at all in this branch.
                If Tekiyo = True Then
                    ' Only this parameter is reached through act.Parameter with a
                    ' BuiltInParameter. Every other value in the file goes through LookupParameter
                    ' with a name decoded from EncodedStringTable.
                    RevitUtils.SetParameter_String(act.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM), kouzokubuzaiName0)
                End If

                '■初期入力でロードした壁材パラメータに値をセットする。
                If ConvertFlags(3) = True Or Tekiyo = True Then
                    '上端筋
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText450()), SIRCADdata.SLS.HAI1(1).KEI1)                 '上外傾斜1の径1出現
                    ' Top rows 1 and 3 of HAI1 are handled here, and bottom rows 1 and 3 of HAI2
                    ' follow. Each bar's KEI1 and KEI2 text goes in unchanged, while PITCH goes
                    ' through SetParameter_Number. That call receives False as its last argument,
                    ' as every SetParameter_Number call in this file does.
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText451()), SIRCADdata.SLS.HAI1(1).KEI2)                 '上外傾斜1の径2出現
                    ' PITCH is passed straight through, with no ExtractNumber step, because it is
                    ' written as a number in both branches.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText452()), SIRCADdata.SLS.HAI1(1).PITCH, False)         '上外傾斜1のピッチ出現
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText453()), SIRCADdata.SLS.HAI1(3).KEI1)                 '上外傾斜3の径1出現
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText454()), SIRCADdata.SLS.HAI1(3).KEI2)                 '上外傾斜3の径2出現
                    ' Row 3 is the last top row written in this branch; row 5 of HAI1 is written
                    ' only in the numeric branch further down.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText455()), SIRCADdata.SLS.HAI1(3).PITCH, False)         '上外傾斜3のピッチ出現
                    '下端筋
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText456()), SIRCADdata.SLS.HAI2(1).KEI1)                 '下外傾斜1の径1出現
                    ' Bottom rows mirror the top rows one to one: HAI2 index 1 and 3, with the
                    ' same KEI1, KEI2, PITCH pattern and separate parameter names.
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText457()), SIRCADdata.SLS.HAI2(1).KEI2)                 '下外傾斜1の径2出現
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText458()), SIRCADdata.SLS.HAI2(1).PITCH, False)         '下外傾斜1のピッチ出現
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText459()), SIRCADdata.SLS.HAI2(3).KEI1)                 '下外傾斜3の径1出現
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText460()), SIRCADdata.SLS.HAI2(3).KEI2)                 '下外傾斜3の径2出現
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText461()), SIRCADdata.SLS.HAI2(3).PITCH, False)         '下外傾斜3のピッチ出現

                    ' Each of the eight bar texts written above also gets a second, derived value.
                    ' ExtractNumber pulls a number from the bar text, and FindMatchingMaterial
                    ' looks it up with SecondaryAdList, SameMatNum and two zero arguments. The
                    ' string it returns goes into its own parameter. The order is top row 1, top
                    ' row 3, bottom row 1, bottom row 3, with KEI1 before KEI2 each time.
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText462()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(1).KEI1)))    '上外傾斜1の径1段数値
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText463()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(1).KEI2)))    '上外傾斜1の径2段数値
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText464()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(3).KEI1)))    '上外傾斜3の径1段数値
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText465()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(3).KEI2)))    '上外傾斜3の径2段数値
                    ' Same lookup as the top rows, now driven by the HAI2 bottom-row bar texts.
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText466()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(1).KEI1)))    '下外傾斜1の径1段数値
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText467()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(1).KEI2)))    '下外傾斜1の径2段数値
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText468()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(3).KEI1)))    '下外傾斜3の径1段数値
                    RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText469()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(3).KEI2)))    '下外傾斜3の径2段数値

                    '配筋種類が腹起しの時の腹起し筋情報
                    '-----------------------------------------------------------------------------------
                    If SIRCADdata.SLS.HaikinT.Trim.ToUpper = EncodedStringTable.DecodeText322() Or SIRCADdata.SLS.HaikinT.Trim = EncodedStringTable.DecodeHaikinNone() Then
                        ' This blank case runs when HaikinT, trimmed and upper-cased, equals
                        ' DecodeText322(), or when HaikinT, trimmed but not upper-cased, equals
                        ' DecodeHaikinNone(). Text parameters receive "" and pitch parameters
                        ' receive 0. This overwrites anything a previous call left on the same
                        ' type, so a type cannot keep stale intermediate bars.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText470()), "")                            '筋1段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText471()), "")                            '筋1段径2
                        ' Every third parameter in a row is the numeric pitch slot, so it is
                        ' cleared with 0 rather than an empty string.
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText472()), 0, False)                      '筋1段径3
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText473()), "")                            '筋2段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText474()), "")                            '筋2段径2
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText475()), 0, False)                      '筋2段径3
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText476()), "")                            '筋3段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText477()), "")                            '筋3段径2
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText478()), 0, False)                      '筋3段径3
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText479()), "")                            '筋4段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText480()), "")                            '筋4段径2
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText481()), 0, False)                      '筋4段径3
                        ' The eight FindMatchingMaterial parameters for the intermediate rows are
                        ' cleared too, so they stay consistent with the emptied bar texts.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText482()), "")                            '筋1段径1段数値
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText483()), "")                            '筋1段径2段数値
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText484()), "")                            '筋2段径1段数値
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText485()), "")                            '筋2段径2段数値
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText486()), "")                            '筋3段径1段数値
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText487()), "")                            '筋3段径2段数値
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText488()), "")                            '筋4段径1段数値
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText489()), "")                            '筋4段径2段数値
                    Else
                        ' Intermediate rows 1 to 4 come from HAI1(2), HAI1(4), HAI2(2) and
                        ' HAI2(6), in that order. This branch uses HAI2 index 6 where the numeric
                        ' branch also uses HAI2 index 4; a maintainer changing row indices must
                        ' edit both branches separately.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText470()), SIRCADdata.SLS.HAI1(2).KEI1)              '筋1段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText471()), SIRCADdata.SLS.HAI1(2).KEI2)              '筋1段径2
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText472()), SIRCADdata.SLS.HAI1(2).PITCH, False)      '筋1段径3
                        ' Row 2 of the intermediate parameters takes HAI1 index 4, following the
                        ' even-index pattern used for these rows.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText473()), SIRCADdata.SLS.HAI1(4).KEI1)              '筋2段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText474()), SIRCADdata.SLS.HAI1(4).KEI2)              '筋2段径2
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText475()), SIRCADdata.SLS.HAI1(4).PITCH, False)      '筋2段径3
                        ' Rows 3 and 4 switch to the bottom array HAI2. Here the pattern jumps
                        ' from index 2 straight to index 6.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText476()), SIRCADdata.SLS.HAI2(2).KEI1)              '筋3段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText477()), SIRCADdata.SLS.HAI2(2).KEI2)              '筋3段径2
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText478()), SIRCADdata.SLS.HAI2(2).PITCH, False)      '筋3段径3
                        ' Row 4 reads HAI2(6), the highest index this branch touches.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText479()), SIRCADdata.SLS.HAI2(6).KEI1)              '筋4段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText480()), SIRCADdata.SLS.HAI2(6).KEI2)              '筋4段径2
                        RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText481()), SIRCADdata.SLS.HAI2(6).PITCH, False)      '筋4段径3
                        ' Each intermediate bar text also gets a FindMatchingMaterial value, built
                        ' the same way as the top and bottom rows above. It uses the same HAI
                        ' indices as the rows it belongs to, so they stay paired by position.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText482()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(2).KEI1))) '筋1段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText483()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(2).KEI2))) '筋1段径2
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText484()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(4).KEI1))) '筋2段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText485()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI1(4).KEI2))) '筋2段径2
                        ' The lookups for rows 3 and 4 follow the HAI2(2) and HAI2(6) sources used
                        ' just above, KEI1 before KEI2.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText486()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(2).KEI1))) '筋3段径1
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText487()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(2).KEI2))) '筋3段径2
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText488()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(6).KEI1))) '筋4段径1
                        ' This is the last string written in the flag-1 branch; no rebar-label
                        ' lookup by thickness happens here.
                        RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText489()), FindMatchingMaterial(SIRCADdata.SecondaryAdList, SameMatNum, 0, 0, ExtractNumber(SIRCADdata.SLS.HAI2(6).KEI2))) '筋4段径2
                    End If
                End If
            Else
                '=====================================================================================================================
                '通常の作成方法
                'パラメータ：スラブタイプ名寸法
                RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText380()), kouzokubuzaiName0)
                ' In this branch the type first gets kouzokubuzaiName0 as a name value and SLS.JYU
                ' as a number. It then gets the raw HaikinT string, the same field that decides
                ' the blank case further down.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText421()), SIRCADdata.SLS.JYU, False)
                '■配筋種類用のスラブコメント挿入バラメータ
                RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText382()), SIRCADdata.SLS.HaikinT)

                '■上外傾斜１の径1
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.DecodeText490()), SIRCADdata.SLS.HN1ATU, False)             '上外傾斜1の径1
                ' HN1ATU and HN1LNG are numeric fields of SLS and are written directly, without
                ' the ExtractNumber conversion applied to bar texts.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode26026_16()), SIRCADdata.SLS.HN1LNG, False)           '上外傾斜1の径2
                ' Unlike the flag-1 branch, bar texts here are never stored as text. Only the
                ' number ExtractNumber returns from KEI1 or KEI2 is written, so these parameters
                ' hold numbers while the flag-1 branch writes strings.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode25862_22()), ExtractNumber(SIRCADdata.SLS.HAI1(1).KEI1), False)         '上外傾斜1の径1段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode25752_22()), ExtractNumber(SIRCADdata.SLS.HAI1(1).KEI2), False)         '上外傾斜1の径2段数値
                ' Pitch needs no conversion and is written as is, between the KEI pair of row 1
                ' and the KEI pair of row 3.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode25656_24()), SIRCADdata.SLS.HAI1(1).PITCH, False)    '上外傾斜1のピッチ出現
                ' Top row 3 follows the same pattern as row 1: two extracted bar numbers, then the
                ' raw pitch.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode25468_22()), ExtractNumber(SIRCADdata.SLS.HAI1(3).KEI1), False)    '上外傾斜3の径1段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode25344_22()), ExtractNumber(SIRCADdata.SLS.HAI1(3).KEI2), False)    '上外傾斜3の径2段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode25238_24()), SIRCADdata.SLS.HAI1(3).PITCH, False)   '上外傾斜3のピッチ出現
                ' Row 5 of HAI1 is written only in this branch. The top side therefore covers
                ' indices 1, 3 and 5 here, against 1 and 3 in the text branch.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode25038_28()), ExtractNumber(SIRCADdata.SLS.HAI1(5).KEI1), False)        '上外傾斜5の径1段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24856_28()), ExtractNumber(SIRCADdata.SLS.HAI1(5).KEI2), False)        '上外傾斜5の径2段数値
                ' Pitch of row 5 closes the top group; every odd HAI1 row up to 5 now has three
                ' values on the type.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24632_30()), SIRCADdata.SLS.HAI1(5).PITCH, False)       '上外傾斜5のピッチ出現


                '■下外傾斜１の径1
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode22694_22()), ExtractNumber(SIRCADdata.SLS.HAI2(1).KEI1), False)         '下外傾斜1の径1段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode22574_22()), ExtractNumber(SIRCADdata.SLS.HAI2(1).KEI2), False)         '下外傾斜1の径2段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode22340_24()), SIRCADdata.SLS.HAI2(1).PITCH, False)    '下外傾斜1のピッチ出現
                ' Bottom row 3 uses the same ExtractNumber conversion, so any text that
                ' ExtractNumber cannot reduce to a number affects these parameters the same way as
                ' the top rows.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode22138_22()), ExtractNumber(SIRCADdata.SLS.HAI2(3).KEI1), False)    '下外傾斜3の径1段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode21870_22()), ExtractNumber(SIRCADdata.SLS.HAI2(3).KEI2), False)    '下外傾斜3の径2段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode21664_24()), SIRCADdata.SLS.HAI2(3).PITCH, False)   '下外傾斜3のピッチ出現
                ' As on the top side, row 5 of HAI2 is part of this branch only.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode21414_28()), ExtractNumber(SIRCADdata.SLS.HAI2(5).KEI1), False)        '下外傾斜5の径1段数値
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode21228_28()), ExtractNumber(SIRCADdata.SLS.HAI2(5).KEI2), False)        '下外傾斜5の径2段数値
                ' Pitch of bottom row 5 is the last fixed value before the HaikinT decision on the
                ' intermediate rows.
                RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode21064_30()), SIRCADdata.SLS.HAI2(5).PITCH, False)       '下外傾斜5のピッチ出現

                '配筋種類が腹起しの時の腹起し筋情報
                '-----------------------------------------------------------------------------------
                If SIRCADdata.SLS.HaikinT.Trim.ToUpper = EncodedStringTable.DecodeText322() Or SIRCADdata.SLS.HaikinT.Trim = EncodedStringTable.DecodeHaikinNone() Then
                    ' The same HaikinT test as in the flag-1 branch chooses this case. Here all
                    ' eighteen numeric parameters are set to 0: six rows, each with two bar values
                    ' and one pitch. Both bar numbers and pitches are cleared the same way,
                    ' because this branch stores no text.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24448_22()), 0, False)  '筋1段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24298_22()), 0, False)  '筋1段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24058_24()), 0, False)  '筋1段径3段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23856_22()), 0, False)  '筋2段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23702_22()), 0, False)  '筋2段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23572_24()), 0, False)  '筋2段径3段数値
                    ' Rows 3 onward are cleared as well, even though only rows 1 to 4 exist in the
                    ' flag-1 branch; this branch has six intermediate rows.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23400_28()), 0, False)  '筋3段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23192_28()), 0, False)  '筋3段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23050_30()), 0, False)  '筋3段径3段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20850_22()), 0, False)  '筋4段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20634_22()), 0, False)  '筋4段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20514_24()), 0, False)  '筋4段径3段数値
                    ' Rows 5 and 6 exist only in this branch, and they too must be zeroed to wipe
                    ' values from an earlier call.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20374_22()), 0, False)  '筋5段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20226_22()), 0, False)  '筋5段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20090_24()), 0, False)  '筋5段径3段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode9160_28()), 0, False)   '筋6段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode19630_28()), 0, False)  '筋6段径2段数値
                    ' This is the last of the eighteen zeroed parameters; every row-and-slot pair
                    ' set in the Else part below is reset here.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode19418_30()), 0, False)  '筋6段径3段数値
                Else
                    ' Rows 1 to 3 come from HAI1 indices 2, 4 and 6, and rows 4 to 6 from HAI2
                    ' indices 2, 4 and 6. So every even index is covered on both sides. In each
                    ' row the third value is the PITCH field, not a third bar size.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24448_22()), ExtractNumber(SIRCADdata.SLS.HAI1(2).KEI1), False)  '筋1段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24298_22()), ExtractNumber(SIRCADdata.SLS.HAI1(2).KEI2), False)  '筋1段径2段数値
                    ' The third slot of each row receives PITCH directly, matching the zero
                    ' written for it in the blank case.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode24058_24()), SIRCADdata.SLS.HAI1(2).PITCH, False)                '筋1段径3段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23856_22()), ExtractNumber(SIRCADdata.SLS.HAI1(4).KEI1), False)  '筋2段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23702_22()), ExtractNumber(SIRCADdata.SLS.HAI1(4).KEI2), False)  '筋2段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23572_24()), SIRCADdata.SLS.HAI1(4).PITCH, False)                '筋2段径3段数値
                    ' Row 3 reads HAI1 index 6, the last even top index; the flag-1 branch never
                    ' reads HAI1(6).
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23400_28()), ExtractNumber(SIRCADdata.SLS.HAI1(6).KEI1), False)  '筋3段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23192_28()), ExtractNumber(SIRCADdata.SLS.HAI1(6).KEI2), False)  '筋3段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode23050_30()), SIRCADdata.SLS.HAI1(6).PITCH, False)                '筋3段径3段数値
                    ' From row 4 the source switches to HAI2. Row 4 uses index 2, so the bottom
                    ' rows start over at the lowest even index.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20850_22()), ExtractNumber(SIRCADdata.SLS.HAI2(2).KEI1), False)  '筋4段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20634_22()), ExtractNumber(SIRCADdata.SLS.HAI2(2).KEI2), False)  '筋4段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20514_24()), SIRCADdata.SLS.HAI2(2).PITCH, False)                '筋4段径3段数値
                    ' Row 5 reads HAI2 index 4. The flag-1 branch skips this entry, so it is
                    ' written only here.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20374_22()), ExtractNumber(SIRCADdata.SLS.HAI2(4).KEI1), False)  '筋5段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20226_22()), ExtractNumber(SIRCADdata.SLS.HAI2(4).KEI2), False)  '筋5段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode20090_24()), SIRCADdata.SLS.HAI2(4).PITCH, False)                '筋5段径3段数値
                    ' Row 6 reads HAI2 index 6, the same entry the flag-1 branch uses for its row
                    ' 4.
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode9160_28()), ExtractNumber(SIRCADdata.SLS.HAI2(6).KEI1), False)   '筋6段径1段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode19630_28()), ExtractNumber(SIRCADdata.SLS.HAI2(6).KEI2), False)  '筋6段径2段数値
                    RevitUtils.SetParameter_Number(act.LookupParameter(EncodedStringTable.Decode19418_30()), SIRCADdata.SLS.HAI2(6).PITCH, False)                '筋6段径3段数値
                End If

                ' S starts empty, so when no entry in MaterialArray_Rebar matches Thick, the label
                ' parameter is written as "".
                Dim S As String = ""
                ' The search starts at index 1, so element 0 is never examined. When UBound is 0
                ' the loop body never runs and S stays empty. Because it calls UBound,
                ' MaterialArray_Rebar must be an allocated array when this branch runs.
                For mm As Integer = 1 To UBound(SIRCADdata.MaterialArray_Rebar)      '材料から筋を取り出してから設定
                    ' The first entry whose PolyRec equals Thick wins, and Exit For stops the
                    ' search. For example, if entries 2 and 5 both have PolyRec equal to Thick,
                    ' Syukin from entry 2 is used and entry 5 is ignored.
                    If SIRCADdata.MaterialArray_Rebar(mm).PolyRec = Thick Then
                        ' The stored Syukin code is not written directly; MapCodeToLabel turns it
                        ' into the string that is stored.
                        S = MapCodeToLabel(SIRCADdata.MaterialArray_Rebar(mm).Syukin)
                        Exit For
                    End If
                Next
                ' This write happens whether or not a match was found, so a type with no matching
                ' thickness gets an empty label rather than keeping its old one.
                RevitUtils.SetParameter_String(act.LookupParameter(EncodedStringTable.DecodeText381()), S)     '筋の種類（文字列）
            End If

        End If
    End Sub

End Class
