' Classifies one steel member section against the shared SIRCADdata, then writes a section's type
' values onto a Revit family type and instance. ClassifyMemberSection reads the header for side 1
' or the other side from SIRCADdata.SCS.Dan(1). It takes edge midpoints from polygon polygonIndex
' in SIRCADdata.PolygonArrayNew and reports the result through ByRef Boolean flags.
' ApplyParametersToFamily passes CCCS_TypeParam fields to RevitUtils setters keyed by decoded
' parameter names. isNew and the shared ConvertFlags array decide which groups of parameters are
' written.
Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The flags are only ever set to True here and never cleared, so any flag the caller passes in
    ''' as True stays True. Each call sets exactly one of isCenter or isSide. It also sets exactly
    ''' one of the X pair or the Y pair, never both. The offset arguments are passed through
    ''' untouched.
    ''' </summary>
    Private Sub ClassifyMemberSection(polygonIndex As Integer, pattern As String, ByRef isYMinus As Boolean, ByRef isYPlus As Boolean, ByRef isXMinus As Boolean, ByRef isXPlus As Boolean, ByRef isSide As Boolean, ByRef isCenter As Boolean, ByRef offset1 As Double, ByRef offset2 As Double, ByRef offset3 As Double, ByRef offset4 As Double, ByRef side As Integer)
        Dim solidCount As Integer
        ' SolidNum is the number of solids in the polygon. It only feeds the range for the non-1
        ' side below.
        Dim solidNum As Integer = SIRCADdata.PolygonArrayNew(polygonIndex).SolidNum
        Dim kei As String = ""
        Dim startIndex As Integer = 0
        Dim endIndex As Integer = 0
        ' side = 1 reads the TPat/TXKEI pair of the first Dan entry; any other value, including 0
        ' or 2, reads BPAT/BXKEI. The value taken from the pattern argument is replaced on both
        ' paths, so only the Dan entry decides the pattern.
        If side = 1 Then
            pattern = SIRCADdata.SCS.Dan(1).TPat
            kei = SIRCADdata.SCS.Dan(1).TXKEI
        Else
            pattern = SIRCADdata.SCS.Dan(1).BPAT
            kei = SIRCADdata.SCS.Dan(1).BXKEI
        End If
        ' Maps the pattern code to how many solids it spans. A code matching none of the cases
        ' leaves solidCount at 0. Two different codes give 5 solids and three codes give 4.
        Select Case pattern
            Case Is = EncodedStringTable.DecodeAt124Len2()
                solidCount = 3
            Case Is = EncodedStringTable.DecodeAt94Len2()
                solidCount = 4
            Case Is = EncodedStringTable.Decode106_2()
                solidCount = 5
            Case Is = EncodedStringTable.DecodeSevenSolidPattern()
                solidCount = 7
            Case Is = EncodedStringTable.DecodeFiveSolidPattern()
                solidCount = 5
            Case Is = EncodedStringTable.Decode10814_4()
                solidCount = 4
            Case Is = EncodedStringTable.Decode10406_4()
                solidCount = 4
            Case Is = EncodedStringTable.DecodeText327()
                solidCount = 2
        End Select
        ' Side 1 counts solids from the front of the polygon and the other side counts from the
        ' back.
        If side = 1 Then
            startIndex = 1
            endIndex = solidCount
        Else
            ' Takes the last solidCount solids. For example, solidNum = 10 and solidCount = 3 give
            ' startIndex 8 and endIndex 10. With solidCount = 0 the range becomes 11 to 10.
            startIndex = solidNum - solidCount + 1
            endIndex = solidNum
        End If
        Dim lcrX As String = ""
        Dim lcrY As String = ""
        ' The point reads assume the polygon has at least four solids and that solids 1, 2 and 4
        ' each hold points up to index 4. A shorter polygon fails on these array reads before any
        ' flag is set.
        Dim X1 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(1).XYZ(1).X
        Dim Y1 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(1).XYZ(1).Y
        Dim X2 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(1).XYZ(2).X
        Dim Y2 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(1).XYZ(2).Y
        Dim X3 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(2).XYZ(3).X
        Dim Y3 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(2).XYZ(3).Y
        Dim x4 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(2).XYZ(4).X
        Dim y4 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(2).XYZ(4).Y
        ' Solid 3 is not read. The third reference edge comes from points 3 and 4 of solid 4.
        Dim X5 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(4).XYZ(3).X
        Dim Y5 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(4).XYZ(3).Y
        Dim x6 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(4).XYZ(4).X
        Dim y6 As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(4).XYZ(4).Y
        ' Each edge is reduced to its midpoint. For example, X1 = 0 and X2 = 10 give X11 = 5. Only
        ' these three midpoints reach the distance test.
        Dim X11 As Double = (X1 + X2) / 2
        Dim Y11 As Double = (Y1 + Y2) / 2
        Dim X21 As Double = (X3 + x4) / 2
        Dim Y21 As Double = (Y3 + y4) / 2
        Dim X31 As Double = (X5 + x6) / 2
        Dim Y31 As Double = (Y5 + y6) / 2
        ' When kei matches any of these three codes, the section is judged along X using FXLCR.
        ' Every other kei value, including an empty one, goes to the Y branch using FYLCR. Or here
        ' evaluates all three comparisons, which is harmless because they have no side effects.
        If kei = EncodedStringTable.DecodeAt124Len2() Or kei = EncodedStringTable.Decode268_4() Or kei = EncodedStringTable.Decode5860_4() Then
            lcrX = SIRCADdata.SCH.FXLCR
            ' Any FXLCR value other than the center code counts as side, so an empty or unexpected
            ' code also sets isSide.
            If lcrX = EncodedStringTable.DecodeCenterCode() Then
                isCenter = True
            Else
                isSide = True
            End If
            ' The sign of the value CalcFigure.LinePointDist returns for the three midpoints
            ' decides the direction. The two branches make the same call and differ only in which
            ' flag pair they fill.
            Dim dist As Double = CalcFigure.LinePointDist(X11, Y11, X21, Y21, X31, Y31)
            ' Only a strictly positive result counts as plus. A result of exactly 0, such as when
            ' the three midpoints are collinear, falls to the minus flag.
            If dist > 0 Then
                isXPlus = True
            Else
                isXMinus = True
            End If
        Else
            ' Same center/side rule as the X branch, read from FYLCR instead.
            lcrY = SIRCADdata.SCH.FYLCR
            If lcrY = EncodedStringTable.DecodeCenterCode() Then
                isCenter = True
            Else
                isSide = True
            End If
            Dim dist As Double = CalcFigure.LinePointDist(X11, Y11, X21, Y21, X31, Y31)
            ' Zero again falls to the minus side, here setting isYMinus.
            If dist > 0 Then
                isYPlus = True
            Else
                isYMinus = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each RevitUtils call receives both symbol and instance plus typeParam.OriFamName. The call
    ''' order inside each group therefore matters only where the same parameter name is written
    ''' twice, and then the later write is the one that remains.
    ''' </summary>
    Private Sub ApplyParametersToFamily(symbol As FamilySymbol, instance As FamilyInstance, typeParam As CCCS_TypeParam, isNew As Boolean)
        ' This string parameter is written only when the family element is new, so an existing
        ' element keeps its current value on re-conversion.
        If isNew Then
            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.DecodeAt996Len4(), typeParam.Fgo, typeParam.OriFamName)
        End If
        ' Top_Flg and the two Kai values below are written on every call, whatever isNew and
        ' ConvertFlags hold.
        RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode8814_10(), typeParam.Top_Flg, False, typeParam.OriFamName)

        '基本設定
        RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode8490_4(), typeParam.Kai1, typeParam.OriFamName)
        RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode8428_4(), typeParam.Kai2, typeParam.OriFamName)
        ' The dimension, shape and radius group runs when ConvertFlags(2) is True or the element
        ' is new. An existing element with that flag False keeps all of these values.
        If ConvertFlags(2) = True OrElse isNew = True Then
            ' The Btm block lists, in order, the H, B, tw and tf values for X and Y, then their _B
            ' counterparts. After those come the Rx/Ry values and the L, R, U and D variants. Each
            ' value goes to its own decoded parameter name.
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode454_8(), typeParam.Btm_Hx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode8072_8(), typeParam.Btm_Bx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode8016_10(), typeParam.Btm_twx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7948_10(), typeParam.Btm_tfx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7814_8(), typeParam.Btm_Hy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7688_8(), typeParam.Btm_By, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7576_10(), typeParam.Btm_twy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7348_10(), typeParam.Btm_tfy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode454_12(), typeParam.Btm_Hx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode8072_12(), typeParam.Btm_Bx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode8016_14(), typeParam.Btm_twx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7948_14(), typeParam.Btm_tfx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7814_12(), typeParam.Btm_Hy_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7688_12(), typeParam.Btm_By_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7576_14(), typeParam.Btm_twy_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7348_14(), typeParam.Btm_tfy_B, False, typeParam.OriFamName)
            ' Btm_Rx and Btm_Ry are each written under two names, the _8 and _12 keys, with the
            ' same value, so both parameters end up equal.
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7102_8(), typeParam.Btm_Rx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4482_8(), typeParam.Btm_Ry, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7102_12(), typeParam.Btm_Rx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4482_12(), typeParam.Btm_Ry, False, typeParam.OriFamName)
            ' The L and R variants carry only X-direction values and the U and D variants only
            ' Y-direction values.
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode24662_12(), typeParam.Btm_L_Hx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6838_12(), typeParam.Btm_L_Bx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6782_14(), typeParam.Btm_L_twx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6638_14(), typeParam.Btm_L_tfx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6534_12(), typeParam.Btm_R_Hx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6314_12(), typeParam.Btm_R_Bx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6132_14(), typeParam.Btm_R_twx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode6032_14(), typeParam.Btm_R_tfx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5956_12(), typeParam.Btm_U_Hy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5864_12(), typeParam.Btm_U_By, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5738_14(), typeParam.Btm_U_twy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5634_14(), typeParam.Btm_U_tfy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5506_12(), typeParam.Btm_D_Hy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5446_12(), typeParam.Btm_D_By, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5358_14(), typeParam.Btm_D_twy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4536_14(), typeParam.Btm_D_tfy, False, typeParam.OriFamName)
            ' The Top block mirrors the Btm block above in the same order, with its own parameter
            ' names.
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4470_8(), typeParam.Top_Hx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4342_8(), typeParam.Top_Bx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4258_10(), typeParam.Top_twx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4114_10(), typeParam.Top_tfx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3868_8(), typeParam.Top_Hy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3810_8(), typeParam.Top_By, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3664_10(), typeParam.Top_twy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4526_10(), typeParam.Top_tfy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4470_12(), typeParam.Top_Hx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4342_12(), typeParam.Top_Bx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4258_14(), typeParam.Top_twx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4114_14(), typeParam.Top_tfx_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3868_12(), typeParam.Top_Hy_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3810_12(), typeParam.Top_By_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3664_14(), typeParam.Top_Twy_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode14968_14(), typeParam.Top_tfy_B, False, typeParam.OriFamName)
            ' As on the bottom side, Top_Rx and Top_Ry are each written to two parameter names
            ' with the same value.
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3236_8(), typeParam.Top_Rx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5726_8(), typeParam.Top_Ry, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3236_12(), typeParam.Top_Rx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5726_12(), typeParam.Top_Ry, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode2980_12(), typeParam.Top_L_Hx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode2846_12(), typeParam.Top_L_Bx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode18452_14(), typeParam.Top_L_twx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5648_14(), typeParam.Top_L_tfx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode24408_12(), typeParam.Top_R_Hx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode2220_12(), typeParam.Top_R_Bx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1932_14(), typeParam.Top_R_twx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1962_14(), typeParam.Top_R_tfx, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1870_12(), typeParam.Top_U_Hy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1784_12(), typeParam.Top_U_By, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1670_14(), typeParam.Top_U_twy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1546_14(), typeParam.Top_U_tfy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1430_12(), typeParam.Top_D_Hy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1348_12(), typeParam.Top_D_By, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1276_14(), typeParam.Top_D_twy, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1138_14(), typeParam.Top_D_tfy, False, typeParam.OriFamName)
            'パラメータ②：断面形状
            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode950_14(), typeParam.Top_Danmen_Keizyo_x, typeParam.OriFamName)
            ' The per-axis shape strings are written even when empty. The combined shape strings
            ' below are written only when non-empty, so an empty combined value leaves the
            ' parameter's existing text in place.
            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode748_14(), typeParam.Btm_Danmen_Keizyo_x, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode666_14(), typeParam.Top_Danmen_Keizyo_y, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode574_14(), typeParam.Btm_Danmen_Keizyo_y, typeParam.OriFamName)
            If typeParam.Top_Danmen_Keizyo <> "" Then
                RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode482_12(), typeParam.Top_Danmen_Keizyo, typeParam.OriFamName)
            End If
            If typeParam.Btm_Danmen_Keizyo <> "" Then
                RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode574_12(), typeParam.Btm_Danmen_Keizyo, typeParam.OriFamName)
            End If
            If typeParam.Top_Danmen_Keizyo <> "" Then
                RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode482_12(), typeParam.Top_Danmen_Keizyo, typeParam.OriFamName)
            End If
            If typeParam.Btm_Danmen_Keizyo <> "" Then
                RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode574_12(), typeParam.Btm_Danmen_Keizyo, typeParam.OriFamName)
            End If
            ' This step applies only when the original family name contains either of two codes.
            ' In that case the radius parameters are written a second time using a derived family
            ' name instead of OriFamName.
            If typeParam.OriFamName.Contains(EncodedStringTable.Decode264_10()) OrElse typeParam.OriFamName.Contains(EncodedStringTable.Decode178_8()) Then
                Dim familyName As String = typeParam.OriFamName
                ' The first code is tested first, so a name containing both codes takes this
                ' replacement. When the text to be replaced is absent, Replace returns the name
                ' unchanged.
                If typeParam.OriFamName.Contains(EncodedStringTable.Decode264_10()) Then
                    familyName = typeParam.OriFamName.Replace(EncodedStringTable.Decode268_4(), EncodedStringTable.Decode124_4())
                ElseIf typeParam.OriFamName.Contains(EncodedStringTable.Decode178_8()) Then
                    familyName = typeParam.OriFamName.Replace(EncodedStringTable.DecodeAt94Len2(), EncodedStringTable.Decode94_4())
                End If
                ' The derived name is mapped through Commons.MapFamilyName. The mapped name must
                ' equal the symbol's actual family name before anything is written, so a mismatch
                ' skips the block silently.
                Dim mappedName As String = Commons.MapFamilyName(familyName)
                If mappedName = symbol.FamilyName Then
                    ' These repeat the earlier Rx/Ry writes with the same values. The only
                    ' difference is that the derived familyName is passed as the last argument in
                    ' place of OriFamName.
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7102_8(), typeParam.Btm_Rx, False, familyName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4482_8(), typeParam.Btm_Ry, False, familyName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode7102_12(), typeParam.Btm_Rx, False, familyName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode4482_12(), typeParam.Btm_Ry, False, familyName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3236_8(), typeParam.Top_Rx, False, familyName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5726_8(), typeParam.Top_Ry, False, familyName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode3236_12(), typeParam.Top_Rx, False, familyName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode5726_12(), typeParam.Top_Ry, False, familyName)
                End If
            End If
        End If

        ' Material parameters form a separate group gated by ConvertFlags(6) or isNew, independent
        ' of the dimension group. One flag can therefore be on while the other is off.
        If ConvertFlags(6) = True OrElse isNew = True Then
            '材種
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode0_14(), typeParam.Top_Steel_Zaisyu_x, typeParam.OriFamName)
            ' The per-axis steel materials are set unconditionally inside this group. The combined
            ' Top and Btm materials below are written only when non-empty, and the infill concrete
            ' material is written last.
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode30450_14(), typeParam.Btm_Steel_Zaisyu_x, typeParam.OriFamName)
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode8172_14(), typeParam.Top_Steel_Zaisyu_y, typeParam.OriFamName)
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode26346_14(), typeParam.Btm_Steel_Zaisyu_y, typeParam.OriFamName)
            ' An empty Top_Steel_Zaisyu skips its write, so the material already on that parameter
            ' is kept.
            If typeParam.Top_Steel_Zaisyu <> "" Then
                RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode0_12(), typeParam.Top_Steel_Zaisyu, typeParam.OriFamName)
            End If
            If typeParam.Btm_Steel_Zaisyu <> "" Then
                RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode26346_12(), typeParam.Btm_Steel_Zaisyu, typeParam.OriFamName)
            End If
            If typeParam.Top_Steel_Zaisyu <> "" Then
                RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode0_12(), typeParam.Top_Steel_Zaisyu, typeParam.OriFamName)
            End If
            If typeParam.Btm_Steel_Zaisyu <> "" Then
                RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode26346_12(), typeParam.Btm_Steel_Zaisyu, typeParam.OriFamName)
            End If
            '中詰めコン
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode29790_20(), typeParam.Nakazume_Conc, typeParam.OriFamName)
        End If
    End Sub


End Class
