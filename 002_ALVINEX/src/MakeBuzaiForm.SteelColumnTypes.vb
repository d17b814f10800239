' Finds or creates the Revit family type for one column member described by SIRCADdata, then fills
' a CCCS_TypeParam with its section data. ResolveFamilySymbol builds a type name from the level's
' material text and the member's symbol. It picks a family name from the section pattern and from
' the side flags that ComputeSideOffsets or ClassifyMemberSection report, then maps, finds or
' loads that family before finding or duplicating the type. It reads and also writes shared state:
' the ratio fields of SIRCADdata.SCS.Dan, Commons.MappingReady, RevitData.ParamSetIds and the
' conversion log. Parameters are written to the type here only in difference mode, where a False
' from ShouldProcessChecks turns the result into Nothing.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the FamilySymbol, or Nothing when the family can't be found or loaded, the type
    ''' can't be duplicated, or the difference-mode checks fail. angle and CsParam are outputs:
    ''' angle is reset to 0 and becomes -180 only for left or down sides in the side-offset pattern
    ''' case. Because LoadFamily and Duplicate change the document, the caller must have a Revit
    ''' transaction open.
    ''' </summary>
    Private Function ResolveFamilySymbol(ByVal doc As Autodesk.Revit.DB.Document,
 ByVal pnum As Integer, ByVal bnum As Integer, ByVal d1 As Integer, ByVal d2 As Integer,
 ByRef angle As Double, ByVal Keizyo As Integer, ByRef CsParam As CCCS_TypeParam, ByVal NonStructFlag As Boolean) As FamilySymbol

        ' Family name chosen by the section pattern below; it stays empty when DanName matches no
        ' case, and the family lookup further down then runs with that empty name.
        Dim LR_Keizyo As String = ""

        ' Member symbol from the polygon record; the same expression is the fallback when symbol
        ' conversion returns an empty string.
        Dim FgoName_Sub As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(pnum).FgoName)

        Dim TypeName As String = ""

        Dim MaterialString As String
        ' The material text is the part of Tnam.Z(bnum) after the first occurrence of the table
        ' separator. If the separator is absent, IndexOf gives -1, so Substring(0) returns the
        ' whole name. If the separator ends the string, the suffix is empty and a name is built
        ' instead from bnum between two table strings, e.g. bnum 3 gives prefix & "3" & suffix.
        If SIRCADdata.Tnam.Z(bnum).Substring(SIRCADdata.Tnam.Z(bnum).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1) = "" Then
            MaterialString = EncodedStringTable.DecodeText256() & bnum.ToString & EncodedStringTable.З()        '----rev520 
        Else
            MaterialString = SIRCADdata.Tnam.Z(bnum).Substring(SIRCADdata.Tnam.Z(bnum).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1) '----rev520
        End If

        ' When IsLastFlagSet is on, every occurrence of StripText is removed from the material
        ' text before it becomes part of the type name.
        If IsLastFlagSet = True Then
            MaterialString = MaterialString.Replace(StripText, "")
        End If

        ' With symbol conversion on, FindOriginalFugo may replace the symbol; an empty answer
        ' means no match, so the polygon's own symbol is restored.
        If RevitData.ConvFugoFlag = True Then
            FgoName_Sub = FindOriginalFugo(RevitData.BuzaiFlag, bnum.ToString, FgoName_Sub)
            If FgoName_Sub = "" Then
                FgoName_Sub = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(pnum).FgoName)
            End If
        End If

        'rev501
        TypeName = MaterialString & FgoName_Sub
        ' The type name is the material text followed by the symbol; d1 = 2 adds a table suffix,
        ' so that variant gets a type distinct from the d1 = 1 variant of the same member.
        If d1 = 2 Then
            TypeName = TypeName & EncodedStringTable.Decode28982_6()
        End If


        ' Working copies of the Dan(1) section-shape strings for bottom and top, X and Y; they are
        ' normalized near the end and written to CsParam, while the shared record keeps its
        ' values.
        Dim TopDan_BXKEI As String
        Dim TopDan_BYKEI As String
        Dim TopDan_TXKEI As String
        Dim TopDan_TYKEI As String   'REV574

        Dim TopDan_XSMAT As String
        Dim TopDan_YSMAT As String
        Dim TopDan_TXSMAT As String
        Dim TopDan_TYSMAT As String 'REV574
        TopDan_BXKEI = SIRCADdata.SCS.Dan(1).BXKEI
        TopDan_BYKEI = SIRCADdata.SCS.Dan(1).BYKEI
        TopDan_TXKEI = SIRCADdata.SCS.Dan(1).TXKEI
        TopDan_TYKEI = SIRCADdata.SCS.Dan(1).TYKEI  'REV574

        ' GetSMat turns each Dan(1) material field into the steel material text stored later in
        ' CsParam.
        TopDan_XSMAT = GetSMat(SIRCADdata.SCS.Dan(1).BXMM)
        TopDan_YSMAT = GetSMat(SIRCADdata.SCS.Dan(1).BYMM)
        TopDan_TXSMAT = GetSMat(SIRCADdata.SCS.Dan(1).TXMM)
        TopDan_TYSMAT = GetSMat(SIRCADdata.SCS.Dan(1).TYMM)  'REV574

        '-----------------------------------------------------------------
        Dim DanName As String = ""
        Dim Dan_KEI_X As String = ""
        Dim Dan_KEI_Y As String = ""

        ' Side flags filled by ComputeSideOffsets or ClassifyMemberSection in some pattern cases;
        ' they stay False in the other cases. After the Select they also choose between full and
        ' derived side dimensions.
        Dim R_Flg As Boolean = False
        Dim L_Flg As Boolean = False
        Dim U_Flg As Boolean = False
        Dim D_Flg As Boolean = False

        Dim UL_Flg As Boolean = False
        Dim UR_Flg As Boolean = False

        Dim Ofs1 As Double
        Dim Ofs2 As Double
        Dim Ofs3 As Double
        Dim Ofs4 As Double

        '-----------------------------------------------------------------

        If d1 = 1 Then
            ' d1 = 1 reads the top pattern and shapes of Dan(1); any other d1 reads the bottom
            ' ones. The chosen X and Y shapes drive the family choice below.
            DanName = SIRCADdata.SCS.Dan(1).TPat      '上段
            Dan_KEI_X = SIRCADdata.SCS.Dan(1).TXKEI
            Dan_KEI_Y = SIRCADdata.SCS.Dan(1).TYKEI

        Else
            DanName = SIRCADdata.SCS.Dan(1).BPAT      '下段
            Dan_KEI_X = SIRCADdata.SCS.Dan(1).BXKEI
            Dan_KEI_Y = SIRCADdata.SCS.Dan(1).BYKEI
        End If

        Dim XX As Double = 0.0
        Dim YY As Double = 0.0
        Dim UY As Double = 0.0
        Dim DY As Double = 0.0
        Dim UX As Double = 0.0
        Dim LX As Double = 0.0
        Dim RX As Double = 0.0
        Dim out_Pname As String = EncodedStringTable.Decode730_12()

        ' CalculateCentroid is given the coordinate variables and the level side d1; the two
        ' differences below are taken from what those variables hold afterwards.
        CalculateCentroid(pnum, XX, YY, UY, DY, UX, LX, RX, d1)

        ' If YY differs from XX, or DY from UY, by more than 1e-6, d2 is set to -1; otherwise it
        ' stays 0. E.g. XX = YY = 10 with UY = 2 and DY = 2.5 gives horizon 0.5, so d2 = -1.
        Dim square As Double = YY - XX
        Dim horizon As Double = DY - UY
        d2 = 0

        If Math.Abs(square) > 0.000001 Or Math.Abs(horizon) > 0.000001 Then
            d2 = -1
        End If
        ' angle is reset so that a value from an earlier call never carries over.
        angle = 0


        ' Each case maps the section pattern to a family name in LR_Keizyo, and for some patterns
        ' it also appends side suffixes to TypeName.
        Select Case DanName
            Case EncodedStringTable.DecodeAt124Len2()

                ' An empty X shape means the Y shape is checked. When the bottom Y shape equals
                ' one of three table values, one family is used and a zero Dan(1).YRR is set to
                ' 0.5 in the shared record, so later reads of that ratio, including
                ' CsParam.Btm_Ry, see 0.5. The X branch does the same with BXKEI and XRR.
                If Dan_KEI_X = "" Then
                    If SIRCADdata.SCS.Dan(1).BYKEI = EncodedStringTable.DecodeAt124Len2() Or
                        SIRCADdata.SCS.Dan(1).BYKEI = EncodedStringTable.Decode11228_4() Or
                        SIRCADdata.SCS.Dan(1).BYKEI = EncodedStringTable.Decode5860_4() Then
                        LR_Keizyo = EncodedStringTable.Decode15696_28()
                        If SIRCADdata.SCS.Dan(1).YRR = 0 Then
                            SIRCADdata.SCS.Dan(1).YRR = 0.5
                        End If
                    Else
                        LR_Keizyo = EncodedStringTable.Decode15492_28()
                    End If
                Else
                    If SIRCADdata.SCS.Dan(1).BXKEI = EncodedStringTable.DecodeAt124Len2() Or
                        SIRCADdata.SCS.Dan(1).BXKEI = EncodedStringTable.Decode11228_4() Or
                        SIRCADdata.SCS.Dan(1).BXKEI = EncodedStringTable.Decode5860_4() Then
                        LR_Keizyo = EncodedStringTable.Decode15356_28()
                        If SIRCADdata.SCS.Dan(1).XRR = 0 Then
                            SIRCADdata.SCS.Dan(1).XRR = 0.5
                        End If
                    Else
                        LR_Keizyo = EncodedStringTable.Decode15022_28()
                    End If
                End If

            ' Four families are possible here. The choice depends on whether the relevant ratio is
            ' nonzero (YRR when the X shape is empty, else XRR) and on whether Dan(0).CFT equals
            ' the table value that also enables the concrete lookup near the end.
            Case EncodedStringTable.DecodeAt94Len2()

                If Dan_KEI_X = "" Then
                    If SIRCADdata.SCS.Dan(1).YRR <> 0 Then
                        If SIRCADdata.SCS.Dan(0).CFT = EncodedStringTable.Ώ() Then
                            LR_Keizyo = EncodedStringTable.Decode14824_32()
                        Else
                            LR_Keizyo = EncodedStringTable.Decode14540_28()
                        End If
                    Else
                        If SIRCADdata.SCS.Dan(0).CFT = EncodedStringTable.Ώ() Then
                            LR_Keizyo = EncodedStringTable.Decode24378_30()
                        Else
                            LR_Keizyo = EncodedStringTable.Decode14142_26()
                        End If
                    End If
                Else
                    If SIRCADdata.SCS.Dan(1).XRR <> 0 Then
                        If SIRCADdata.SCS.Dan(0).CFT = EncodedStringTable.Ώ() Then
                            LR_Keizyo = EncodedStringTable.Decode13878_32()
                        Else
                            LR_Keizyo = EncodedStringTable.Decode13574_28()
                        End If
                    Else
                        If SIRCADdata.SCS.Dan(0).CFT = EncodedStringTable.Ώ() Then
                            LR_Keizyo = EncodedStringTable.Decode13240_30()
                        Else
                            LR_Keizyo = EncodedStringTable.Decode13064_26()
                        End If
                    End If
                End If

            Case EncodedStringTable.Decode106_2()
                ' ComputeSideOffsets sets the side flags for this pattern. The base family depends
                ' on the X shape matching one of four table values, then on the Y shape; if
                ' neither matches, LR_Keizyo stays empty and only suffixes are added to it.
                ComputeSideOffsets(pnum, EncodedStringTable.Decode106_2(), R_Flg, L_Flg, U_Flg, D_Flg, Ofs1, Ofs2, Ofs3, Ofs4, d1)

                If Dan_KEI_X = EncodedStringTable.Decode268_4() Or Dan_KEI_X = EncodedStringTable.DecodeAt124Len2() Or Dan_KEI_X = EncodedStringTable.Decode11228_4() Or Dan_KEI_X = EncodedStringTable.Decode5860_4() Then
                    LR_Keizyo = EncodedStringTable.Decode12664_22()
                ElseIf Dan_KEI_Y = EncodedStringTable.Decode268_4() Or Dan_KEI_Y = EncodedStringTable.DecodeAt124Len2() Or Dan_KEI_Y = EncodedStringTable.Decode11228_4() Or Dan_KEI_Y = EncodedStringTable.Decode5860_4() Then
                    LR_Keizyo = EncodedStringTable.Decode12510_22()
                End If

                ' Each true flag appends the same suffix to both the type name and the family
                ' name, in R, L, U, D order; e.g. R and U both true gives TypeName & R suffix & U
                ' suffix. L or D also sets angle to -180.
                If R_Flg = True Then
                    TypeName = TypeName & EncodedStringTable.DecodeAt96Len2()
                    LR_Keizyo = LR_Keizyo & EncodedStringTable.DecodeAt96Len2()
                End If
                If L_Flg = True Then
                    TypeName = TypeName & EncodedStringTable.џ()
                    LR_Keizyo = LR_Keizyo & EncodedStringTable.џ()
                    angle = -180.0
                End If
                If U_Flg = True Then
                    TypeName = TypeName & EncodedStringTable.DecodeText324()
                    LR_Keizyo = LR_Keizyo & EncodedStringTable.DecodeText324()
                End If
                If D_Flg = True Then
                    TypeName = TypeName & EncodedStringTable.љ()
                    LR_Keizyo = LR_Keizyo & EncodedStringTable.љ()
                    angle = -180.0
                End If

            Case EncodedStringTable.џ()
                ' ClassifyMemberSection adds the upper-left and upper-right flags used here. UL is
                ' tested before UR, and the Y check runs after the X check, so a Y match replaces
                ' the name set by an X match.
                ClassifyMemberSection(pnum, EncodedStringTable.џ(), R_Flg, L_Flg, U_Flg, D_Flg, UL_Flg, UR_Flg, Ofs1, Ofs2, Ofs3, Ofs4, d1)

                If Dan_KEI_X = EncodedStringTable.Decode268_4() Or Dan_KEI_X = EncodedStringTable.DecodeAt124Len2() Or Dan_KEI_X = EncodedStringTable.Decode11228_4() Or Dan_KEI_X = EncodedStringTable.Decode5860_4() Then
                    If UL_Flg = True Then
                        LR_Keizyo = EncodedStringTable.Decode12314_24()
                    ElseIf UR_Flg = True Then
                        LR_Keizyo = EncodedStringTable.Decode12112_24()
                    End If
                End If
                If Dan_KEI_Y = EncodedStringTable.Decode268_4() Or Dan_KEI_Y = EncodedStringTable.DecodeAt124Len2() Or Dan_KEI_Y = EncodedStringTable.Decode11228_4() Or Dan_KEI_Y = EncodedStringTable.Decode5860_4() Then
                    If UL_Flg = True Then
                        LR_Keizyo = EncodedStringTable.Decode11910_24()
                    ElseIf UR_Flg = True Then
                        LR_Keizyo = EncodedStringTable.Decode11714_24()
                    End If
                End If

            ' The same CFT test as in the second case picks between two families for this pattern.
            Case EncodedStringTable.DecodeText327()
                If SIRCADdata.SCS.Dan(0).CFT = EncodedStringTable.Ώ() Then
                    LR_Keizyo = EncodedStringTable.Decode11530_28()
                Else
                    LR_Keizyo = EncodedStringTable.Decode11320_24()
                End If

            Case EncodedStringTable.Ц()
                LR_Keizyo = EncodedStringTable.Decode11140_20()

            Case EncodedStringTable.Decode10814_4()
                ' In this pattern, right or left picks the family while up or down only adds a
                ' type-name suffix; if both R and L are true, L's family wins because it is
                ' assigned last.
                ComputeSideOffsets(pnum, EncodedStringTable.Decode10814_4(), R_Flg, L_Flg, U_Flg, D_Flg, Ofs1, Ofs2, Ofs3, Ofs4, d1)
                If R_Flg = True Then LR_Keizyo = EncodedStringTable.Decode10980_24()
                If L_Flg = True Then LR_Keizyo = EncodedStringTable.Decode10798_24()
                If U_Flg = True Then TypeName = TypeName & EncodedStringTable.DecodeText324()
                If D_Flg = True Then TypeName = TypeName & EncodedStringTable.љ()

            Case EncodedStringTable.Decode10406_4()
                ' Mirror of the previous case: right or left adds type-name suffixes and up or
                ' down picks the family, with D winning over U.
                ComputeSideOffsets(pnum, EncodedStringTable.Decode10406_4(), R_Flg, L_Flg, U_Flg, D_Flg, Ofs1, Ofs2, Ofs3, Ofs4, d1)
                If R_Flg = True Then TypeName = TypeName & EncodedStringTable.DecodeAt96Len2()
                If L_Flg = True Then TypeName = TypeName & EncodedStringTable.џ()
                If U_Flg = True Then LR_Keizyo = EncodedStringTable.Decode10574_24()
                If D_Flg = True Then LR_Keizyo = EncodedStringTable.Decode10390_24()

        End Select

        ' The unmapped name is kept in CsParam.OriFamName for the fallback below and for the
        ' difference-mode material check. MappingReady is cleared here and set only when the
        ' mapped name differs from the original and is missing from the document.
        CsParam.OriFamName = LR_Keizyo
        LR_Keizyo = Commons.MapFamilyName(LR_Keizyo)
        Commons.MappingReady = False
        ' The family file path is FamilyPath, a table separator, the family name and a table
        ' extension; it is used only if the family has to be loaded.
        Dim FamilyName As String = SIRCADdata.FamilyPath & EncodedStringTable.Decode29588_4() & LR_Keizyo & EncodedStringTable.DecodeText159()

        ' ファミリを探してみる
        Dim OneFamily As Family = RevitUtils.GetFamily(doc, LR_Keizyo)
        ' Lookup order: the mapped name in the document, then the original name in the document,
        ' then loading the file for the original name. The missing-mapping warning is written once
        ' per distinct message because LogItem is checked first.
        If OneFamily Is Nothing Then
            If CsParam.OriFamName <> LR_Keizyo Then
                Commons.MappingReady = True
                Dim msg4 = EncodedStringTable.DecodeText160() & LR_Keizyo & EncodedStringTable.Decode10282_30() & CsParam.OriFamName & EncodedStringTable.Decode9950_16()
                If Convertlog.Log.LogItem.Contains(msg4) = False Then
                    Convertlog.Log.wm(msg4)
                End If
            End If
            LR_Keizyo = CsParam.OriFamName
            FamilyName = SIRCADdata.FamilyPath & EncodedStringTable.Decode29588_4() & LR_Keizyo & EncodedStringTable.DecodeText159()
            ' ファミリを探してみる
            OneFamily = RevitUtils.GetFamily(doc, LR_Keizyo)
            ' LoadFamily returns False when the file can't be loaded; the member then gets no type
            ' and the caller receives Nothing.
            If OneFamily Is Nothing Then
                ' ファミリが見つかりませんでした
                If doc.LoadFamily(FamilyName) = False Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText160() & LR_Keizyo & EncodedStringTable.Ь() & FamilyName)
                    Return Nothing
                End If

                ' After a successful load the family is looked up again by name; a miss here is
                ' also logged and returns Nothing.
                OneFamily = RevitUtils.GetFamily(doc, LR_Keizyo)
                If OneFamily Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText161() & LR_Keizyo & EncodedStringTable.Ь() & FamilyName)
                    Return Nothing
                Else
                    Convertlog.Log.wm(EncodedStringTable.Decode29560_28() & LR_Keizyo & EncodedStringTable.Ь() & FamilyName)
                End If
            End If

        End If

        Dim ISNEW As Boolean = False
        ' Type lookup tries a case-insensitive match on TypeName first, then an exact match. If
        ' neither finds one, the last symbol enumerated is duplicated under TypeName and ISNEW
        ' marks it as new; e.g. types "A" and "B" with TypeName "C" duplicates "B" as "C".
        Dim symbolIds As ICollection(Of ElementId) = OneFamily.GetFamilySymbolIds()
        Dim temp_FamilySymbol As FamilySymbol = Nothing
        Dim ansr_FamilySymbol As FamilySymbol = Nothing
        Dim F1 As Boolean = False

        For Each id As ElementId In symbolIds
            temp_FamilySymbol = TryCast(doc.GetElement(id), FamilySymbol)

            If temp_FamilySymbol.Name.Equals(TypeName, StringComparison.OrdinalIgnoreCase) = True Then
                F1 = True
                ansr_FamilySymbol = temp_FamilySymbol
                Exit For
            End If
        Next

        If F1 = False Then
            For Each id As ElementId In symbolIds
                temp_FamilySymbol = TryCast(doc.GetElement(id), FamilySymbol)

                If temp_FamilySymbol.Name.Equals(TypeName) = True Then
                    F1 = True
                    ansr_FamilySymbol = temp_FamilySymbol
                    Exit For
                End If
            Next
            If F1 = False Then
                ' Duplicate changes the document; a Nothing result is logged and ends the method.
                ansr_FamilySymbol = DirectCast(temp_FamilySymbol.Duplicate(TypeName), FamilySymbol)
                ISNEW = True
                If ansr_FamilySymbol Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText160() & OneFamily.Name & EncodedStringTable.Ь() & TypeName)
                    Return Nothing
                Else
                    Convertlog.Log.wm(EncodedStringTable.Decode29334_42() & OneFamily.Name & EncodedStringTable.Ь() & TypeName)
                End If
            End If
        End If

        ' The symbol id is added only when it is not already recorded, so the collection holds
        ' each symbol once across calls.
        If RevitData.ParamSetIds.Contains(ansr_FamilySymbol.Id) = True Then
        Else
            'タイプパラメータ設定済みのエレメントではない場合のみ設定する
            RevitData.ParamSetIds.Add(ansr_FamilySymbol.Id)
        End If


        CsParam.Fgo = FgoName_Sub

        ' Top_Flg is 1 only when Keizyo = 2 and d1 = 1; every other combination gives 0.
        If Keizyo = 2 Then
            If d1 = 1 Then
                CsParam.Top_Flg = 1
            Else
                CsParam.Top_Flg = 0
            End If
        Else
            CsParam.Top_Flg = 0
        End If


        ' The context carries the symbol and level that the predicate compares against.
        ' NonStructFlag selects ColumnSecondList with one predicate, or ColumnList with the other;
        ' when f ends up Nothing the ratios stay as they are.
        Dim context As ElementContext = New ElementContext()
        context.Fugo2 = FgoName_Sub
        context.Level = bnum
        Dim f As LevelRecord = New LevelRecord()
        If NonStructFlag = True Then
            f = SIRCADdata.ColumnSecondList.Find(AddressOf context.MatchesFugoInLevelRange)
        Else
            f = SIRCADdata.ColumnList.Find(AddressOf context.MatchesFugoInLevelRangeAlternate)
        End If


        If f IsNot Nothing Then
            ' Only positive ratios from the matched entry replace the shared Dan ratios, narrowed
            ' to Single. Top values go to Dan(0) and bottom values to Dan(1), and they stay in the
            ' shared record for later members.
            If f.TopRatioX > 0 Then
                SIRCADdata.SCS.Dan(0).XRR = CSng(f.TopRatioX)
            End If
            If f.TopRatioY > 0 Then
                SIRCADdata.SCS.Dan(0).YRR = CSng(f.TopRatioY)
            End If
            If f.BottomRatioX > 0 Then
                SIRCADdata.SCS.Dan(1).XRR = CSng(f.BottomRatioX)
            End If
            If f.BottomRatioY > 0 Then
                SIRCADdata.SCS.Dan(1).YRR = CSng(f.BottomRatioY)
            End If
        End If

        ' Bottom and top section sizes all come from Dan(1), and each _B field repeats its plain
        ' counterpart. Bottom ratios come from Dan(1), while top ratios come from Dan(0).
        CsParam.Btm_Hx = SIRCADdata.SCS.Dan(1).BXHH
        CsParam.Btm_Bx = SIRCADdata.SCS.Dan(1).BXBB
        CsParam.Btm_twx = SIRCADdata.SCS.Dan(1).BXTW
        CsParam.Btm_tfx = SIRCADdata.SCS.Dan(1).BXTF

        CsParam.Btm_Hy = SIRCADdata.SCS.Dan(1).BYHH
        CsParam.Btm_By = SIRCADdata.SCS.Dan(1).BYBB
        CsParam.Btm_twy = SIRCADdata.SCS.Dan(1).BYTW
        CsParam.Btm_tfy = SIRCADdata.SCS.Dan(1).BYTF

        CsParam.Btm_Hx_B = SIRCADdata.SCS.Dan(1).BXHH
        CsParam.Btm_Bx_B = SIRCADdata.SCS.Dan(1).BXBB
        CsParam.Btm_twx_B = SIRCADdata.SCS.Dan(1).BXTW
        CsParam.Btm_tfx_B = SIRCADdata.SCS.Dan(1).BXTF

        CsParam.Btm_Hy_B = SIRCADdata.SCS.Dan(1).BYHH
        CsParam.Btm_By_B = SIRCADdata.SCS.Dan(1).BYBB
        CsParam.Btm_twy_B = SIRCADdata.SCS.Dan(1).BYTW
        CsParam.Btm_tfy_B = SIRCADdata.SCS.Dan(1).BYTF

        CsParam.Btm_Rx = SIRCADdata.SCS.Dan(1).XRR
        CsParam.Btm_Ry = SIRCADdata.SCS.Dan(1).YRR

        CsParam.Top_Hx = SIRCADdata.SCS.Dan(1).TXHH
        CsParam.Top_Bx = SIRCADdata.SCS.Dan(1).TXBB
        CsParam.Top_twx = SIRCADdata.SCS.Dan(1).TXTW
        CsParam.Top_tfx = SIRCADdata.SCS.Dan(1).TXTF

        CsParam.Top_Hy = SIRCADdata.SCS.Dan(1).TYHH
        CsParam.Top_By = SIRCADdata.SCS.Dan(1).TYBB
        CsParam.Top_twy = SIRCADdata.SCS.Dan(1).TYTW
        CsParam.Top_tfy = SIRCADdata.SCS.Dan(1).TYTF

        CsParam.Top_Hx_B = SIRCADdata.SCS.Dan(1).TXHH
        CsParam.Top_Bx_B = SIRCADdata.SCS.Dan(1).TXBB
        CsParam.Top_twx_B = SIRCADdata.SCS.Dan(1).TXTW
        CsParam.Top_tfx_B = SIRCADdata.SCS.Dan(1).TXTF

        CsParam.Top_Hy_B = SIRCADdata.SCS.Dan(1).TYHH
        CsParam.Top_By_B = SIRCADdata.SCS.Dan(1).TYBB
        CsParam.Top_Twy_B = SIRCADdata.SCS.Dan(1).TYTW
        CsParam.Top_tfy_B = SIRCADdata.SCS.Dan(1).TYTF

        CsParam.Top_Rx = SIRCADdata.SCS.Dan(0).XRR
        CsParam.Top_Ry = SIRCADdata.SCS.Dan(0).YRR

        ' For each side, a true flag copies that side's real section height and flange thickness.
        ' Otherwise both are derived from the perpendicular width: height = width / 2 / 5 * 4 and
        ' flange = width / 2 / 4. E.g. BYBB = 400 gives Btm_L_Hx = 160 and Btm_L_tfx = 50. Width
        ' and web thickness always come from the section.
        If L_Flg Then
            CsParam.Btm_L_Hx = SIRCADdata.SCS.Dan(1).BXHH
        Else
            CsParam.Btm_L_Hx = SIRCADdata.SCS.Dan(1).BYBB / 2 / 5 * 4
        End If
        CsParam.Btm_L_Bx = SIRCADdata.SCS.Dan(1).BXBB
        CsParam.Btm_L_twx = SIRCADdata.SCS.Dan(1).BXTW

        If L_Flg Then
            CsParam.Btm_L_tfx = SIRCADdata.SCS.Dan(1).BXTF
        Else
            CsParam.Btm_L_tfx = SIRCADdata.SCS.Dan(1).BYBB / 2 / 4
        End If
        If R_Flg Then
            CsParam.Btm_R_Hx = SIRCADdata.SCS.Dan(1).BXHH
        Else
            CsParam.Btm_R_Hx = SIRCADdata.SCS.Dan(1).BYBB / 2 / 5 * 4
        End If
        CsParam.Btm_R_Bx = SIRCADdata.SCS.Dan(1).BXBB
        CsParam.Btm_R_twx = SIRCADdata.SCS.Dan(1).BXTW
        If R_Flg Then
            CsParam.Btm_R_tfx = SIRCADdata.SCS.Dan(1).BXTF
        Else
            CsParam.Btm_R_tfx = SIRCADdata.SCS.Dan(1).BYBB / 2 / 4
        End If
        ' Up and down sides use the X width BXBB for their derived values, mirroring the left and
        ' right sides, which use BYBB.
        If U_Flg Then
            CsParam.Btm_U_Hy = SIRCADdata.SCS.Dan(1).BYHH
        Else
            CsParam.Btm_U_Hy = SIRCADdata.SCS.Dan(1).BXBB / 2 / 5 * 4
        End If
        CsParam.Btm_U_By = SIRCADdata.SCS.Dan(1).BYBB
        CsParam.Btm_U_twy = SIRCADdata.SCS.Dan(1).BYTW
        If U_Flg Then
            CsParam.Btm_U_tfy = SIRCADdata.SCS.Dan(1).BYTF
        Else
            CsParam.Btm_U_tfy = SIRCADdata.SCS.Dan(1).BXBB / 2 / 4
        End If
        If D_Flg Then
            CsParam.Btm_D_Hy = SIRCADdata.SCS.Dan(1).BYHH
        Else
            CsParam.Btm_D_Hy = SIRCADdata.SCS.Dan(1).BXBB / 2 / 5 * 4
        End If
        CsParam.Btm_D_By = SIRCADdata.SCS.Dan(1).BYBB
        CsParam.Btm_D_twy = SIRCADdata.SCS.Dan(1).BYTW
        If D_Flg Then
            CsParam.Btm_D_tfy = SIRCADdata.SCS.Dan(1).BYTF
        Else
            CsParam.Btm_D_tfy = SIRCADdata.SCS.Dan(1).BXBB / 2 / 4
        End If

        ' Top side dimensions follow the same rule with the T fields of Dan(1): TYBB for left and
        ' right, TXBB for up and down.
        If L_Flg Then
            CsParam.Top_L_Hx = SIRCADdata.SCS.Dan(1).TXHH
        Else
            CsParam.Top_L_Hx = SIRCADdata.SCS.Dan(1).TYBB / 2 / 5 * 4
        End If
        CsParam.Top_L_Bx = SIRCADdata.SCS.Dan(1).TXBB
        CsParam.Top_L_twx = SIRCADdata.SCS.Dan(1).TXTW
        If L_Flg Then
            CsParam.Top_L_tfx = SIRCADdata.SCS.Dan(1).TXTF
        Else
            CsParam.Top_L_tfx = SIRCADdata.SCS.Dan(1).TYBB / 2 / 4
        End If
        If R_Flg Then
            CsParam.Top_R_Hx = SIRCADdata.SCS.Dan(1).TXHH
        Else
            CsParam.Top_R_Hx = SIRCADdata.SCS.Dan(1).TYBB / 2 / 5 * 4
        End If
        CsParam.Top_R_Bx = SIRCADdata.SCS.Dan(1).TXBB
        CsParam.Top_R_twx = SIRCADdata.SCS.Dan(1).TXTW
        If R_Flg Then
            CsParam.Top_R_tfx = SIRCADdata.SCS.Dan(1).TXTF
        Else
            CsParam.Top_R_tfx = SIRCADdata.SCS.Dan(1).TYBB / 2 / 4
        End If
        If U_Flg Then
            CsParam.Top_U_Hy = SIRCADdata.SCS.Dan(1).TYHH
        Else
            CsParam.Top_U_Hy = SIRCADdata.SCS.Dan(1).TXBB / 2 / 5 * 4
        End If
        CsParam.Top_U_By = SIRCADdata.SCS.Dan(1).TYBB
        CsParam.Top_U_twy = SIRCADdata.SCS.Dan(1).TYTW
        If U_Flg Then
            CsParam.Top_U_tfy = SIRCADdata.SCS.Dan(1).TYTF
        Else
            CsParam.Top_U_tfy = SIRCADdata.SCS.Dan(1).TXBB / 2 / 4
        End If
        If D_Flg Then
            CsParam.Top_D_Hy = SIRCADdata.SCS.Dan(1).TYHH
        Else
            CsParam.Top_D_Hy = SIRCADdata.SCS.Dan(1).TXBB / 2 / 5 * 4
        End If
        CsParam.Top_D_By = SIRCADdata.SCS.Dan(1).TYBB
        CsParam.Top_D_twy = SIRCADdata.SCS.Dan(1).TYTW
        If D_Flg Then
            CsParam.Top_D_tfy = SIRCADdata.SCS.Dan(1).TYTF
        Else
            CsParam.Top_D_tfy = SIRCADdata.SCS.Dan(1).TXBB / 2 / 4
        End If

        ' TYPE_KAIHUU keeps the whole Tnam.Z(bnum) string, unlike MaterialString, which holds only
        ' the part after the separator.
        Dim TYPE_KAIHUU As String = SIRCADdata.Tnam.Z(bnum)
        ' Each of the four shape copies that equals the second pattern's case value is replaced by
        ' another table value before being written to CsParam.
        If TopDan_BXKEI = EncodedStringTable.DecodeAt94Len2() Then
            TopDan_BXKEI = EncodedStringTable.Decode10202_4()
        End If

        If TopDan_BYKEI = EncodedStringTable.DecodeAt94Len2() Then
            TopDan_BYKEI = EncodedStringTable.Decode10202_4()
        End If

        If TopDan_TXKEI = EncodedStringTable.DecodeAt94Len2() Then
            TopDan_TXKEI = EncodedStringTable.Decode10202_4()
        End If

        If TopDan_TYKEI = EncodedStringTable.DecodeAt94Len2() Then
            TopDan_TYKEI = EncodedStringTable.Decode10202_4()
        End If

        CsParam.Fgo = FgoName_Sub

        CsParam.Kai1 = TYPE_KAIHUU
        CsParam.Kai2 = TYPE_KAIHUU

        CsParam.Top_Danmen_Keizyo_x = TopDan_TXKEI
        CsParam.Btm_Danmen_Keizyo_x = TopDan_BXKEI
        CsParam.Top_Steel_Zaisyu_x = TopDan_TXSMAT
        CsParam.Btm_Steel_Zaisyu_x = TopDan_XSMAT

        CsParam.Top_Danmen_Keizyo_y = TopDan_TYKEI
        CsParam.Btm_Danmen_Keizyo_y = TopDan_BYKEI
        CsParam.Top_Steel_Zaisyu_y = TopDan_TYSMAT
        CsParam.Btm_Steel_Zaisyu_y = TopDan_YSMAT

        ' The combined shape and material fields take the X value first and then the Y value, so a
        ' non-empty Y value wins. E.g. BXKEI set and BYKEI empty keeps the X shape, while both set
        ' keeps the Y shape; empty values leave whatever CsParam already held.
        If TopDan_BXKEI <> "" Then
            CsParam.Btm_Danmen_Keizyo = TopDan_BXKEI
        End If

        If TopDan_TXKEI <> "" Then
            CsParam.Top_Danmen_Keizyo = TopDan_TXKEI
        End If
        If TopDan_XSMAT <> "" Then CsParam.Btm_Steel_Zaisyu = TopDan_XSMAT
        If TopDan_TXSMAT <> "" Then CsParam.Top_Steel_Zaisyu = TopDan_TXSMAT


        If TopDan_BYKEI <> "" Then
            CsParam.Btm_Danmen_Keizyo = TopDan_BYKEI
        End If

        If TopDan_TYKEI <> "" Then
            CsParam.Top_Danmen_Keizyo = TopDan_TYKEI
        End If
        If TopDan_YSMAT <> "" Then CsParam.Btm_Steel_Zaisyu = TopDan_YSMAT
        If TopDan_TYSMAT <> "" Then CsParam.Top_Steel_Zaisyu = TopDan_TYSMAT 'rev574

        ' When CFT matches the table value, MaterialArray_Conc is scanned from index 1 for the
        ' first entry of this polygon. That entry's ConcFC, with a table prefix, becomes
        ' Nakazume_Conc; no match writes an empty string.
        If SIRCADdata.SCS.Dan(0).CFT = EncodedStringTable.Ώ() Then
            Dim CK1 As String = ""
            Dim sLen As Integer = UBound(SIRCADdata.MaterialArray_Conc)
            For i As Integer = 1 To sLen
                If SIRCADdata.MaterialArray_Conc(i).PolyRec = pnum Then
                    CK1 = EncodedStringTable.DecodeText439() & SIRCADdata.MaterialArray_Conc(i).ConcFC
                    Exit For
                End If
            Next
            CsParam.Nakazume_Conc = CK1
        End If

        ' Parameters are written here only in difference mode, and only for types not in the
        ' filter list, which is checked with the upper-cased type name. Other modes return the
        ' symbol with CsParam filled for the caller to use.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If IsInFilterList(DiffIndex.Column, TypeName.ToUpper, bnum) = False Then
                ApplyParametersToFamily(ansr_FamilySymbol, Nothing, CsParam, ISNEW)
                ' ConvertFlags must hold at least seven entries. The steel material is skipped
                ' when QuavoniaFlag is 1 and the original family name contains the marker.
                If ConvertFlags(6) = True Then
                    If SCNPCheck.QuavoniaFlag = 1 AndAlso CsParam.OriFamName.Contains(EncodedStringTable.Decode11552_6()) Then
                    Else
                        RevitUtils.SetParameter_Steel2(ansr_FamilySymbol, GetSteelMaterialIndex(pnum, DiffIndex.Column, d1, True))
                    End If
                End If
            End If
            ' In difference mode a False from ShouldProcessChecks makes the caller receive
            ' Nothing, even if the type was found or created above.
            If ShouldProcessChecks() = False Then
                Return Nothing
            End If
        End If

        Return ansr_FamilySymbol
    End Function


End Class
