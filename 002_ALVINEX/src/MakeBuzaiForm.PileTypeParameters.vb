' Finds or creates the Revit family type for a pile and writes pile and FFF parameter values onto
' family types or instances. LoadFamilySymbol looks up the pile family first under its mapped name
' and then under its original name, loading the family file only when neither is in the document.
' It then picks or duplicates a type named after the group key and fills the ByRef Kui_TypeParam
' record from the converted data. In difference mode it hands that record to SetKuiParameters with
' no instance. SetFffParameters follows the same pattern for FFF_TypeParam records, with writes
' gated by ConvertFlags entries and by a flag that forces label and detail values to be written.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 杭のファミリタイプを取得または作成する
    ''' </summary>
    Private Function LoadFamilySymbol(qy As DB.Document, ByVal sn As Integer, ByVal so As Integer, ByRef qB As Kui_TypeParam) As DB.FamilySymbol
        ' The group key is the type name to find or create. It is also the key matched against
        ' pile table rows and against the difference filter list.
        Dim GumiKey As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(sn).FgoName)  '組み記号
        Dim NewFamName As String = EncodedStringTable.DecodeKuiFamilyName()
        ' The unmapped name is kept in the record because every later parameter write passes it
        ' along, and the fallback below returns to it.
        qB.OriFamName = NewFamName
        NewFamName = Commons.MapFamilyName(NewFamName)
        ' Reset on every call and set True only when the mapped family is absent and its name
        ' differs from the original, so afterwards it reflects only this lookup.
        Commons.MappingReady = False

        Dim path1 As String = SIRCADdata.FamilyPath + EncodedStringTable.DecodeKuiFamilyFolder() + NewFamName + EncodedStringTable.DecodeText159()
        ' If the document already has the family under the mapped name, no file is loaded and the
        ' original name is never consulted.
        Dim q As DB.Family = RevitUtils.GetFamily(qy, NewFamName)
        'ファミリが存在しなければ読み込む
        If q Is Nothing Then
            If Not (qB.OriFamName = NewFamName) Then
                Commons.MappingReady = True
                Dim wLogItem As String = EncodedStringTable.DecodeText160() + NewFamName + EncodedStringTable.Decode10282_30() + qB.OriFamName + EncodedStringTable.Decode9950_16()
                ' The mapping message is written only if the log does not already contain it, so
                ' many piles with the same mapping add a single line.
                If Not Convertlog.Log.LogItem.Contains(wLogItem) Then
                    Convertlog.Log.wm(wLogItem)
                End If
            End If

            ' Falls back to the original name; when no mapping changed the name, this repeats the
            ' same lookup.
            NewFamName = qB.OriFamName
            path1 = SIRCADdata.FamilyPath + EncodedStringTable.DecodeKuiFamilyFolder() + NewFamName + EncodedStringTable.DecodeText159()
            q = RevitUtils.GetFamily(qy, NewFamName)
            If q Is Nothing Then

                ' A failed load logs the path and returns Nothing, so the pile gets no type.
                If Not qy.LoadFamily(path1) Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText160() + NewFamName + EncodedStringTable.DecodeAppliedFileLabel() + path1)
                    Return Nothing
                End If
                ' Re-queried by name because LoadFamily is used here only for its Boolean result,
                ' not for the family it loaded.
                q = RevitUtils.GetFamily(qy, NewFamName)
                If q Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText161() + NewFamName + EncodedStringTable.DecodeAppliedFileLabel() + path1)
                    Return Nothing
                End If
                Convertlog.Log.wm(EncodedStringTable.DecodeFamilyLoadedMessage() + NewFamName + EncodedStringTable.DecodeAppliedFileLabel() + path1)
            End If
        End If


        Dim flgNew As Boolean = False '新たに作成するなら
        Dim v As DB.FamilySymbol = Nothing '抽出されたファミリの型
        ' All types of the family, resolved from their ids; elements that are not FamilySymbol are
        ' dropped by OfType.
        Dim Typelist = q.GetFamilySymbolIds.Select(Function(x) qy.GetElement(x)).OfType(Of DB.FamilySymbol).ToList

        For Each v_Exam As DB.FamilySymbol In Typelist '候補の族を上で検索する
            ' Case-insensitive comparison, e.g. a type named "p1" matches key "P1"; the first
            ' match in the list wins.
            If v_Exam.Name.ToUpper = GumiKey.ToUpper Then '候補の族の名前が一致したら
                v = v_Exam
                Exit For
            End If
        Next
        ' With no matching type, the first existing type is duplicated under the key, so it starts
        ' with that type's values, and flgNew marks it as new. A family with no types leaves v as
        ' Nothing and takes the error path below.
        If v Is Nothing AndAlso Typelist.Count > 0 Then
            flgNew = True
            v = TryCast(Typelist.First.Duplicate(GumiKey), DB.FamilySymbol)
        End If

        If v Is Nothing Then
            Convertlog.Log.wm(EncodedStringTable.DecodeText160() + q.Name) : Return Nothing
        End If
        ' Revit requires a symbol to be active before instances of it are placed.
        If Not v.IsActive Then v.Activate()

        ' The so-th entry is used for both Kai1 and Kai2 below.
        Dim iti As String = SIRCADdata.Tnam.Z(so)  '位置
        qB.Fgo = GumiKey
        qB.Kai1 = iti
        qB.Kai2 = iti
        ' The level value comes from one shared setting, so every pile gets the same one.
        qB.Kui_Level = SIRCADdata.FFS.KUIDep

        ' Rebar data is filled only when a pile table row's KisoFugo matches the key. Otherwise the
        ' rebar lists keep their prior values and SetKuiParameters
        ' stops after the level.
        If SIRCADdata.KUIsta.Any(Function(p) p.KisoFugo = GumiKey) Then

            ' If several rows share the key, only the first is used. Each pair takes indexes 1 and
            ' 2, with first argument 0 feeding the _Top lists and 1 the _Foot lists, e.g.
            ' D_main_Top = {SelectKindValue(0,1), SelectKindValue(0,2)}.
            Dim pKui = SIRCADdata.KUIsta.First(Function(p) p.KisoFugo = GumiKey)
            qB.D_main_Top = New List(Of Integer) From {pKui.SelectKindValue(0, 1), pKui.SelectKindValue(0, 2)}
            qB.N_main_Top = New List(Of Integer) From {pKui.SelectKinValue(0, 1), pKui.SelectKinValue(0, 2)}
            qB.D_main_Foot = New List(Of Integer) From {pKui.SelectKindValue(1, 1), pKui.SelectKindValue(1, 2)}
            qB.N_main_Foot = New List(Of Integer) From {pKui.SelectKinValue(1, 1), pKui.SelectKinValue(1, 2)}
            ' D_Hoop pairs HOOPxA1 with HOOPxB1, and P_Hoop pairs HOOPxA2 with HOOPxB2.
            qB.D_Hoop = New List(Of Integer) From {pKui.HOOPxA1, pKui.HOOPxB1}
            qB.P_Hoop = New List(Of Integer) From {pKui.HOOPxA2, pKui.HOOPxB2}

            '▼サマリー表の表記のため追加
            qB.M_main_Top = New List(Of String) From {FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, qB.D_main_Top(0)), FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, qB.D_main_Top(1))}
            ' Material strings are looked up from the diameters stored just above, with the other
            ' three numeric arguments fixed at 0. They therefore depend on the D lists being
            ' filled first.
            qB.M_main_Foot = New List(Of String) From {FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, qB.D_main_Foot(0)), FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, qB.D_main_Foot(1))}
            qB.M_Hoop = New List(Of String) From {FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, qB.D_Hoop(0)), FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, qB.D_Hoop(1))}

        End If

        ' Only in difference mode, and only for keys not in the Foundation filter list, are
        ' parameters written here, on the type alone. Because flgNew is passed as flgWriteFgo, the
        ' label and rebar values are forced only for a just-duplicated type; an existing type gets
        ' rebar values only when ConvertFlags(3) is set. In other modes this method writes no
        ' parameters.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference AndAlso Not (IsInFilterList(MakeBuzaiForm.DiffIndex.Foundation, GumiKey.ToUpper, so)) Then
            '差異モードでは一部パラメータを更新する
            SetKuiParameters(v, Nothing, qB, flgNew)
        End If

        ' The returned symbol is active, and qB has been filled even when no parameters were
        ' written.
        Return v
    End Function

    ''' <summary>
    ''' Every setter receives both givenFs and givenFi along with OriFamName. Dimensions need
    ''' ConvertFlags(2) or flgWriteFgo, rebar counts, diameters and materials need ConvertFlags(3)
    ''' or flgWriteFgo, and both Kai strings are always written.
    ''' </summary>
    Private Sub SetFffParameters(givenFs As DB.FamilySymbol, givenFi As DB.FamilyInstance, paramB As FFF_TypeParam, flgNew As Boolean, flgWriteFgo As Boolean)
        If ConvertFlags(2) OrElse flgWriteFgo Then 'UIがチェックされていれば、あるいは記号を書き込むことを指示された場合に書き込む

            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBeamWidth(), paramB.B1, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBeamDepth(), paramB.B2, False, paramB.OriFamName)
            ' Skipped for a newly duplicated type, which keeps the value copied from its source
            ' type.
            If Not flgNew Then
                RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamFlangeMaxWidth(), paramB.D, False, paramB.OriFamName)
            End If
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamFlangeWidth(), paramB.D1, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamFlangeDepth(), paramB.D2, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamNotchLengthA(), paramB.KiriA, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamNotchLengthB(), paramB.KiriB, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamNotchLengthC(), paramB.KiriC, False, paramB.OriFamName)

        End If
        'ラベル用
        If flgWriteFgo Then
            ' The label is written only when forced, so without the flag an existing label value
            ' is left unchanged.
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeAt996Len4(), paramB.Fgo, paramB.OriFamName)
        End If
        ' Written regardless of either flag.
        RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.Decode8490_4(), paramB.Kai1, paramB.OriFamName)
        RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.Decode8428_4(), paramB.Kai2, paramB.OriFamName)
        'なお開口符号はサマリーに使用するため、記号を書き込むことを指示していない場合、かつ開口符号を書き込まない場合も書き込む

        If ConvertFlags(3) OrElse flgWriteFgo Then
            '▼サマリー表の表記のため追記
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamTopHorizontalCount(), paramB.Top_Yoco_Kei, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamTopVerticalCount(), paramB.Top_Tate_Kei, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamTopDiagonalCount(), paramB.Top_Naname_Kei, False, paramB.OriFamName)
            '下端筋
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomHorizontalCount(), paramB.Btm_Yoco_Kei, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomVerticalCount(), paramB.Btm_Tate_Kei, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomDiagonalCount(), paramB.Btm_Naname_Kei, False, paramB.OriFamName)

            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamTopHorizontalDiameter(), paramB.Top_Yoco_Num, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamTopVerticalDiameter(), paramB.Top_Tate_Num, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamTopDiagonalDiameter(), paramB.Top_Naname_Num, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomHorizontalDiameter(), paramB.Btm_Yoco_Num, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomVerticalDiameter(), paramB.Btm_Tate_Num, False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomDiagonalDiameter(), paramB.Btm_Naname_Num, False, paramB.OriFamName)

            '上下端筋の素材

            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamTopHorizontalMaterial(), paramB.Mate(0), paramB.OriFamName)
            ' Together with the line above, Mate is read at indexes 0 through 5, so it must hold
            ' at least six entries whenever this block runs.
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamTopVerticalMaterial(), paramB.Mate(1), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamTopDiagonalMaterial(), paramB.Mate(2), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomHorizontalMaterial(), paramB.Mate(3), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomVerticalMaterial(), paramB.Mate(4), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamBottomDiagonalMaterial(), paramB.Mate(5), paramB.OriFamName)

        End If

    End Sub

    ''' <summary>
    ''' 各種パラメータに数値を書き込む
    ''' </summary>
    Private Sub SetKuiParameters(givenFs As DB.FamilySymbol, givenFi As DB.FamilyInstance, paramB As Kui_TypeParam, flgWriteFgo As Boolean)

        ' When called from LoadFamilySymbol, this is True only for a newly duplicated type.
        If flgWriteFgo Then
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeAt996Len4(), paramB.Fgo, paramB.OriFamName)
        End If

        RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.Decode8490_4(), paramB.Kai1, paramB.OriFamName)
        RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.Decode8428_4(), paramB.Kai2, paramB.OriFamName)

        ' The Kai strings and the level are written even when no pile table row matched the key.
        RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamKuiLevel(), paramB.Kui_Level, False, paramB.OriFamName)
        'KUIハシゴ情報
        If paramB.N_main_Top Is Nothing Then Return
        ' Only N_main_Top is checked, because LoadFamilySymbol fills all the paired lists
        ' together, two entries each. A record whose N_main_Top is Nothing or holds fewer than two
        ' entries stops here, so none of the indexed reads below run.
        If paramB.N_main_Top.Count < 2 Then Return
        ' Same gate as the rebar block in SetFffParameters: ConvertFlags(3), or a forced write for
        ' a new type.
        If ConvertFlags(3) OrElse flgWriteFgo Then
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamUpperBarCount1(), paramB.N_main_Top(0), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamUpperBarDiameter1(), paramB.D_main_Top(0), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamUpperBarCount2(), paramB.N_main_Top(1), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamUpperBarDiameter2(), paramB.D_main_Top(1), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamLowerBarCount1(), paramB.N_main_Foot(0), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamLowerBarDiameter1(), paramB.D_main_Foot(0), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamLowerBarCount2(), paramB.N_main_Foot(1), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamLowerBarDiameter2(), paramB.D_main_Foot(1), False, paramB.OriFamName)

            ' Index 0 and 1 follow the A and B hoop values paired in LoadFamilySymbol.
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamHoopDiameter1(), paramB.D_Hoop(0), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamHoopPitch1(), paramB.P_Hoop(0), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamHoopDiameter2(), paramB.D_Hoop(1), False, paramB.OriFamName)
            RevitUtils.SetParameter_Number3(givenFs, givenFi, EncodedStringTable.DecodeParamHoopPitch2(), paramB.P_Hoop(1), False, paramB.OriFamName)

            ' Each material string pairs with the diameter written at the same index above, since
            ' it was looked up from that diameter.
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamTopMaterial1(), paramB.M_main_Top(0), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamTopMaterial2(), paramB.M_main_Top(1), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamFootMaterial1(), paramB.M_main_Foot(0), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamFootMaterial2(), paramB.M_main_Foot(1), paramB.OriFamName)

            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamHoopMaterial1(), paramB.M_Hoop(0), paramB.OriFamName)
            RevitUtils.SetParameter_String3(givenFs, givenFi, EncodedStringTable.DecodeParamHoopMaterial2(), paramB.M_Hoop(1), paramB.OriFamName)

        End If

    End Sub

End Class
