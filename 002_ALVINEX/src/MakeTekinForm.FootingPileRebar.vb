' Places reinforcing bars for footing and pile details into the active Revit document.
' PlaceKisRebars and PlaceKuiRebars pick one detail from the footing or pile array in SIRCADdata,
' show a progress label and call CreateDetailRebars, whose isKiso flag chooses which arrays it
' reads. That routine finds the matching rebar info entry and makes sure the rebar family is
' loaded. It then finds the host family instance by element id and builds each bar of the detail.
' A bar is built from a named rebar shape when it is a pile bar whose first block has a positive
' R, and otherwise from up to five curve lists, grouped when there are several. Progress goes to
' GuageLbl2 and failures go to Convertlog, and every method reads the shared SIRCADdata state.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.IO
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the bars of one footing detail. It returns True when there is nothing to place
    ''' (TekNum is 0, or neither the Kis nor the H_G option is set) and when CreateDetailRebars
    ''' succeeds. It returns False only when CreateDetailRebars fails.
    ''' </summary>
    Private Function PlaceKisRebars(ByVal index As Long) As Boolean
        Dim result As Boolean = False
        Dim uiApp As Autodesk.Revit.UI.UIApplication = RevitCommandData.Application
        Dim doc As Autodesk.Revit.DB.Document = uiApp.ActiveUIDocument.Document
        Dim hx As Integer = 0
        Dim hy As Integer = 0
        Dim hz As Integer = 0
        Dim spare As Integer = 0

        ' The detail's Hx/Hy/Hz are copied out because CreateDetailRebars takes them as separate
        ' arguments. It also compares them with the info entries' STX/STY/STZ.
        hx = SIRCADdata.Detail3DArrayNew_Kis(index).Hx
        hy = SIRCADdata.Detail3DArrayNew_Kis(index).Hy
        hz = SIRCADdata.Detail3DArrayNew_Kis(index).Hz
        If SIRCADdata.Detail3DArrayNew_Kis(index).TekNum > 0 Then
            If SIRCADdata.Chk_RebarKis Or SIRCADdata.Chk_RebarH_G Then
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Visible = True
                Me.GuageLbl2.Text = EncodedStringTable.DecodeText184
                Me.GuageLbl2.Refresh()
                ' DoEvents lets the form repaint the label before the long rebar creation blocks
                ' the UI thread.
                Application.DoEvents()
                Dim done As Boolean = CreateDetailRebars(uiApp, doc, index, hx, hy, hz, True)
                ' The function exits early while result is still False, so the caller sees the
                ' failure. The label keeps its text and stays visible.
                If done = False Then Exit Function
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Refresh()
                Me.GuageLbl2.Visible = False
            End If
        End If
        result = True

        Return result
    End Function
    ''' <summary>
    ''' Pile counterpart of PlaceKisRebars, gated by the Kui and H_A options and passing isKiso
    ''' False.
    ''' </summary>
    Private Function PlaceKuiRebars(ByVal index As Long) As Boolean
        ' This mirrors PlaceKisRebars step by step; only the source array, the option flags and
        ' the label text differ.
        Dim result As Boolean = False
        Dim uiApp As Autodesk.Revit.UI.UIApplication = RevitCommandData.Application
        Dim doc As Autodesk.Revit.DB.Document = uiApp.ActiveUIDocument.Document
        Dim hx As Integer = 0
        Dim hy As Integer = 0
        Dim hz As Integer = 0
        Dim spare As Integer = 0

        hx = SIRCADdata.Detail3DArrayNew_Kui(index).Hx
        hy = SIRCADdata.Detail3DArrayNew_Kui(index).Hy
        hz = SIRCADdata.Detail3DArrayNew_Kui(index).Hz
        If SIRCADdata.Detail3DArrayNew_Kui(index).TekNum > 0 Then
            If SIRCADdata.Chk_RebarKui Or SIRCADdata.Chk_RebarH_A Then
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Visible = True
                Me.GuageLbl2.Text = EncodedStringTable.DecodeText185
                Me.GuageLbl2.Refresh()
                Application.DoEvents()
                ' isKiso False makes CreateDetailRebars read Detail3DArrayNew_Kui and
                ' KuiInfoForRebar.
                Dim done As Boolean = CreateDetailRebars(uiApp, doc, index, hx, hy, hz, False)
                If done = False Then Exit Function
                Me.GuageLbl2.Text = ""
                Me.GuageLbl2.Refresh()
                Me.GuageLbl2.Visible = False
            End If
        End If
        result = True

        Return result
    End Function
    ''' <summary>
    ''' Builds every bar (Tek entry) of one footing or pile detail. It returns False when no info
    ''' entry matches the detail or the rebar family can't be found or loaded. It also returns False
    ''' when the host instance is missing, or when a straight bar has no bar type; in that last case
    ''' the bars already made stay in the document. Otherwise it returns True, even if single bars
    ''' failed and were only logged.
    ''' </summary>
    Private Function CreateDetailRebars(ByVal uiApp As UIApplication,
                   ByVal doc As Document,
                   ByVal detailIndex As Long,
                   ByVal hx As Integer,
                   ByVal hy As Integer,
                   ByVal hz As Integer,
                   ByVal isKiso As Boolean) As Boolean
        Dim result As Boolean = False
        Dim i As Integer = 0
        Dim counter As Integer = 0
        Dim amount As Double = 0
        Dim infoIndex As Long = 0
        Dim targetId As ElementId
        Dim familyName As String = ""
        Dim created As Boolean = False
        Dim standardSize As Double = 0
        Dim diameter As Double
        Dim barTypeName As String = ""
        Dim barTypeOption As String = ""
        Dim extraValue As Double = 0
        Dim extraCount As Integer = 0
        Dim extraLength As Double = 0
        Dim barType As RebarBarType
        Dim startPoint As XYZ = New XYZ(0, 0, 0)
        Dim endPoint As XYZ = New XYZ(0, 0, 0)
        Dim thirdPoint As XYZ = New XYZ(0, 0, 0)
        Dim fourthPoint As XYZ = New XYZ(0, 0, 0)

        '20200517 en0
        Dim curves1 As IList(Of Curve), curves2 As IList(Of Curve), curves3 As IList(Of Curve), curves4 As IList(Of Curve), curves5 As IList(Of Curve)
        Dim workLine As Line = Nothing
        Dim workArc As Arc = Nothing
        Dim startHook As RebarHookType = Nothing, endHook As RebarHookType = Nothing
        Dim hookOrient1 As RebarHookOrientation, hookOrient2 As RebarHookOrientation, hookOrient3 As RebarHookOrientation, hookOrient4 As RebarHookOrientation

        Dim normal As XYZ = New XYZ(0, 0, 0)
        Dim nx As Double, ny As Double, nz As Double
        Dim extraA As Double, extraB As Double  '20180705 en5
        Dim note As String
        Dim workLine2 As Line = Nothing
        Dim workArc2 As Arc = Nothing
        Dim workPoint As XYZ = New XYZ(0, 0, 0)
        '20200517 en1

        Dim detail As ScadPolyStructure.Detail3D_KisoKuiStructure
        ' The detail is read from the array chosen by isKiso; everything below works on this copy
        ' of the structure.
        If isKiso = True Then
            detail = SIRCADdata.Detail3DArrayNew_Kis(detailIndex)
        Else
            detail = SIRCADdata.Detail3DArrayNew_Kui(detailIndex)
        End If

        Dim groupName As String, fgoName As String, familyFolder As String, familyFile As String
        Dim rebarFamily As Autodesk.Revit.DB.Family
        Dim collector As FilteredElementCollector
        Dim hostElement As Element
        Dim intersects As Boolean
        Dim corner1 As XYZ, corner2 As XYZ, corner3 As XYZ, corner4 As XYZ
        Dim tekCount As Long

        ' The info arrays are 1-based. The first entry whose Eid is set and whose STX/STY/STZ
        ' equal the detail's Hx/Hy/Hz wins. For example, a detail with Hx=2, Hy=3, Hz=1 matches
        ' the first entry with STX=2, STY=3 and STZ=1.
        If isKiso = True Then
            Dim infoCount As Integer = SIRCADdata.KisInfoForRebarN
            i = 1
            Do While i <= infoCount
                If Not SIRCADdata.KisInfoForRebar(i).Eid Is Nothing Then
                    If SIRCADdata.KisInfoForRebar(i).STX = detail.Hx And SIRCADdata.KisInfoForRebar(i).STY = detail.Hy And SIRCADdata.KisInfoForRebar(i).STZ = detail.Hz Then
                        infoIndex = i
                        Exit Do
                    End If
                End If
                i += 1
            Loop
        Else
            Dim infoCount As Integer = SIRCADdata.KuiInfoForRebarN
            i = 1
            Do While i <= infoCount
                If Not SIRCADdata.KuiInfoForRebar(i).Eid Is Nothing Then
                    If SIRCADdata.KuiInfoForRebar(i).STX = detail.Hx And SIRCADdata.KuiInfoForRebar(i).STY = detail.Hy And SIRCADdata.KuiInfoForRebar(i).STZ = detail.Hz Then
                        infoIndex = i
                        Exit Do
                    End If
                End If
                i += 1
            Loop
        End If

        ' infoIndex stays 0 when no entry matched, and the function then stops before touching the
        ' document.
        If infoIndex = 0 Then
            Return result
        Else
            '▼"鉄筋タイプファミリを設定　マクロのフォルダに設定
            familyName = EncodedStringTable.DecodeText180
        End If

        groupName = detail.Fgo
        fgoName = groupName
        ' The family folder is built from one of two decoded prefixes, depending on IsRevitOneBox,
        ' plus a fixed number and a decoded suffix.
        If IsRevitOneBox = True Then
            familyFolder = EncodedStringTable.DecodeText181 + CInt(2023).ToString + EncodedStringTable.DecodeText182
        Else
            familyFolder = EncodedStringTable.DecodeText183 + CInt(2023).ToString + EncodedStringTable.DecodeText182
        End If
        familyFile = familyName + EncodedStringTable.DecodeText159
        ' The family is looked up in the document first and loaded from disk only when it is
        ' absent. After a successful load it is looked up again, because LoadFamily only reports
        ' success and does not return the family here.
        rebarFamily = RevitUtils.GetFamily(doc, familyName)
        groupName = CInt(hz).ToString + groupName + EncodedStringTable.DecodeText178 + familyName
        If rebarFamily Is Nothing Then
            If doc.LoadFamily(familyFolder + familyFile) = False Then
                Convertlog.Log.wm(EncodedStringTable.DecodeText160 + familyFile + EncodedStringTable.Ь + familyFile)
                Return result
            Else
                rebarFamily = RevitUtils.GetFamily(doc, familyName)
                If rebarFamily Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText161 + familyFile + EncodedStringTable.Ь + familyFile)
                    Return result
                End If
            End If
        End If

        ' The collector covers every family instance in the document. The host is found by
        ' comparing ids one by one, and the loop stops at the first match.
        collector = New FilteredElementCollector(uiApp.ActiveUIDocument.Document) : collector.OfClass(GetType(FamilyInstance))

        If isKiso = True Then targetId = SIRCADdata.KisInfoForRebar(infoIndex).Eid Else targetId = SIRCADdata.KuiInfoForRebar(infoIndex).Eid
        hostElement = Nothing
        For Each instance As FamilyInstance In collector
            If TypeOf (instance) Is FamilyInstance Then
                If instance.Id.Equals(targetId) Then
                    hostElement = instance
                    Exit For
                End If
            End If
        Next
        ' No host means no bars can be hosted, so the whole detail is abandoned with False.
        If hostElement Is Nothing Then Return result

        intersects = False

        corner1 = New XYZ(0, 0, 0)
        corner2 = New XYZ(0, 0, 0)
        corner3 = New XYZ(0, 0, 0)
        corner4 = New XYZ(0, 0, 0)
        tekCount = 0
        tekCount = detail.TekNum

        ' Each pass handles one Tek entry (one bar) and shows "i" plus a separator plus the total
        ' on the label. For example, the second of five bars shows 2 and 5 around the separator
        ' text.
        For i = 1 To tekCount

            If isKiso = True Then
                GuageLbl2.Text = EncodedStringTable.DecodeText184 + i.ToString + EncodedStringTable.DecodeAt3476Len2 + detail.TekNum.ToString
                GuageLbl2.Refresh()
            Else
                GuageLbl2.Text = EncodedStringTable.DecodeText185 + i.ToString + EncodedStringTable.DecodeAt3476Len2 + detail.TekNum.ToString
                GuageLbl2.Refresh()
            End If


            ' All per-bar state is reset here, so nothing from the previous bar leaks into the
            ' curve lists, hooks, normal or bar type.
            created = False

            curves1 = New List(Of Curve)
            curves2 = New List(Of Curve)
            curves3 = New List(Of Curve)
            curves4 = New List(Of Curve)
            curves5 = New List(Of Curve)
            workLine = Nothing : workArc = Nothing
            startHook = Nothing : endHook = Nothing
            hookOrient1 = RebarHookOrientation.Right : hookOrient2 = RebarHookOrientation.Left
            hookOrient3 = RebarHookOrientation.Right : hookOrient4 = RebarHookOrientation.Left
            normal = New XYZ(0, 0, 0)
            nx = 0 : ny = 0 : nz = 0 : extraA = 0 : extraB = 0
            note = ""
            ' The bar diameter is parsed as an integer from the Tkei text. NextStandardSize maps
            ' it to a size that is used below for the outer diameter of round bars.
            diameter = GetIntegerFromString(detail.Tek(i).Tkei)
            standardSize = NextStandardSize(diameter)
            extraValue = 0
            extraCount = 0
            extraLength = 0
            barType = Nothing
            startPoint = New XYZ(0, 0, 0) : endPoint = New XYZ(0, 0, 0) '鉄筋の始点と終点

            Dim unusedIndex As Integer = 0
            Dim isRound As Boolean = False
            ' Footing bars always go through CollectBlockCurves. Pile bars do so only when their
            ' first block has no positive R. With R > 0 they take the shape path instead, and a
            ' pile bar with no blocks leaves every curve list empty.
            If isKiso = True Then
                CollectBlockCurves(curves1, curves2, curves3, curves4, curves5, detail.Tek(i), startPoint, endPoint)
            Else
                If detail.Tek(i).BlockN >= 1 Then
                    If detail.Tek(i).Block(1).R > 0 Then
                        isRound = True
                    Else
                        CollectBlockCurves(curves1, curves2, curves3, curves4, curves5, detail.Tek(i), startPoint, endPoint)
                    End If
                End If
            End If

            Dim d1x As Double, d2x As Double, d3x As Double, d1y As Double, d2y As Double, d3y As Double, d1z As Double, d2z As Double, d3z As Double
            Dim rebar1 As Rebar = Nothing, rebar2 As Rebar = Nothing, rebar3 As Rebar = Nothing, rebar4 As Rebar = Nothing, rebar5 As Rebar = Nothing, rebar6 As Rebar = Nothing
            Dim rebar7 As Rebar = Nothing, rebar8 As Rebar = Nothing, rebar9 As Rebar = Nothing

            ' Round path, used only for pile bars. It places a named rebar shape at the first
            ' block's first point instead of building the bar from curves.
            If isRound Then
                If detail.Tek(i).BlockN >= 1 Then

                    '▼"折れ曲がり筋　形状、パラメータ設定、移動
                    Try
                        Dim shapeOrient1 As RebarHookOrientation = RebarHookOrientation.Right
                        Dim shapeOrient2 As RebarHookOrientation = RebarHookOrientation.Left
                        Dim shape As RebarShape = Nothing
                        Dim shapeElement As Autodesk.Revit.DB.Element = Nothing
                        Dim shapeCollector As FilteredElementCollector = New FilteredElementCollector(uiApp.ActiveUIDocument.Document)
                        shapeCollector.OfClass(GetType(RebarShape))
                        ' The first RebarShape whose name equals the decoded shape name is used.
                        For Each candidate As RebarShape In shapeCollector
                            If TypeOf candidate Is Autodesk.Revit.DB.Element Then
                                If candidate.Name = EncodedStringTable.DecodeText186 Then
                                    shape = candidate
                                    Exit For
                                End If
                            End If
                        Next
                        ' A missing shape or bar type skips only this bar; Continue For moves on
                        ' to the next Tek entry without the success/failure log below.
                        If shape Is Nothing Then Convertlog.Log.wm(EncodedStringTable.DecodeText187 + barTypeName + NoSpc(diameter)) : Continue For
                        ' The bar type mode is 2 when hz equals Nspz + 1 and 1 otherwise.
                        ' barTypeName and barTypeOption are passed in and used in the log message.
                        barType = FindOrCreateBarType(doc, diameter, barTypeName, IIf(hz = SIRCADdata.Nspz + 1, 2, 1), barTypeOption, 1)
                        If barType Is Nothing Then Convertlog.Log.wm(EncodedStringTable.DecodeText188 + barTypeName + NoSpc(diameter)) : Continue For

                        Dim outerDiameter As Double = 0, originX As Double = 0, originY As Double = 0, originZ As Double = 0

                        ' The outer diameter is twice the sum of the block radius and half the
                        ' standard size. For example, R = 500 and standardSize = 25 give (500 +
                        ' 12.5) * 2 = 1025 before mm2inch converts it.
                        outerDiameter = mm2inch((detail.Tek(i).Block(1).R + standardSize / 2) * 2)
                        ' Block coordinates are converted with mm2inch and shifted by the
                        ' RevitOrigin offsets, so they sit in the same frame as the host.
                        originX = mm2inch(detail.Tek(i).Block(1).Pos(1).X) + RevitOriginX : originY = mm2inch(detail.Tek(i).Block(1).Pos(1).Y) + RevitOriginY : originZ = mm2inch(detail.Tek(i).Block(1).Pos(1).Z) + RevitOriginZ
                        Dim origin As XYZ = New XYZ(originX, originY, originZ)

                        Dim xAxis As XYZ = New XYZ(1, 0, 0), yAxis As XYZ = New XYZ(0, 1, 0)

                        rebar1 = CreateRebarFromShape(barType, hostElement, origin, shape, xAxis, yAxis)

                        ' The radius parameter is read right after creation, so the move below
                        ' uses the radius the shape was created with. It does not use the
                        ' outerDiameter / 2 set afterwards.
                        Dim radiusParam As Parameter = CType(rebar1, Autodesk.Revit.DB.Element).LookupParameter(EncodedStringTable.DecodeText189)

                        Dim radius As Double = radiusParam.AsDouble
                        ' The bar is shifted by minus that radius in X and Y and stays at the same
                        ' height.
                        Dim offset As New XYZ(-radius, -radius, 0)
                        Autodesk.Revit.DB.ElementTransformUtils.MoveElement(doc, CType(rebar1, Autodesk.Revit.DB.Element).Id, offset)

                        '各パラメータ［外面半径　1/2の値をセット
                        Dim param As Parameter = Nothing
                        ' Three named parameters are set: the radius parameter to outerDiameter /
                        ' 2, the second to outerDiameter and the third to 200. Each is written
                        ' only when its current value, converted back with inch2mm, differs from 0
                        ' by more than 0.00001. A parameter that is 0 is left as it is. A failed
                        ' Set is logged but does not stop the loop.
                        For Each param In CType(rebar1, Autodesk.Revit.DB.Element).Parameters
                            Select Case param.Definition.Name
                                Case EncodedStringTable.DecodeText189
                                    If Abs(inch2mm(param.AsDouble) - 0 * 1) > 1 * 0.00001 Then
                                        If param.Set(outerDiameter / 2) = False Then
                                            Convertlog.Log.wm(EncodedStringTable.Ы + param.Definition.Name + EncodedStringTable.Ь + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.DecodeText190
                                    If Abs(inch2mm(param.AsDouble) - 0 * 1) > 1 * 0.00001 Then
                                        If param.Set(outerDiameter) = False Then
                                            Convertlog.Log.wm(EncodedStringTable.Ы + param.Definition.Name + EncodedStringTable.Ь + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.Ц
                                    If Abs(inch2mm(param.AsDouble) - 0 * 1) > 1 * 0.00001 Then
                                        If param.Set(200) = False Then
                                            Convertlog.Log.wm(EncodedStringTable.Ы + param.Definition.Name + EncodedStringTable.Ь + CStr(0))
                                        End If
                                    End If
                            End Select
                        Next

                        '▲
                    Catch ex As Exception
                        ' An exception anywhere in the round path is logged, and rebar1 may stay
                        ' Nothing. The failure log after the If then reports it again.
                        If isKiso = True Then
                            Convertlog.Log.wm(EncodedStringTable.DecodeText191)
                            Convertlog.Log.wm(BuildCurveListLabel(curves1, doc, fgoName, hostElement.Id.ToString))
                        Else
                            Convertlog.Log.wm(EncodedStringTable.DecodeText192)
                        End If
                    End Try
                End If

            Else

                ' With three or more blocks, the plane normal comes from the first three blocks.
                ' Each block gives a direction from its first point to its second point when PosN
                ' is 2, and to its third point otherwise. For example, a block with PosN = 3 and
                ' points (0,0,0), (5,0,0), (10,0,0) gives (-10, 0, 0).
                If detail.Tek(i).BlockN >= 3 Then
                    If detail.Tek(i).Block(1).PosN = 2 Then
                        d1x = detail.Tek(i).Block(1).Pos(1).X - detail.Tek(i).Block(1).Pos(2).X
                        d1y = detail.Tek(i).Block(1).Pos(1).Y - detail.Tek(i).Block(1).Pos(2).Y
                        d1z = detail.Tek(i).Block(1).Pos(1).Z - detail.Tek(i).Block(1).Pos(2).Z
                    Else
                        d1x = detail.Tek(i).Block(1).Pos(1).X - detail.Tek(i).Block(1).Pos(3).X
                        d1y = detail.Tek(i).Block(1).Pos(1).Y - detail.Tek(i).Block(1).Pos(3).Y
                        d1z = detail.Tek(i).Block(1).Pos(1).Z - detail.Tek(i).Block(1).Pos(3).Z
                    End If

                    If detail.Tek(i).Block(2).PosN = 2 Then
                        d2x = detail.Tek(i).Block(2).Pos(1).X - detail.Tek(i).Block(2).Pos(2).X
                        d2y = detail.Tek(i).Block(2).Pos(1).Y - detail.Tek(i).Block(2).Pos(2).Y
                        d2z = detail.Tek(i).Block(2).Pos(1).Z - detail.Tek(i).Block(2).Pos(2).Z
                    Else
                        d2x = detail.Tek(i).Block(2).Pos(1).X - detail.Tek(i).Block(2).Pos(3).X
                        d2y = detail.Tek(i).Block(2).Pos(1).Y - detail.Tek(i).Block(2).Pos(3).Y
                        d2z = detail.Tek(i).Block(2).Pos(1).Z - detail.Tek(i).Block(2).Pos(3).Z
                    End If

                    If detail.Tek(i).Block(3).PosN = 2 Then
                        d3x = detail.Tek(i).Block(3).Pos(1).X - detail.Tek(i).Block(3).Pos(2).X
                        d3y = detail.Tek(i).Block(3).Pos(1).Y - detail.Tek(i).Block(3).Pos(2).Y
                        d3z = detail.Tek(i).Block(3).Pos(1).Z - detail.Tek(i).Block(3).Pos(2).Z
                    Else
                        d3x = detail.Tek(i).Block(3).Pos(1).X - detail.Tek(i).Block(3).Pos(3).X
                        d3y = detail.Tek(i).Block(3).Pos(1).Y - detail.Tek(i).Block(3).Pos(3).Y
                        d3z = detail.Tek(i).Block(3).Pos(1).Z - detail.Tek(i).Block(3).Pos(3).Z
                    End If
                    ' CalcNormalPlane receives the three block directions and writes nx/ny/nz
                    ' back. TransUnit is applied to them before they form the normal.
                    CalcNormalPlane(d1x, d1y, d1z, d2x, d2y, d2z, d3x, d3y, d3z, nx, ny, nz)
                    TransUnit(nx, ny, nz)
                    normal = New XYZ(nx, ny, nz)
                Else
                    '2点なので、直角方向にする。
                    If isKiso = True Then
                        ' For footings with fewer than three blocks, the direction is the start
                        ' point minus the end point, projected onto the XY plane.
                        nx = startPoint.X - endPoint.X : ny = startPoint.Y - endPoint.Y : nz = 0
                    Else
                        ' For piles, a bar whose start and end share X and Y uses (1, 0, 0). Any
                        ' other bar uses (0, 0, 1).
                        If startPoint.X = endPoint.X And startPoint.Y = endPoint.Y Then
                            nx = 1 : ny = 0 : nz = 0
                        Else
                            nx = 0 : ny = 0 : nz = 1
                        End If
                    End If

                    TransUnit(nx, ny, nz)
                    ' (x, y, z) becomes (y, -x, z), which turns the XY part a quarter turn. For
                    ' example, the vertical-pile value (1, 0, 0) becomes (0, -1, 0). The value (0,
                    ' 0, 1) stays (0, 0, 1).
                    normal = New XYZ(ny, -nx, nz)
                End If

                ' This uses the same bar type rule as the round path.
                barType = FindOrCreateBarType(doc, diameter, barTypeName, IIf(hz = SIRCADdata.Nspz + 1, 2, 1), barTypeOption, 1)
                '20200629 hz = SIRCADdata.Nspz + 1 の時は下からの配筋で作成する
                If barType Is Nothing Then '20180618 en01 存在しない場合は作成しない。
                    Convertlog.Log.wm(EncodedStringTable.DecodeText188 + barTypeName + NoSpc(diameter))
                    ' Unlike the round path, a missing bar type here ends the whole call with
                    ' False. Bars created in earlier passes stay in the document.
                    Return result
                End If
                Try
                    Dim groupIds As System.Collections.Generic.ICollection(Of ElementId) = New List(Of ElementId)
                    ' The first curve list is always turned into a bar. All parts share the bar
                    ' type, the normal, the hook types (Nothing) and the hook orientations set at
                    ' the top of the loop.
                    rebar1 = CreateRebarFromCurves(barType, hostElement, startHook, endHook, normal, curves1, hookOrient1, hookOrient4, RebarStyle.Standard)

                    If rebar1 Is Nothing = False Then
                        groupIds.Add((CType(rebar1, Autodesk.Revit.DB.Element)).Id)
                    End If
                    ' The extra curve lists are optional; only non-empty ones become bars, and
                    ' their ids are collected for grouping.
                    If curves2.Count > 0 Then
                        rebar2 = CreateRebarFromCurves(barType, hostElement, startHook, endHook, normal, curves2, hookOrient1, hookOrient4, RebarStyle.Standard)
                        If rebar2 Is Nothing = False Then groupIds.Add((CType(rebar2, Autodesk.Revit.DB.Element)).Id)
                    End If
                    If curves3.Count > 0 Then
                        rebar3 = CreateRebarFromCurves(barType, hostElement, startHook, endHook, normal, curves3, hookOrient1, hookOrient4, RebarStyle.Standard)
                        If rebar3 Is Nothing = False Then groupIds.Add((CType(rebar3, Autodesk.Revit.DB.Element)).Id)
                    End If
                    If curves4.Count > 0 Then
                        rebar4 = CreateRebarFromCurves(barType, hostElement, startHook, endHook, normal, curves4, hookOrient1, hookOrient4, RebarStyle.Standard)
                        If rebar4 Is Nothing = False Then groupIds.Add((CType(rebar4, Autodesk.Revit.DB.Element)).Id)
                    End If
                    If curves5.Count > 0 Then
                        rebar5 = CreateRebarFromCurves(barType, hostElement, startHook, endHook, normal, curves5, hookOrient1, hookOrient4, RebarStyle.Standard)
                        If rebar5 Is Nothing = False Then groupIds.Add((CType(rebar5, Autodesk.Revit.DB.Element)).Id)
                    End If

                    ' A group is made only when at least two parts were created, so single-part
                    ' bars stay ungrouped.
                    If groupIds.Count > 1 Then '20180613 en
                        Dim newGroup As Group = doc.Create.NewGroup(groupIds)
                    End If
                    created = True
                Catch ex As Exception
                    If isKiso = True Then
                        Convertlog.Log.wm(EncodedStringTable.DecodeText191)
                    Else
                        Convertlog.Log.wm(EncodedStringTable.DecodeText192)
                    End If
                End Try

            End If
            ' The outcome of each bar is judged by rebar1 alone. A success message with the first
            ' part's element name is logged even if later parts failed.
            If rebar1 Is Nothing Then
                If isKiso = True Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText191)
                Else
                    Convertlog.Log.wm(EncodedStringTable.DecodeText192)
                End If
            Else
                If isKiso = True Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText193 + CType(rebar1, Autodesk.Revit.DB.Element).Name)  '20190628 !en006
                Else
                    Convertlog.Log.wm(EncodedStringTable.DecodeText194 + CType(rebar1, Autodesk.Revit.DB.Element).Name) '20190628 !en006
                End If

            End If
        Next
        '▲
        result = True

        Return result
    End Function

End Class
