Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports App.Resources

Partial Public Class MakeTekinForm

    ''' <summary>
    ''' Step 1 of a girder's rebar (steps 2 and 3 are PlaceGirderRebar and PlaceRebarForDetail):
    ''' places the main bars of the girder at girderIndex, one bar per Shukin block along its Main
    ''' points, plus the anchorage pieces TeiBlock1/TeiBlock2 as bars of the same type, and a plate
    ''' nut at each end whose PlateFlg is set. Bars are hosted on the girder found in
    ''' GirInfoForRebar by the same start and end indices as the other steps. Returns False when
    ''' no host entry matches or a bar type cannot be made; a bar that fails is logged and skipped.
    ''' Nothing is placed, and True returned, when the girder's hanchi kind is not selected.
    ''' </summary>
    Private Function GirMainAbaraRebarKisnum(ByVal uiApp As UIApplication, ByVal doc As Document, ByVal girderIndex As Long,
                                             ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal o As Integer) As Boolean
        Dim detail As ScadPolyStructure.srDetail3D2Structure = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex))

        Dim infoIndex As Integer = FindHostEntry(SIRCADdata.GirInfoForRebar, SIRCADdata.GirInfoForRebarN, detail)
        If infoIndex = 0 Then Return False
        Dim info As ScadPolyStructure.Info_Rebar = SIRCADdata.GirInfoForRebar(infoIndex)

        ' Same gate as PlaceGirderRebar: plain girders with Chk_RebarGir, haunched ones with
        ' Chk_RebarH_G.
        If Not ((info.hanchi = 0 AndAlso SIRCADdata.Chk_RebarGir) OrElse (info.hanchi = 1 AndAlso SIRCADdata.Chk_RebarH_G)) Then Return True

        Dim host As Element = doc.GetElement(info.Eid)

        ' Main bars lie in the vertical plane through the girder axis, so the plane normal is the
        ' plan direction of the axis turned a quarter turn, as in PlaceGirderRebar.
        Dim ax As Double = info.Pos2.X - info.Pos1.X
        Dim ay As Double = info.Pos2.Y - info.Pos1.Y
        Dim az As Double = 0
        CalcFigure.TransUnit(ax, ay, az)
        Dim normal As New XYZ(ay, -ax, 0)

        Return PlaceMainBars(uiApp, doc, detail, host, normal, z)
    End Function

    ''' <summary>
    ''' Main bars of the column detail at detailIndex (ProcessColumnRebar's six-argument call; the
    ''' seven-argument form serves footings and piles), as GirMainAbaraRebarKisnum places a girder's:
    ''' one standard bar per Shukin block along its Main points, plus the anchorage pieces
    ''' TeiBlock1/TeiBlock2. Bars are hosted on the column found in ColInfoForRebar by the detail's
    ''' start and end indices and lie in a plane across the column's X axis (normal XVec). Returns
    ''' False when no host entry matches or a bar type cannot be made; a bar that fails is logged
    ''' and skipped. hx, hy and hz are the detail's start indices.
    ''' </summary>
    Private Function CreateDetailRebars(ByVal uiApp As UIApplication, ByVal doc As Document, ByVal detailIndex As Long,
                                        ByVal hx As Integer, ByVal hy As Integer, ByVal hz As Integer) As Boolean
        Dim detail As ScadPolyStructure.srDetail3D2Structure = SIRCADdata.Detail3DArrayNew_Col(CInt(detailIndex))
        Dim infoIndex As Integer = FindHostEntry(SIRCADdata.ColInfoForRebar, SIRCADdata.ColInfoForRebarN, detail)
        If infoIndex = 0 Then Return False

        Return PlaceMainBars(uiApp, doc, detail, doc.GetElement(SIRCADdata.ColInfoForRebar(infoIndex).Eid), New XYZ(detail.XVec.X, detail.XVec.Y, detail.XVec.Z))
    End Function

    ''' <summary>
    ''' Index (1 to count) of the first host entry with a host id whose start and end indices equal
    ''' the detail's; 0 when none does.
    ''' </summary>
    Private Shared Function FindHostEntry(ByVal infos As ScadPolyStructure.Info_Rebar(), ByVal count As Integer, ByVal detail As ScadPolyStructure.srDetail3D2Structure) As Integer
        For j As Integer = 1 To count
            With infos(j)
                If .Eid IsNot Nothing AndAlso .STX = detail.StX AndAlso .STY = detail.StY AndAlso .STZ = detail.StZ AndAlso
                   .ENX = detail.EnX AndAlso .ENY = detail.EnY AndAlso .ENZ = detail.EnZ Then Return j
            End With
        Next
        Return 0
    End Function

    ''' <summary>
    ''' One standard bar per Shukin block of the detail along its Main points, plus the anchorage
    ''' pieces TeiBlock1/TeiBlock2 as bars of the same type, hosted on host in the plane of normal;
    ''' with a plate level (a girder's), a plate nut at each end whose PlateFlg is set. Returns False
    ''' when a bar type cannot be made; a bar that fails is logged and skipped.
    ''' </summary>
    Private Function PlaceMainBars(ByVal uiApp As UIApplication, ByVal doc As Document, ByVal detail As ScadPolyStructure.srDetail3D2Structure,
                                   ByVal host As Element, ByVal normal As XYZ, Optional ByVal plateLevel As Integer? = Nothing) As Boolean
        For k As Integer = 1 To detail.ShukinNum
            With detail.Shukin(k)
                Dim diameter As Double = ScadTool.GetIntegerFromString(.Tkei)
                Dim barType As RebarBarType = FindOrCreateBarType(doc, diameter, .TkeiMark, 1, SIRCADReadHAI.GetRebarName(.Mate), 0)
                If barType Is Nothing Then
                    Convertlog.Log.WriteLine(EncodedStringTable.DecodeText188() & .TkeiMark & MyboxLib.NoSpc(CStr(diameter)))
                    Return False
                End If

                CreateMainBar(doc, host, barType, normal, .Main.XYZ, .Main.PointNum, detail.Fgo)
                For t As Integer = 1 To .TeiBlockNum1
                    CreateMainBar(doc, host, barType, normal, .TeiBlock1(t).XYZ, .TeiBlock1(t).PointNum, detail.Fgo)
                Next
                For t As Integer = 1 To .TeiBlockNum2
                    CreateMainBar(doc, host, barType, normal, .TeiBlock2(t).XYZ, .TeiBlock2(t).PointNum, detail.Fgo)
                Next

                ' Plate nuts sit on the bar end, turned along the bar's last segment, on the
                ' girder's level.
                Dim n As Integer = .Main.PointNum
                If plateLevel.HasValue AndAlso n >= 2 Then
                    If .PlateFlg1 <> 0 Then PlaceNutsBetweenPoints(uiApp, doc, ToRevitPoint(.Main.XYZ(1)), ToRevitPoint(.Main.XYZ(2)), plateLevel.Value, diameter)
                    If .PlateFlg2 <> 0 Then PlaceNutsBetweenPoints(uiApp, doc, ToRevitPoint(.Main.XYZ(n)), ToRevitPoint(.Main.XYZ(n - 1)), plateLevel.Value, diameter)
                End If
            End With
        Next

        Return True
    End Function

    ''' <summary>A detail point in mm turned into a Revit point (internal units, Revit origin added).</summary>
    Private Shared Function ToRevitPoint(ByVal p As ScadPolyStructure.srDetail3D2PointStructure) As XYZ
        Return New XYZ(ConvertTool.mm2inch(p.X) + RevitData.RevitOriginX, ConvertTool.mm2inch(p.Y) + RevitData.RevitOriginY, ConvertTool.mm2inch(p.Z) + RevitData.RevitOriginZ)
    End Function

    ''' <summary>
    ''' One standard bar along points 1 to count (an open polyline). Segments shorter than 1 mm are
    ''' dropped; with no segment left nothing is made. A failure is logged with the curve list.
    ''' </summary>
    Private Function CreateMainBar(ByVal doc As Document, ByVal host As Element, ByVal barType As RebarBarType, ByVal normal As XYZ,
                                   ByVal points() As ScadPolyStructure.srDetail3D2PointStructure, ByVal count As Integer, ByVal fgo As String) As Rebar
        Dim curves As IList(Of Curve) = New List(Of Curve)
        For i As Integer = 1 To count - 1
            Dim p As XYZ = ToRevitPoint(points(i))
            Dim q As XYZ = ToRevitPoint(points(i + 1))
            If p.DistanceTo(q) >= ConvertTool.mm2inch(1) Then curves.Add(Line.CreateBound(p, q))
        Next
        If curves.Count = 0 Then Return Nothing

        Dim bar As Rebar = Nothing
        Try
            bar = CreateRebarFromCurves(barType, host, Nothing, Nothing, normal, curves, RebarHookOrientation.Left, RebarHookOrientation.Left, RebarStyle.Standard)
        Catch ex As Exception
            bar = Nothing
        End Try
        If bar Is Nothing Then
            Convertlog.Log.WriteLine(EncodedStringTable.DecodeText224())
            Convertlog.Log.WriteLine(BuildCurveListLabel(curves, doc, fgo, If(host Is Nothing, "", host.Id.ToString())))
        Else
            Convertlog.Log.WriteLine(EncodedStringTable.DecodeText225() & bar.Name)
        End If
        Return bar
    End Function

End Class
