' Turns polygon solids from SIRCADdata into Revit floors and prepares the floor types they use.
' GetOrCreateFloorType builds a type name from the member code and group name, then finds or
' duplicates a floor type and gives it a single structural layer whose thickness comes from
' SIRCADdata.SLS.ATU. BuildFloors takes a type and a level index and makes one sloped or flat
' floor per solid, plus an analytical panel linked to each new floor. In Difference mode,
' BuildFloors first looks in BraceCandidates for an existing slab with matching points, and
' reuses, retypes, keeps or deletes that slab. Both functions report failure by returning False or
' Nothing after writing to Convertlog.
Option Strict Off
Option Explicit On
Imports App.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports ClientDll.Const

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False as soon as any solid has duplicate points, or when the Difference-mode origin
    ''' or flag checks refuse it, so solids after that one are not processed; returns True after
    ''' every solid is handled.
    ''' </summary>
    Private Function BuildFloors(ByVal app As UIApplication, ByVal doc As Document, ByVal ft As FloorType, ByVal it As Integer, ByVal Level2Index As Integer) As Boolean
        Dim scnt As Integer
        Dim cnt = SIRCADdata.PolygonArrayNew(it).SolidNum
        For scnt = 1 To cnt '複数のソリッドデータを有する場合
            Dim lvl As Level '床レベル
            Dim myfloor As Floor = Nothing
            Dim ds(0) As DistofSide '辺長さ格納用配列を定義

            'Slab登録用 CurveArray オブジェクトの新規作成
            Dim myCurveArray As Autodesk.Revit.DB.CurveArray = app.Application.Create.NewCurveArray
            Dim slabPnum As Integer = SIRCADdata.PolygonArrayNew(it).SolidN(scnt).PointNum
            Dim sumZ As Double = 0
            Dim countp As Integer = 0
            Dim countall As Integer = 0
            ' Only indices 1 to slabPnum\2 are filled; for example, slabPnum = 8 gives arrays
            ' 0..4, and the loop below writes entries 1..4.
            Dim px(slabPnum \ 2), py(slabPnum \ 2), pz(slabPnum \ 2) As Double ' ポリゴンの最大数
            Dim settaia_points As New List(Of XYZ)
            Dim panel_points As New List(Of XYZ)
            Dim curves As New List(Of Curve)
            ' Reads only the second half of the solid's point list; slabPnum / 2 is a Double here,
            ' so with slabPnum = 8 the loop runs j = 5..8.
            For j As Integer = slabPnum / 2 + 1 To slabPnum
                With SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(j)
                    settaia_points.Add(SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(j).ToXYZ)    'まだ種別登録前なので、面設定用点群は種別や部材符号に関わらず全てを登録
                    countall = countall + 1

                    Dim x1 As Double, y1 As Double, z1 As Double
                    x1 = .X : y1 = .Y : z1 = .z

                    ' Rounds each coordinate to 0.001 mm, so 12.3456 becomes Int(12345.6 + 0.5) /
                    ' 1000 = 12.346, before the Revit origin and Z1level offsets are added in mm.
                    x1 = Int(x1 * 1000 + 0.5) / 1000
                    y1 = Int(y1 * 1000 + 0.5) / 1000
                    z1 = Int(z1 * 1000 + 0.5) / 1000
                    x1 += ConvertTool.inch2mm(RevitData.RevitOriginX)
                    y1 += ConvertTool.inch2mm(RevitData.RevitOriginY)
                    ' z1 is kept in mm so that sumZ below is a mm total; only the XYZ stored in
                    ' panel_points and px/py/pz is converted back with mm2inch.
                    z1 = z1 + ConvertTool.inch2mm(RevitData.RevitOriginZ) + SIRCADdata.Z1level
                    Dim xyz As New XYZ(ConvertTool.mm2inch(x1), ConvertTool.mm2inch(y1), ConvertTool.mm2inch(z1))
                    panel_points.Add(xyz)

                    countp = countp + 1
                    px(countp) = xyz.X : py(countp) = xyz.Y : pz(countp) = xyz.Z
                    sumZ = sumZ + z1
                End With
            Next
            '上下面にずれた座標を設定しているため、存在しない辺が生成されている可能性があるため、同じポイントの場合生成しない。
            Dim pnum = UBound(px)
            Dim ip = 1
            Dim pointExist As Boolean = False
            ' Compares every point with every other by exact equality after rounding; one match
            ' anywhere stops the search and rejects the whole call.
            Do
                Dim px1 = px(ip)
                Dim py1 = py(ip)
                Dim pz1 = pz(ip)
                For i = 1 To pnum
                    If i <> ip Then
                        Dim px2 = px(i)
                        Dim py2 = py(i)
                        Dim pz2 = pz(i)
                        If px1 = px2 AndAlso py1 = py2 AndAlso pz1 = pz2 Then
                            pointExist = True
                            Exit For
                        End If
                    End If
                Next
                If pointExist Then Exit Do
                ip += 1
            Loop While ip <= pnum
            If pointExist Then
                Convertlog.Log.wm(EncodedStringTable.Decode23766_54())
                Return False
            End If
            ' Average height of the read points, in mm; four points at 3000 mm give sumZ = 3000.
            sumZ = sumZ / countp
            Dim myLevelIndex = Level2Index
            lvl = RevitUtils.GetLevel(app, SIRCADdata.Tnam.Z(myLevelIndex)) '3D登録時に目的のレベルを検索する

            'xyzは上方向は正（mm）→（inch)
            Dim bikou_points As New List(Of XYZ)
            ' Builds the outline at the averaged height, closing the ring by joining the last
            ' point back to point 1.
            For i = 1 To countp
                Dim i2 = i
                Dim i3 = i + 1
                If i3 > countp Then i3 = 1
                Dim startpnt As New XYZ(px(i2), py(i2), ConvertTool.mm2inch(sumZ))
                Dim endpnt As New XYZ(px(i3), py(i3), ConvertTool.mm2inch(sumZ))
                bikou_points.Add(startpnt)
                myCurveArray.Append(Line.CreateBound(startpnt, endpnt))
            Next
            System.Windows.Forms.Application.DoEvents()

            Dim z_min = Double.MaxValue
            ReDim Preserve ds(CInt(slabPnum / 2))
            ' Records each edge of the raw, unshifted second-half ring in ds, wrapping the last
            ' point to index slabPnum/2+1, and also tracks the lowest raw Z among the edge start
            ' points.
            For t2 As Integer = slabPnum / 2 + 1 To slabPnum
                Dim t22 = t2
                Dim t3 = t2 + 1
                If t3 > slabPnum Then t3 = CInt(slabPnum / 2 + 1)
                Dim kint2 = CInt(t2 - slabPnum / 2)
                Dim 始点 = SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(t22).ToXYZ
                Dim 終点 = SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(t3).ToXYZ
                If z_min > 始点.Z Then z_min = 始点.Z
                ds(kint2).Dist = 始点.DistanceTo(終点)
                ds(kint2).StartPoint = t22
                ds(kint2).EndPoint = t3
            Next
            'まずは面に対するベクトルを求める
            Dim Ax As New XYZ
            Dim v1 As XYZ
            ' The plane normal is taken from two edge vectors that share the start of edge 1; the
            ' loop walks back from the last edge until the cross product is not degenerate, so
            ' collinear points are skipped.
            v1 = SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(ds(1).StartPoint).ToXYZ - SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(ds(2).StartPoint).ToXYZ
            v1 = v1.Normalize
            For ip = UBound(ds) To 3 Step -1
                Dim v2 = SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(ds(1).StartPoint).ToXYZ - SIRCADdata.PolygonArrayNew(it).SolidN(scnt).XYZ(ds(ip).StartPoint).ToXYZ
                v2 = v2.Normalize
                'ベクトルに垂直な面のベクトルを求める
                Ax = v2.CrossProduct(v1)
                Ax = Ax.Normalize
                If Ax.GetLength > 0.001 Then Exit For
            Next

            Dim vz As New XYZ(0, 0, 1)
            ' A horizontal normal such as (0,0,1) crossed with Z gives a zero vector, so Zbase is
            ' False; any tilted normal gives a nonzero length and marks the slab as sloped.
            Dim A2 = Ax.CrossProduct(vz)
            A2 = A2.Normalize
            Dim Zbase = A2.GetLength > 0.001

            ' Stays True for new floors; set to False only when an existing floor is transferred,
            ' so its height offset is then overwritten only if ConvertFlags(4) is set.
            Dim flaginside = True

            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                '同一符号床が存在するか　 2021.1.5
                Dim sameSlab As BuzaiItem
                Dim dname As DiffIndex = DiffIndex.Slab
                sameSlab = Nothing
                ' An existing slab matches only when it has the same point count and every stored
                ' point equals one of the new outline points exactly.
                For Each subsitec In BraceCandidates.Item(dname).Where(Function(c) c.Slab_Points.Count = bikou_points.Count)
                    Dim kotei = True
                    For i = 0 To subsitec.Slab_Points.Count - 1
                        Dim center = subsitec.Slab_Points(i)
                        If bikou_points.Any(Function(p) p.X = center.X AndAlso p.Y = center.Y AndAlso p.Z = center.Z) = False Then
                            kotei = False
                            Exit For
                        End If
                    Next
                    If kotei = True Then
                        sameSlab = subsitec
                        Exit For
                    End If
                Next
                Dim transeferfloor = If(sameSlab Is Nothing, Nothing, TryCast(sameSlab.Instance, Floor))

                Dim ftName2 = ft.Name
                If transeferfloor IsNot Nothing Then
                    ftName2 = transeferfloor.FloorType.Name.ToUpper
                End If
                ' Types in the filter list are kept as they are: the loop moves straight to the
                ' next solid, and this solid gets no new floor, panel or parameter change.
                If IsInFilterList(dname, ftName2.ToUpper, Level2Index) Then
                    myfloor = transeferfloor
                    Continue For
                Else
                    If sameSlab IsNot Nothing AndAlso transeferfloor IsNot Nothing Then
                        ' Removing the matched candidate stops a later solid from claiming the
                        ' same existing floor.
                        BraceCandidates.Item(dname).RemoveAll(Function(c) c Is sameSlab)
                        If IsInSelectedOrigin(Level2Index, dname) = False Then Return False

                        Dim transfer = True

                        Dim settaiPlistT = (From p In bikou_points Select p).ToList

                        ' The existing floor is reused only if each of its stored points matches a
                        ' new outline point in X and Y; otherwise it is deleted and a new floor is
                        ' built below.
                        For i = 0 To sameSlab.Slab_Points.Count - 1
                            Dim flatPoint = New XYZ(sameSlab.Slab_Points(i).X, sameSlab.Slab_Points(i).Y, 0)
                            If settaiPlistT.Any(Function(p) p.X = flatPoint.X AndAlso p.Y = flatPoint.Y) = False Then
                                transfer = False
                                Exit For
                            End If
                        Next
                        If transfer Then
                            If transeferfloor.FloorType.Id <> ft.Id Then
                                transeferfloor.ChangeTypeId(ft.Id)
                            End If
                            myfloor = transeferfloor
                            flaginside = False
                        Else
                            doc.Delete(transeferfloor.Id)
                        End If
                    Else
                        ' With no existing match, a new floor is made only if the origin is
                        ' selected and ConvertFlags(7) is set.
                        If IsInSelectedOrigin(Level2Index, dname) = False Then Return False
                        If ConvertFlags(7) = False Then Return False
                    End If

                End If
            End If

            Dim zsl As Double = 0
            ' A sloped floor is offset from its lowest raw corner and a flat one from the average
            ' height; both are turned into an offset above lvl. For example, sumZ 3000 against a
            ' level at mm2inch(2800) gives mm2inch(3000) - mm2inch(2800).
            If Zbase Then
                z_min = z_min + ConvertTool.inch2mm(RevitData.RevitOriginZ) + SIRCADdata.Z1level
                zsl = ConvertTool.mm2inch(z_min) - lvl.Elevation
            Else
                zsl = ConvertTool.mm2inch(sumZ) - lvl.Elevation
            End If
            ' settaia_points and bikou_points are filled one-for-one in the same order, so the
            ' index of the lowest raw point also picks its outline point.
            Dim kaku0 = bikou_points(settaia_points.FindIndex(Function(p) p.Z = settaia_points.Min(Function(a) a.Z)))
            For index = 0 To bikou_points.Count - 1
                Dim nextIndex = index + 1
                If nextIndex >= bikou_points.Count Then nextIndex = 0
                Dim p1 = bikou_points(index)
                Dim p2 = bikou_points(nextIndex)
                ' Consecutive identical points would make a zero-length line, so those edges are
                ' skipped.
                If p1.X = p2.X And p1.Y = p2.Y And p1.Z = p2.Z Then Continue For
                If Zbase Then
                    Dim s1 As New XYZ(p1.X, p1.Y, kaku0.Z)
                    Dim s2 As New XYZ(p2.X, p2.Y, kaku0.Z)
                    curves.Add(Line.CreateBound(s1, s2))
                Else
                    curves.Add(Line.CreateBound(p1, p2)) '床作成

                End If
            Next
            If myfloor Is Nothing Then
                Dim curveLoops As New List(Of CurveLoop)() '床作成
                curveLoops.Add(CurveLoop.Create(curves))

                If Zbase Then
                    ' v2z lies in the slab plane along its steepest direction and v3z is its plan
                    ' projection. For Ax = (0,0.6,0.8), v2z = (0,-0.8,0.6), v3z = (0,-1,0) and the
                    ' angle is acos(0.8), about 0.6435 rad; it stays positive because v2z.Z > 0.
                    Dim v1z = XYZ.BasisZ.CrossProduct(Ax)
                    v1z = v1z.Normalize
                    Dim v2z = Ax.CrossProduct(v1z)
                    v2z = v2z.Normalize
                    Dim v3z = New XYZ(v2z.X, v2z.Y, 0).Normalize
                    '回転軸を検索するためのポイントを求めている。最下部を取得としている
                    Dim kaku = bikou_points(settaia_points.FindIndex(Function(p) p.Z = settaia_points.Min(Function(a) a.Z)))
                    ' The slope arrow starts at the outline point of the lowest raw corner and
                    ' runs one unit along the horizontal slope direction.
                    Dim DirectionVector1 = Line.CreateBound(kaku, kaku + v3z)
                    Dim angle1 = v2z.AngleTo(v3z)

                    If v2z.Z < 0 Then
                        angle1 = -angle1
                    End If

                    myfloor = Floor.Create(doc, curveLoops, ft.Id, lvl.Id, True, DirectionVector1, angle1)
                    myfloor.FloorType = ft
                Else
                    myfloor = Floor.Create(doc, curveLoops, ft.Id, lvl.Id, True, Nothing, 0)
                End If

                If myfloor Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.Decode23766_54())
                    Return False
                End If
                Convertlog.Log.wm(EncodedStringTable.Decode23432_46() & ft.Name)

                If myfloor IsNot Nothing Then
                    ' The analytical panel uses the offset 3D points instead of the flattened
                    ' outline, and drops edges no longer than the application's short-curve
                    ' tolerance so that CurveLoop.Create gets valid lines.
                    Dim panelCurves As New List(Of Curve)
                    Dim panelLoop As CurveLoop
                    Dim panel As AnalyticalPanel
                    For k = 0 To panel_points.Count - 1
                        Dim k2 = k + 1
                        If k = panel_points.Count - 1 Then k2 = 0
                        If panel_points(k).DistanceTo(panel_points(k2)) <= doc.Application.ShortCurveTolerance Then Continue For
                        panelCurves.Add(Line.CreateBound(panel_points(k), panel_points(k2)))
                    Next
                    panelLoop = CurveLoop.Create(panelCurves)
                    panel = AnalyticalPanel.Create(doc, panelLoop)
                    If panel IsNot Nothing Then
                        Dim roleParam As Parameter = panel.Parameter(BuiltInParameter.ANALYTICAL_ELEMENT_STRUCTURAL_ROLE)
                        ' Sets the structural role parameter to 5 and then links the panel to the
                        ' new floor through the document's association manager.
                        If roleParam IsNot Nothing Then roleParam.Set(5)
                        Dim manager = AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(doc)
                        manager.AddAssociation(panel.Id, myfloor.Id)
                    End If
                End If
            End If

            If myfloor IsNot Nothing Then
                Dim param As Parameter

                '床レベル変更
                param = myfloor.Parameter(BuiltInParameter.LEVEL_PARAM)
                If param IsNot Nothing Then
                    If Not param.AsElementId.Equals(lvl.Id) Then
                        If param.Set(lvl.Id) = False Then
                            Convertlog.Log.wm(EncodedStringTable.Ы() & param.Definition.Name & EncodedStringTable.Ь() & lvl.Name)
                        End If
                    End If
                End If
                param = myfloor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
                If param IsNot Nothing Then
                    If ConvertFlags(4) OrElse flaginside Then
                        ' Writes the offset only when it differs from the current value by more
                        ' than 0.00001, so floors that already match are left untouched.
                        If Math.Abs(param.AsDouble - zsl) > 0.00001 Then
                            If param.Set(zsl) = False Then
                                Convertlog.Log.wm(EncodedStringTable.Ы() & param.Definition.Name & EncodedStringTable.Ь() & param.ToString)
                            End If
                        End If
                    End If
                End If
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when no type can be found or duplicated, when the thickness is below 1, or
    ''' when the Difference-mode checks fail; otherwise returns a type whose layer has just been
    ''' rebuilt.
    ''' </summary>
    Private Function GetOrCreateFloorType(ByVal app As UIApplication, ByVal it As Integer, ByVal fs As Integer, ByVal fn As String) As FloorType
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim myfloortype As FloorType = Nothing '床やフロア（部材登録）の戻値用
        Dim strtmp As String
        Dim grpName As String
        strtmp = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(it).FgoName)

        grpName = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(it).FgoName)
        Dim grpName2 As String
        ' The member code is the text after the first separator in Tnam.Z(fs); if there is no
        ' separator, IndexOf gives -1 and Substring(0) keeps the whole string. An empty tail
        ' switches to a fallback name built from fs.
        If SIRCADdata.Tnam.Z(fs).Substring(SIRCADdata.Tnam.Z(fs).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1) = "" Then
            grpName2 = EncodedStringTable.DecodeText256() & fs.ToString & EncodedStringTable.З()
        Else
            '符号名称の登録
            grpName2 = SIRCADdata.Tnam.Z(fs).Substring(SIRCADdata.Tnam.Z(fs).IndexOf(EncodedStringTable.DecodeAt74Len2()) + 1)

        End If
        '部材番号設定が接頭語省略　2021.12.20
        If IsLastFlagSet Then
            grpName2 = grpName2.Replace(StripText, "")
        End If
        ' The type name is the member code followed by the group name with spaces removed; when
        ' ConvFugoFlag is set it is mapped through FindOriginalFugo, and an empty result falls
        ' back to the bare group name.
        strtmp = grpName2 & grpName
        If RevitData.ConvFugoFlag Then
            strtmp = FindOriginalFugo(RevitData.BuzaiFlag, EncodedStringTable.К(), strtmp)
            If strtmp = "" Then
                strtmp = MyboxLib.NoSpc(SIRCADdata.PolygonArrayNew(it).FgoName)
            End If
        End If

        '既存のファミリタイプが選択されているか検査
        Dim oldfloortype As Boolean = False

        myfloortype = RevitUtils.GetFloorType(app, strtmp)
        If myfloortype Is Nothing Then
            ' When no type has this name, the first floor type that is not a foundation slab is
            ' duplicated under the new name, and oldfloortype marks the result as a fresh copy.
            Dim ftents = RevitUtils.GetAllFloorTypes(app)
            For Each ftentObj As Object In ftents
                Dim ftent = TryCast(ftentObj, FloorType)
                If ftent IsNot Nothing Then
                    If ftent.IsFoundationSlab Then Continue For
                    myfloortype = TryCast(ftent.Duplicate(strtmp), FloorType)
                    Convertlog.Log.wm(EncodedStringTable.Decode23156_34() & strtmp)
                    oldfloortype = True
                    Exit For
                End If
            Next
        End If

        If myfloortype Is Nothing Then
            Convertlog.Log.wm(EncodedStringTable.Decode22802_64())
            Return Nothing
        End If

        If SIRCADdata.SLS.ATU < 1 Then
            Convertlog.Log.wm(EncodedStringTable.Decode22310_30() & strtmp & EncodedStringTable.Decode22020_38())
            Return Nothing
        End If

        ' An ElementId of -1 is passed when FindConcreteMaterialIndex finds no concrete entry.
        Dim materialId = New Autodesk.Revit.DB.ElementId(-1)
        Dim indexOfmaterial = FindConcreteMaterialIndex(it)

        If indexOfmaterial >= 0 Then
            Dim c As MaterialMap = RevitUtils.m_concretes(indexOfmaterial)
            materialId = c.Material.Id
        End If

        If TypeOf myfloortype Is FloorType Then
            Dim FloorAt As Double = ConvertTool.mm2inch(CDbl(SIRCADdata.SLS.ATU))
            ' In Difference mode with QuavoniaFlag 1, a type found by name keeps its existing
            ' layer thickness unless ConvertFlags(2) is set, and its existing material unless
            ' ConvertFlags(9) is set.
            If SCNPCheck.QuavoniaFlag = 1 _
                AndAlso DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference _
                AndAlso Not oldfloortype Then
                If ConvertFlags(2) = False Then
                    FloorAt = myfloortype.GetCompoundStructure.GetLayerWidth(0)
                End If
                If ConvertFlags(9) = False Then
                    materialId = myfloortype.GetCompoundStructure.GetMaterialId(0)
                End If
            End If
            ' The type is always rebuilt as one structural layer with material index 0, replacing
            ' any layers it had before; Regenerate then applies the change in the document.
            Dim compStrc As CompoundStructure = CompoundStructure.CreateSingleLayerCompoundStructure(MaterialFunctionAssignment.Structure, FloorAt, materialId) 'CompundStructure生成
            compStrc.EndCap = EndCapCondition.IndependentCap
            compStrc.StructuralMaterialIndex = 0

            myfloortype.SetCompoundStructure(compStrc)
            doc.Regenerate()
        Else
            Convertlog.Log.wm(EncodedStringTable.Decode21610_54() & strtmp & EncodedStringTable.З())
            Return Nothing
        End If

        If myfloortype IsNot Nothing Then
            ' ParamSetIds makes SetFloorParameters run at most once for each type while the set
            ' holds its Id, and in Difference mode it is also skipped for types in the filter
            ' list.
            If Not RevitData.ParamSetIds.Contains(myfloortype.Id) Then
                RevitData.ParamSetIds.Add(myfloortype.Id)

                If (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Initial) OrElse (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference AndAlso IsInFilterList(DiffIndex.Slab, strtmp.ToUpper, fs) = False) Then
                    Call SetFloorParameters(myfloortype, grpName, fn, it, fs, oldfloortype)
                End If
            End If
        End If

        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            ' Even after the type has been made and set up, a failed ShouldProcessChecks in
            ' Difference mode makes the caller receive Nothing.
            If ShouldProcessChecks() = False Then Return Nothing
        End If
        Return myfloortype
    End Function

End Class
