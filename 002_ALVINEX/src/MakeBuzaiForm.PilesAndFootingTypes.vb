' Places footing family instances in a Revit document from the polygon and solid data held in
' SIRCADdata, and resolves the family type those instances use. ResolveBuzaiSymbol picks a family
' name from SIRCADdata.FFS.Type, loads that family if the document lacks it, finds or duplicates a
' type named after the polygon's code, and fills the FamPm object with sizes, cut lengths and
' rebar data. CreateBuzaiElements walks a list of polygon indexes. For each solid it creates an
' instance, or in Difference mode reuses, retypes or deletes a nearby existing one, then sets its
' material, elevation and parameters. Both methods read the shared SIRCADdata.FFS record, so its
' contents at call time decide family, sizes and parameters, and both write to the shared
' conversion log.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns every instance placed, reused or kept by the filter. Returns the partial set when
    ''' the area check fails or creation fails. Returns Nothing when Difference mode rejects a
    ''' solid. Polygon j comes from polyArray, so polyArray holds indexes into
    ''' SIRCADdata.PolygonArrayNew. The z argument is the floor index used for the level, the grid
    ''' height and the Difference filters.
    ''' </summary>
    Private Function CreateBuzaiElements(ByVal uiApp As UIApplication, ByVal doc As Document, ByVal buzaiSymbol As FamilySymbol,
                              ByVal polyArray() As Integer, ByVal Polyniti As Integer, ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal taniFlag As Boolean, ByVal FamPm As Kui_TypeParam) As ElementSet

        '戻り値となるエレメントセットのインスタンスを生成
        Dim instanceSet As ElementSet = uiApp.Application.Create.NewElementSet()
        Call instanceSet.Clear()

        ' The loop starts at 1, so element 0 of polyArray is never read. An array whose upper
        ' bound is 0 yields an empty set.
        Dim Cpos As Integer = UBound(polyArray)
        ' Both start as Nothing. Each solid builds a new PileLevelFilter, and each Difference
        ' check builds a new DiffState, from the previous instance, so one object is chained
        ' through all iterations of both loops.
        Dim INDEX As PileLevelFilter = Nothing
        Dim matchi As DiffState = Nothing

        For i1 As Integer = 1 To Cpos
            Dim j As Integer = polyArray(i1)

            Dim Solids As Integer = 0

            ' When taniFlag is set, the x, y, z position must lie in the column convert area.
            ' Otherwise the method returns at once, which skips this polygon and all remaining
            ' polygons, not just the current one.
            If taniFlag = True Then

                Dim pitch2 As Boolean = False
                Dim pitch As Boolean = False
                If ScadTool.CheckConvertArea(x, y, z, SIRCADdata.ConvAllSkeleton, DiffIndex.Column) = True Then
                    pitch2 = True
                End If

                If pitch2 = False Then
                    pitch = True
                    Return instanceSet
                End If

                ' Appends one rebar record per polygon. It grows with ten spare slots, so if the
                ' upper bound is 5 and the counter reaches 6, the array is resized to 16 and the
                ' next ten records need no resize. Rec stores i1, the position in polyArray, not
                ' the polygon index j.
                SIRCADdata.KuiInfoForRebarN = SIRCADdata.KuiInfoForRebarN + 1
                If UBound(SIRCADdata.KuiInfoForRebar) < SIRCADdata.KuiInfoForRebarN Then
                    ReDim Preserve SIRCADdata.KuiInfoForRebar(SIRCADdata.KuiInfoForRebarN + 10)
                End If
                SIRCADdata.KuiInfoForRebar(SIRCADdata.KuiInfoForRebarN).STX = x
                SIRCADdata.KuiInfoForRebar(SIRCADdata.KuiInfoForRebarN).STY = y
                SIRCADdata.KuiInfoForRebar(SIRCADdata.KuiInfoForRebarN).STZ = z
                SIRCADdata.KuiInfoForRebar(SIRCADdata.KuiInfoForRebarN).Rec = i1
            End If


            ' A polygon with SolidNum 0 produces no instance and no entry in the returned set.
            Dim TumoriYukaz As Integer = SIRCADdata.PolygonArrayNew(j).SolidNum


            For Solids = 1 To TumoriYukaz
                INDEX = New PileLevelFilter(INDEX)
                ' The insertion point is vertex 2 of each solid, shifted by the Revit origin
                ' passed through ConvertTool.inch2mm. Z is also lowered by FFS.KUIDep. All three
                ' values stay in the units of the polygon data until they are converted for
                ' Origin.
                Dim cx As Double = SIRCADdata.PolygonArrayNew(j).SolidN(Solids).XYZ(2).X + ConvertTool.inch2mm(RevitData.RevitOriginX)
                Dim cy As Double = SIRCADdata.PolygonArrayNew(j).SolidN(Solids).XYZ(2).Y + ConvertTool.inch2mm(RevitData.RevitOriginY)
                Dim cz As Double = SIRCADdata.PolygonArrayNew(j).SolidN(Solids).XYZ(2).Z + ConvertTool.inch2mm(RevitData.RevitOriginZ) - SIRCADdata.FFS.KUIDep
                ' A KKAI of -1 means not yet resolved. It is set once: to 0 when KSOU equals the
                ' STR_Soukatsu_Revit entry, otherwise to the numeric value of KSOU, where text
                ' that Val cannot read gives 0.
                If SIRCADdata.FFH.KKAI = -1 Then
                    If SIRCADdata.FFS.KSOU = EncodedStringTable.STR_Soukatsu_Revit Then
                        SIRCADdata.FFH.KKAI = 0
                    Else
                        SIRCADdata.FFH.KKAI = CInt(Val(SIRCADdata.FFS.KSOU))
                    End If
                End If
                ' Clamps KKAI into 0 to Nspz+1. With Nspz = 5, a KSOU of "9" gives 9, which is
                ' above 6, so KKAI becomes 0.
                If SIRCADdata.FFH.KKAI < 0 Or SIRCADdata.FFH.KKAI > SIRCADdata.Nspz + 1 Then
                    SIRCADdata.FFH.KKAI = 0
                End If

                Dim flrNumber As Integer = z
                ' Gives the elevation relative to floor z's grid height. For example, cz = 2500,
                ' Zpos(z) = 3000 and Z1level = 0 give -500. That value is written to
                ' INSTANCE_ELEVATION_PARAM further down.
                Dim levelHeight As Double = cz - SIRCADdata.BasicGrid.Zpos(flrNumber) + SIRCADdata.Z1level
                Dim selectLevel As Element = RevitUtils.GetLevelElement(uiApp, SIRCADdata.Tnam.Z(flrNumber))
                Dim levelId As Level = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(flrNumber))
                ' Origin is stored on the filter object because the grade lookups, the Difference
                ' candidate search and the tolerance check all read it from there.
                INDEX.Origin = New XYZ(ConvertTool.mm2inch(cx), ConvertTool.mm2inch(cy), ConvertTool.mm2inch(cz))

                ' Revit requires a family symbol to be active before NewFamilyInstance can place
                ' it.
                If buzaiSymbol.IsActive = False Then
                    buzaiSymbol.Activate()
                End If

                Dim ConcFC As String = ""
                ' Level is set to 0 before the lookups. ItemList is searched first with
                ' IsKindOneInRange, and only if that finds nothing with IsKindZeroInRange. The
                ' first match supplies the grade text after the DecodeText439 prefix.
                INDEX.Level = 0
                Dim finded As ConcreteGrade = SIRCADdata.ItemList.Find(AddressOf INDEX.IsKindOneInRange)
                If Not (finded Is Nothing) Then
                    ConcFC = EncodedStringTable.DecodeText439() + finded.GetGradeText()
                Else
                    finded = SIRCADdata.ItemList.Find(AddressOf INDEX.IsKindZeroInRange)
                    If Not (finded Is Nothing) Then
                        ConcFC = EncodedStringTable.DecodeText439() + finded.GetGradeText()
                    End If
                End If

                ' If no ItemList entry matched, the first MaterialArray_Conc entry (from index 1)
                ' whose PolyRec equals Polyniti supplies the grade. If none matches, ConcFC stays
                ' empty.
                If ConcFC = "" Then
                    For m0 As Integer = 1 To UBound(SIRCADdata.MaterialArray_Conc)
                        If SIRCADdata.MaterialArray_Conc(m0).PolyRec = Polyniti Then
                            ConcFC = EncodedStringTable.DecodeText439() & SIRCADdata.MaterialArray_Conc(m0).ConcFC
                            Exit For
                        End If
                    Next
                End If

                ' con_Mat becomes the index of the first material whose upper-cased name contains
                ' ConcFC anywhere, since InStr is a substring match. An empty ConcFC skips the
                ' search.
                Dim con_Mat As Integer = -1
                If ConcFC <> "" Then
                    For i As Integer = 0 To UBound(RevitUtils.con_Materials)
                        If InStr(StrConv(RevitUtils.con_Materials(i).MaterialName, vbUpperCase), ConcFC) > 0 Then
                            con_Mat = i
                            Exit For
                        End If
                    Next
                End If
                ' Falls back to the material named exactly ConcNASI. If that is also absent, -1
                ' reaches SetParameter_Conc.
                If con_Mat = -1 Then
                    For i As Integer = 0 To UBound(RevitUtils.con_Materials)
                        If RevitUtils.con_Materials(i).MaterialName = (EncodedStringTable.ConcNASI) Then
                            con_Mat = i
                            Exit For
                        End If
                    Next
                End If

                Dim insKabe As FamilyInstance = Nothing
                ' createFlg stays True unless an existing instance is reused. A True value forces
                ' every parameter group below to be written.
                Dim createFlg As Boolean = True
                ' In Difference mode the nearest Foundation candidate to Origin decides the
                ' action. A name on the filter list keeps the existing instance untouched.
                ' Otherwise a candidate within MatchTolerance of its Point1 is reused and retyped
                ' if needed, and a farther one is deleted. With no candidate, creation needs the
                ' floor in the selected origins and ConvertFlags(7).
                If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                    matchi = New DiffState(matchi)
                    Dim difIndex As DiffIndex = DiffIndex.Foundation
                    matchi.Segment = BraceCandidates(difIndex).Find(AddressOf INDEX.IsNearOriginPile)
                    Dim difFamI As FamilyInstance = If(matchi.Segment Is Nothing, Nothing, TryCast(matchi.Segment.Instance, FamilyInstance))
                    ' The existing instance's type name is compared when there is one, otherwise
                    ' the symbol about to be placed. Either way it is upper-cased for
                    ' IsInFilterList.
                    Dim difName As String = If(difFamI Is Nothing, buzaiSymbol.Name, difFamI.Symbol.Name.ToUpper)
                    If IsInFilterList(difIndex, difName.ToUpper, z) Then
                        If difFamI IsNot Nothing Then instanceSet.Insert(difFamI)
                        Continue For
                    Else
                        If matchi.Segment IsNot Nothing Then
                            ' Removing the matched candidate from the list stops a later solid
                            ' from matching, reusing or deleting the same instance again.
                            BraceCandidates(difIndex).RemoveAll(AddressOf matchi.IsSameInstance)
                            ' When floor z is not among the selected origins, the whole call
                            ' returns Nothing, and instances already collected are not returned.
                            If Not IsInSelectedOrigin(z, difIndex) Then
                                Return Nothing
                            End If
                            If matchi.Segment.Point1.DistanceTo(INDEX.Origin) <= MatchTolerance Then
                                If difFamI.Symbol.Id <> buzaiSymbol.Id Then difFamI.ChangeTypeId(buzaiSymbol.Id)
                                insKabe = difFamI
                                createFlg = False
                            Else
                                doc.Delete(difFamI.Id)
                            End If
                        Else
                            If Not IsInSelectedOrigin(z, difIndex) Then
                                Return Nothing
                            End If
                            If ConvertFlags(7) = False Then Return Nothing
                        End If
                    End If
                End If

                If insKabe Is Nothing Then
                    ' Creation is attempted only when no instance was reused. Regenerate brings
                    ' the document up to date before the new instance's parameters are read and
                    ' set below.
                    insKabe = doc.Create.NewFamilyInstance(INDEX.Origin, buzaiSymbol, selectLevel, levelId, Autodesk.Revit.DB.Structure.StructuralType.Footing)
                    Call doc.Regenerate()

                    If insKabe Is Nothing Then
                        Call Convertlog.Log.wm(EncodedStringTable.ToriSippai)
                        Return instanceSet
                    End If

                    Convertlog.Log.wm(EncodedStringTable.KaisiTori & buzaiSymbol.Name)

                    ' The rebar record gets the element id only for newly created instances. When
                    ' a polygon has several solids, each creation overwrites Eid, so the record
                    ' ends with the last one.
                    If taniFlag = True Then
                        SIRCADdata.KuiInfoForRebar(SIRCADdata.KuiInfoForRebarN).Eid = insKabe.Id
                    End If
                End If

                ' For reused instances each parameter group is rewritten only when its
                ' ConvertFlags entry is set. For example, with ConvertFlags(4) False a reused
                ' instance keeps its elevation.
                If ConvertFlags(2) OrElse createFlg Then
                    RevitUtils.SetParameter_Number3(buzaiSymbol, insKabe, EncodedStringTable.BuzaiCode, SIRCADdata.FFS.KEI, False, FamPm.OriFamName)
                    RevitUtils.SetParameter_Number3(buzaiSymbol, insKabe, EncodedStringTable.BuzaiUpperLevels, SIRCADdata.FFS.KUIL, False, FamPm.OriFamName)
                End If
                If ConvertFlags(9) OrElse createFlg Then
                    '材料
                    RevitUtils.SetParameter_Conc(insKabe, con_Mat)
                End If
                Dim innerParam As Parameter = insKabe.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM)

                If Not (innerParam Is Nothing) Then
                    If ConvertFlags(4) OrElse createFlg Then
                        ' Writes the elevation only when it differs by more than 0.00001 from the
                        ' current value. A failed Set is logged with the parameter name and the
                        ' wanted value, and processing continues.
                        If (Math.Abs(ConvertTool.inch2mm(innerParam.AsDouble()) - levelHeight) > 0.00001) Then
                            If innerParam.Set(ConvertTool.mm2inch(levelHeight)) = False Then
                                Convertlog.Log.wm(EncodedStringTable.ValueChange2 & innerParam.Definition.Name & EncodedStringTable.FolderNoWa & CStr(levelHeight))
                            End If
                        End If
                    End If
                End If

                ' SetKuiParameters runs only in Normal mode, so reused instances in Difference
                ' mode keep their other type and instance parameters.
                If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then SetKuiParameters(buzaiSymbol, insKabe, FamPm, createFlg)
                ' ReferenceElevation is only ever lowered, to the lowest cz + Zpos(z) - KUIL -
                ' 1000 seen, after conversion. For example, cz = -500, Zpos = 3000 and KUIL = 1500
                ' give -1000 before conversion.
                If ConvertTool.mm2inch(cz + SIRCADdata.BasicGrid.Zpos(flrNumber) - SIRCADdata.FFS.KUIL - 1000) < MakeLevelForm.ReferenceElevation Then MakeLevelForm.ReferenceElevation = ConvertTool.mm2inch(cz + SIRCADdata.BasicGrid.Zpos(flrNumber) - SIRCADdata.FFS.KUIL - 1000)
                instanceSet.Insert(insKabe)
            Next
        Next
        Return instanceSet
    End Function

    ''' <summary>
    ''' fugo indexes PolygonArrayNew and supplies the type name and the vertices. polyi indexes
    ''' Tnam.Z for the floor name and is passed to the Difference filter. FamPm is filled in place.
    ''' The method returns Nothing when the family cannot be loaded or found, or when a type cannot
    ''' be duplicated.
    ''' </summary>
    Private Function ResolveBuzaiSymbol(ByVal doc As Document, ByVal fugo As Integer, ByVal polyi As Integer, ByRef FamPm As FFF_TypeParam) As FamilySymbol
        Dim fugo1 As String = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(fugo).FgoName)
        ' With ConvFugoFlag set, the code name is mapped through FindOriginalFugo. An empty
        ' mapping result falls back to the polygon's own name after NoSpc.
        If RevitData.ConvFugoFlag Then
            fugo1 = FindOriginalFugo(RevitData.BuzaiFlag, EncodedStringTable.Wall, fugo1)
            If fugo1 = "" Then
                fugo1 = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(fugo).FgoName)
            End If
        Else
            fugo1 = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(fugo).FgoName)
        End If

        Dim FamilyName As String = ""
        ' The family is chosen by shape code. Codes 12, 21 and 32 share one family. Codes 41, 71
        ' and 101 also depend on DXY, and a DXY matching neither direction leaves the name empty.
        ' Any other code uses STYPE18 when FH1 and FH2 differ, otherwise STYPE1.
        Select Case SIRCADdata.FFS.Type
            Case 1
                FamilyName = EncodedStringTable.WallSTYPE1
            Case 11
                FamilyName = EncodedStringTable.WallSTYPE11
            Case 31
                FamilyName = EncodedStringTable.WallSTYPE31
            Case 12, 21, 32
                FamilyName = EncodedStringTable.WallSTYPE12
            Case 33
                FamilyName = EncodedStringTable.WallSTYPE33
            Case 41
                Select Case SIRCADdata.FFS.DXY
                    Case EncodedStringTable.DirectionY
                        FamilyName = EncodedStringTable.WallSTYPE41
                    Case EncodedStringTable.DirectionX
                        FamilyName = EncodedStringTable.WallSTYPE42
                End Select
            Case 71, 101
                Select Case SIRCADdata.FFS.DXY
                    Case EncodedStringTable.DirectionY
                        FamilyName = EncodedStringTable.WallPathArcY
                    Case EncodedStringTable.DirectionX
                        FamilyName = EncodedStringTable.WallPathArcX
                End Select
            Case Else
                If SIRCADdata.FFS.FH1 <> SIRCADdata.FFS.FH2 Then
                    FamilyName = EncodedStringTable.WallSTYPE18
                Else
                    FamilyName = EncodedStringTable.WallSTYPE1
                End If
        End Select

        ' OriFamName keeps the unmapped name. MapFamilyName may substitute a different one, and
        ' the original is used again if the mapped family is absent.
        FamPm.OriFamName = FamilyName
        FamilyName = Commons.MapFamilyName(FamilyName)

        ' MappingReady is reset on every call. It becomes True only when a mapped name differs
        ' from the original and its family is missing from the document. The resulting message is
        ' logged once, because LogItem is checked first.
        Commons.MappingReady = False
        Dim fullPath As String = SIRCADdata.FamilyPath & EncodedStringTable.PathKabe & FamilyName & EncodedStringTable.DecodeText159()
        '族をドキュメント内で検索
        Dim familyElement As Family = RevitUtils.GetFamily(doc, FamilyName)
        If familyElement Is Nothing Then
            If FamPm.OriFamName <> FamilyName Then
                Commons.MappingReady = True

                Dim strMsg As String
                strMsg = EncodedStringTable.DecodeText160() & FamilyName & EncodedStringTable.Decode10282_30() & FamPm.OriFamName & EncodedStringTable.Decode9950_16()
                If Not Convertlog.Log.LogItem.Contains(strMsg) Then
                    Call Convertlog.Log.wm(strMsg)
                End If
            End If
            FamilyName = FamPm.OriFamName

            fullPath = SIRCADdata.FamilyPath & EncodedStringTable.PathKabe & FamilyName & EncodedStringTable.DecodeText159()
            familyElement = RevitUtils.GetFamily(doc, FamilyName)
            ' The family is loaded from FamilyPath, PathKabe, the name and the DecodeText159
            ' suffix. It is looked up again after loading, and a failed load or a still-missing
            ' family returns Nothing after logging.
            If familyElement Is Nothing Then
                If Not (doc.LoadFamily(fullPath)) Then
                    Call Convertlog.Log.wm(EncodedStringTable.DecodeText160() & FamilyName & EncodedStringTable.FolderNoWa & fullPath)
                    Return Nothing
                End If
                familyElement = RevitUtils.GetFamily(doc, FamilyName)
                If familyElement Is Nothing Then
                    Call Convertlog.Log.wm(EncodedStringTable.DecodeText161() & FamilyName & EncodedStringTable.FolderNoWa & fullPath)
                    Return Nothing
                End If
                Call Convertlog.Log.wm(EncodedStringTable.KaztoriLoadKanry & FamilyName & EncodedStringTable.FolderNoWa & fullPath)
            End If
        End If

        '２．図面に存在するタイプ族から、さらに名前をキーに選択
        Dim createFlg As Boolean = False
        Dim type As FamilySymbol = Nothing
        Dim oneSymbol As ElementId = Nothing
        Dim tmpTypeEle As FamilySymbol = Nothing

        ' Type lookup runs in three passes. First an exact, case-sensitive name match. Then a
        ' case-insensitive match, which rewrites fugo1 into a composite of the existing type name
        ' and the code. Then an exact search for that composite name.
        Dim symbolList = familyElement.GetFamilySymbolIds()
        Dim find As Boolean = False
        For Each oneSymbol In symbolList
            type = TryCast(doc.GetElement(oneSymbol), FamilySymbol)
            If type.Name.Equals(fugo1) Then
                find = True
                tmpTypeEle = type
                Exit For
            End If
        Next
        If find = False Then
            For Each oneSymbol In symbolList
                type = TryCast(doc.GetElement(oneSymbol), FamilySymbol)
                If type.Name.Equals(fugo1, StringComparison.OrdinalIgnoreCase) Then
                    fugo1 = type.Name & EncodedStringTable.DecodeText208() & fugo1 & EncodedStringTable.DisRelay2
                    Exit For
                End If
            Next

            For Each oneSymbol In symbolList
                type = TryCast(doc.GetElement(oneSymbol), FamilySymbol)
                If type.Name.Equals(fugo1) Then
                    find = True
                    tmpTypeEle = type
                    Exit For
                End If
            Next

            ' When no pass finds a type, a new one named fugo1 is duplicated from type. That is
            ' the last symbol visited, which is the last symbol in the family's list because the
            ' final loop ran to the end. createFlg records the creation for SetFffParameters.
            If find = False Then
                tmpTypeEle = type.Duplicate(fugo1)
                createFlg = True
                If tmpTypeEle Is Nothing Then
                    Call Convertlog.Log.wm(EncodedStringTable.DecodeText160() & familyElement.Name & EncodedStringTable.FolderNoWa & fugo1)
                    Return Nothing
                Else
                    Call Convertlog.Log.wm(EncodedStringTable.KaztoriType & familyElement.Name & EncodedStringTable.FolderNoWa & fugo1)
                End If
            End If
        End If
        ' ParamSetIds receives each type id only once, however many polygons resolve to the same
        ' type.
        If RevitData.ParamSetIds.Contains(tmpTypeEle.Id) Then
        Else
            RevitData.ParamSetIds.Add(tmpTypeEle.Id)
        End If
        Dim di1 As Parameter = Nothing
        ' Each shape branch copies BB1, BB2 and FH1 into B1, B2 and D. The non-rectangular shapes
        ' also derive cut lengths from the X and Y of solid 1's vertices, read 1-based so index 0
        ' stays unused. CalcVertical writes a point into its last two arguments, and
        ' PointPointDist measures between points.
        If SIRCADdata.FFS.Type = 11 Then
            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1
        ElseIf SIRCADdata.FFS.Type = 31 Then
            Dim X(6) As Double
            Dim Y(6) As Double
            Dim z(6) As Double
            For ss As Integer = 1 To 6
                X(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).X
                Y(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Y
                z(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Z
            Next

            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1
            '点１。２の重心
            Dim Ten1GX As Double = (X(1) + X(6)) / 2.0#
            Dim Ten1GY As Double = (Y(1) + Y(6)) / 2.0#

            Dim Ten2GX As Double = (X(3) + X(4)) / 2.0#
            Dim Ten2GY As Double = (Y(3) + Y(4)) / 2.0#
            Dim kiriPX As Double = 0
            Dim kiriPY As Double = 0
            Dim KiriQX As Double = 0
            Dim QiriQY As Double = 0
            '----------------------
            CalcFigure.CalcVertical(X(2), Y(2), Ten1GX, Ten1GY, Ten2GX, Ten2GY, kiriPX, kiriPY)
            CalcFigure.CalcVertical(X(3), Y(3), Ten1GX, Ten1GY, Ten2GX, Ten2GY, KiriQX, QiriQY)

            '点Pから点qの距離

            Dim Kyori As Double = CalcFigure.PointPointDist(kiriPX, kiriPY, KiriQX, QiriQY)
            FamPm.KiriA = Kyori

            '----------------------

            kiriPX = 0
            kiriPY = 0

            ' KiriB starts from vertex 2 against vertices 3 and 4 and is measured to vertex 3.
            ' KiriC below pairs vertex 2's result with vertex 1's result against the same two
            ' vertices.
            CalcFigure.CalcVertical(X(2), Y(2), X(3), Y(3), X(4), Y(4), kiriPX, kiriPY)
            '点Pから点qの距離

            Kyori = CalcFigure.PointPointDist(kiriPX, kiriPY, X(3), Y(3))
            FamPm.KiriB = Kyori
            '----------------------

            kiriPX = 0
            kiriPY = 0
            KiriQX = 0
            QiriQY = 0

            CalcFigure.CalcVertical(X(2), Y(2), X(3), Y(3), X(4), Y(4), kiriPX, kiriPY)
            CalcFigure.CalcVertical(X(1), Y(1), X(3), Y(3), X(4), Y(4), KiriQX, QiriQY)

            '点Pから点qの距離

            Kyori = CalcFigure.PointPointDist(kiriPX, kiriPY, KiriQX, QiriQY)
            FamPm.KiriC = Kyori
        ElseIf SIRCADdata.FFS.Type = 12 Or SIRCADdata.FFS.Type = 21 Or SIRCADdata.FFS.Type = 32 Then
            Dim X(5) As Double
            Dim Y(5) As Double
            Dim z(5) As Double
            For ss As Integer = 1 To 5
                X(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).X
                Y(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Y
                z(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Z
            Next

            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1

            Dim kiriPX As Double = 0
            Dim kiriPY As Double = 0
            ' Shapes 12, 21 and 32 read five vertices. KiriA comes from vertex 4 against vertices
            ' 2 and 3, measured to vertex 3. KiriB comes from vertex 3 against vertices 4 and 5,
            ' measured to vertex 4.
            CalcFigure.CalcVertical(X(4), Y(4), X(2), Y(2), X(3), Y(3), kiriPX, kiriPY)

            '点Pから点qの距離

            Dim Kyori As Double = CalcFigure.PointPointDist(kiriPX, kiriPY, X(3), Y(3))
            FamPm.KiriA = Kyori

            '----------------------
            kiriPX = 0
            kiriPY = 0

            CalcFigure.CalcVertical(X(3), Y(3), X(4), Y(4), X(5), Y(5), kiriPX, kiriPY)
            '点Pから点qの距離

            Kyori = CalcFigure.PointPointDist(kiriPX, kiriPY, X(4), Y(4))
            FamPm.KiriB = Kyori
            '----------------------
        ElseIf SIRCADdata.FFS.Type = 33 Then
            Dim X(6) As Double
            Dim Y(6) As Double
            Dim z(6) As Double
            For ss As Integer = 1 To 6
                X(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).X
                Y(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Y
                z(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Z
            Next

            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1

            Dim kiriPX As Double = 0
            Dim kiriPY As Double = 0
            ' Shape 33 measures KiriA from vertex 2 against vertices 1 and 6 to vertex 1, and
            ' KiriB from vertex 1 against vertices 1 and 2... measured to vertex 2.
            CalcFigure.CalcVertical(X(2), Y(2), X(1), Y(1), X(6), Y(6), kiriPX, kiriPY)

            '点Pから点qの距離

            Dim Kyori As Double = CalcFigure.PointPointDist(kiriPX, kiriPY, X(1), Y(1))
            FamPm.KiriA = Kyori

            '----------------------
            kiriPX = 0
            kiriPY = 0

            CalcFigure.CalcVertical(X(1), Y(1), X(2), Y(2), X(3), Y(3), kiriPX, kiriPY)
            '点Pから点qの距離

            Kyori = CalcFigure.PointPointDist(kiriPX, kiriPY, X(2), Y(2))
            FamPm.KiriB = Kyori
            '----------------------
        ElseIf SIRCADdata.FFS.Type = 41 And SIRCADdata.FFS.DXY = EncodedStringTable.DirectionY Then
            Dim X(6) As Double
            Dim Y(6) As Double
            Dim z(6) As Double
            For ss As Integer = 1 To 6
                X(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).X
                Y(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Y
                z(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Z
            Next

            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1

            Dim kiriPX As Double = 0
            Dim kiriPY As Double = 0
            CalcFigure.CalcVertical(X(2), Y(2), X(3), Y(3), X(4), Y(4), kiriPX, kiriPY)

            '点Pから点qの距離

            Dim Kyori As Double = CalcFigure.PointPointDist(kiriPX, kiriPY, X(3), Y(3))
            FamPm.KiriA = Kyori

            '----------------------
            kiriPX = 0
            kiriPY = 0

            CalcFigure.CalcVertical(X(3), Y(3), X(1), Y(1), X(2), Y(2), kiriPX, kiriPY)
            '点Pから点qの距離

            Kyori = CalcFigure.PointPointDist(kiriPX, kiriPY, X(2), Y(2))
            FamPm.KiriB = Kyori
            '----------------------
        ElseIf SIRCADdata.FFS.Type = 41 And SIRCADdata.FFS.DXY = EncodedStringTable.DirectionX Then
            Dim X(6) As Double
            Dim Y(6) As Double
            Dim z(6) As Double
            For ss As Integer = 1 To 6
                X(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).X
                Y(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Y
                z(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Z
            Next

            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1

            Dim kiriPX As Double = 0
            Dim kiriPY As Double = 0
            CalcFigure.CalcVertical(X(4), Y(4), X(2), Y(2), X(3), Y(3), kiriPX, kiriPY)

            '点Pから点qの距離

            Dim Kyori As Double = CalcFigure.PointPointDist(kiriPX, kiriPY, X(3), Y(3))
            FamPm.KiriA = Kyori

            '----------------------
            kiriPX = 0
            kiriPY = 0

            CalcFigure.CalcVertical(X(3), Y(3), X(4), Y(4), X(5), Y(5), kiriPX, kiriPY)
            '点Pから点qの距離

            Kyori = CalcFigure.PointPointDist(kiriPX, kiriPY, X(4), Y(4))
            FamPm.KiriB = Kyori
            '----------------------
        ElseIf (SIRCADdata.FFS.Type = 71 Or SIRCADdata.FFS.Type = 101) And SIRCADdata.FFS.DXY = EncodedStringTable.DirectionY Then
            Dim X(6) As Double
            Dim Y(6) As Double
            Dim z(6) As Double
            For ss As Integer = 1 To 6
                X(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).X
                Y(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Y
                z(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Z
            Next

            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1

            Dim kiriPX As Double = 0
            Dim kiriPY As Double = 0
            CalcFigure.CalcVertical(X(1), Y(1), X(2), Y(2), X(3), Y(3), kiriPX, kiriPY)

            '点Pから点qの距離

            Dim Kyori As Double = CalcFigure.PointPointDist(kiriPX, kiriPY, X(2), Y(2))
            FamPm.KiriA = Kyori

        ElseIf (SIRCADdata.FFS.Type = 71 Or SIRCADdata.FFS.Type = 101) And SIRCADdata.FFS.DXY = EncodedStringTable.DirectionX Then
            Dim X(6) As Double
            Dim Y(6) As Double
            Dim z(6) As Double
            For ss As Integer = 1 To 6
                X(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).X
                Y(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Y
                z(ss) = SIRCADdata.PolygonArrayNew(fugo).SolidN(1).XYZ(ss).Z
            Next

            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1

            Dim kiriPX As Double = 0
            Dim kiriPY As Double = 0
            CalcFigure.CalcVertical(X(1), Y(1), X(2), Y(2), X(3), Y(3), kiriPX, kiriPY)

            '点Pから点qの距離

            Dim Kyori As Double = CalcFigure.PointPointDist(kiriPX, kiriPY, X(2), Y(2))
            FamPm.KiriA = Kyori
        ElseIf SIRCADdata.FFS.FH1 <> SIRCADdata.FFS.FH2 Then
            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D1 = SIRCADdata.FFS.FH1
            FamPm.D2 = SIRCADdata.FFS.FH2
        Else
            FamPm.B1 = SIRCADdata.FFS.BB1
            FamPm.B2 = SIRCADdata.FFS.BB2
            FamPm.D = SIRCADdata.FFS.FH1
        End If

        ' Rebar sizes are parsed from the FFS text fields with ExtractNumber. Kai1 and Kai2 both
        ' take floor polyi's name, so the type spans a single floor.
        Dim UpperThick = ExtractNumber(SIRCADdata.FFS.UTKEI)
        Dim UpperS = ExtractNumber(SIRCADdata.FFS.UYKEI)
        Dim UpperK = ExtractNumber(SIRCADdata.FFS.UNKEI)
        Dim LowerThick = ExtractNumber(SIRCADdata.FFS.DTKEI)
        Dim LowerS = ExtractNumber(SIRCADdata.FFS.DYKEI)
        Dim LowerK = ExtractNumber(SIRCADdata.FFS.DNKEI)
        Dim kai1 = SIRCADdata.Tnam.Z(polyi)

        FamPm.Fgo = fugo1
        FamPm.Kai1 = kai1
        FamPm.Kai2 = kai1
        FamPm.Top_Yoco_Kei = UpperS
        FamPm.Top_Tate_Kei = UpperThick
        FamPm.Top_Naname_Kei = UpperK
        FamPm.Btm_Yoco_Kei = LowerS
        FamPm.Btm_Tate_Kei = LowerThick
        FamPm.Btm_Naname_Kei = LowerK
        FamPm.Top_Yoco_Num = SIRCADdata.FFS.UYNUM
        FamPm.Top_Tate_Num = SIRCADdata.FFS.UTNUM
        FamPm.Top_Naname_Num = SIRCADdata.FFS.UNNUM

        FamPm.Btm_Yoco_Num = SIRCADdata.FFS.DYNUM
        FamPm.Btm_Tate_Num = SIRCADdata.FFS.DTNUM
        FamPm.Btm_Naname_Num = SIRCADdata.FFS.DNNUM
        ' The six material entries follow the same order as the size fields above: top Yoco, Tate
        ' and Naname, then bottom Yoco, Tate and Naname.
        FamPm.Mate = New List(Of String) From {
            FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, UpperS),
            FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, UpperThick),
            FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, UpperK),
            FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, LowerS),
            FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, LowerThick),
            FindMatchingMaterial(SIRCADdata.SupportList, 0, 0, 0, LowerK)
            }

        ' In Difference mode, type parameters are written here only when the code is not on the
        ' Foundation filter list. KiriExists is True only for shapes outside the listed codes
        ' whose FH1 and FH2 differ, which is the same case that filled D1 and D2.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If Not IsInFilterList(DiffIndex.Foundation, fugo1.ToUpper, polyi) Then
                Dim KiriExists As Boolean = False

                Select Case SIRCADdata.FFS.Type
                    Case 11, 12, 21, 31, 32, 33, 41, 71, 101
                    Case Else
                        If SIRCADdata.FFS.FH1 <> SIRCADdata.FFS.FH2 Then
                            KiriExists = True
                        End If
                End Select

                SetFffParameters(tmpTypeEle, Nothing, FamPm, KiriExists, createFlg)
            End If
        End If
        Return tmpTypeEle
    End Function
End Class
