' Creates hosted straight bars for one girder from the shared SIRCADdata tables. It finds the
' girder's rebar record by matching its start and end coordinates, and makes sure a family with a
' decoded name is loaded into the document. It then finds the host FamilyInstance by element id
' and, for each bar listed under each Fuku block, builds one line in Revit coordinates and creates
' a Rebar on that host. RevitData supplies the origin offset, and every skip or failure is written
' to Convertlog.
Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports App.Resources

Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when no record matches, the family cannot be loaded or found, the host is
    ''' missing, a bar type cannot be found or created, or rebar creation returns Nothing. Otherwise
    ''' it returns True. prefixNumber is only prepended to the Fgo text.
    ''' </summary>
    Private Function PlaceGirderRebar(ByVal uiApp As UIApplication, ByVal doc As Document, ByVal girderIndex As Long, ByVal option1 As Integer, ByVal option2 As Integer, ByVal prefixNumber As Integer, ByVal option3 As Integer) As Boolean

        Dim result As Boolean = False

        Dim jFle As Integer = 0
        Dim m1 As Integer
        Dim m2 As Integer

        Dim n1 As Long = 0
        Dim n2 As Integer = 0

        Dim D_rebar As Double
        Dim num As Integer

        Dim hostId As ElementId

        Dim Tekin_Nam As String = ""
        Dim Fblo As String

        Dim mw As Double
        Dim md As Double
        Dim sm As Double
        Dim ep As Double
        Dim rw As Double
        Dim rt As Double

        Dim s As String
        Dim s0 As String

        Dim rod As String = ""

        Dim w As Double

        Dim rebarBarType_new As RebarBarType

        Dim o As New XYZ(0, 0, 0)
        Dim p As New XYZ(0, 0, 0)
        Dim q As New XYZ(0, 0, 0)
        Dim r As New XYZ(0, 0, 0)
        Dim e1 As Boolean
        Dim e2 As Boolean
        Dim hookTypeId0 As RebarHookType
        Dim hookTypeId1 As RebarHookType
        Dim orientation0 As RebarHookOrientation
        Dim orientation1 As RebarHookOrientation
        Dim hookTypeId0Bot As RebarHookType
        Dim hookTypeId1Top As RebarHookType
        Dim normal As New XYZ(0, 0, 0)
        Dim elementIds As ICollection(Of ElementId) = Nothing

        Dim dx As Double
        Dim dy As Double
        Dim dz As Double
        Dim barCurves As IList(Of Autodesk.Revit.DB.Curve)
        Dim bar As Autodesk.Revit.DB.Line
        Dim arcov As Arc

        Dim tx As Double
        Dim ty As Double
        Dim tz As Double
        Dim endX As Double
        Dim endY As Double
        Dim endZ As Double

        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        Dim offsetA As Double
        Dim offsetB As Double
        Dim memo As String

        Dim rebarEx1 As Rebar
        Dim rebarBarTypeCheck As RebarBarType

        Dim ia As String
        Dim im As String
        Dim iRevitFamily1 As Family

        Dim fc As FilteredElementCollector

        Dim loc As Element

        ' Linear search over records 1 to GirInfoForRebarN. Records with no Eid are skipped, and
        ' the first record whose six coordinates exactly equal the girder's StX to EnZ wins. n1
        ' stays 0 when nothing matches.
        num = SIRCADdata.GirInfoForRebarN

        For jFle = 1 To num

            If Not SIRCADdata.GirInfoForRebar(jFle).Eid Is Nothing Then

                If SIRCADdata.GirInfoForRebar(jFle).STX = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).StX And _
                    SIRCADdata.GirInfoForRebar(jFle).STY = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).StY And _
                    SIRCADdata.GirInfoForRebar(jFle).STZ = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).StZ And _
                    SIRCADdata.GirInfoForRebar(jFle).ENX = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).EnX And _
                    SIRCADdata.GirInfoForRebar(jFle).ENY = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).EnY And _
                    SIRCADdata.GirInfoForRebar(jFle).ENZ = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).EnZ Then

                    n1 = jFle
                    Exit For

                End If

            End If

        Next

        If n1 = 0 Then Return result

        Tekin_Nam = EncodedStringTable.DecodeAt7630Len4()

        s0 = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fgo

        s = s0

        ' The folder part of the family path depends on IsRevitOneBox. The same suffix and the
        ' literal 2023 are appended in both branches.
        If RevitData.IsRevitOneBox Then
            ia = EncodedStringTable.DecodeText181() & 2023.ToString() & EncodedStringTable.DecodeText195()
        Else
            ia = EncodedStringTable.DecodeText183() & 2023.ToString() & EncodedStringTable.DecodeText195()
        End If

        ' im is the family file name, and ia & im is the full path passed to LoadFamily.
        im = Tekin_Nam & EncodedStringTable.DecodeText159()

        iRevitFamily1 = RevitUtils.GetFamily(doc, Tekin_Nam)

        s0 = prefixNumber.ToString() & s0 & EncodedStringTable.DecodeText178() & Tekin_Nam

        ' The family is loaded only when absent. After loading it is looked up again, because
        ' LoadFamily's Boolean alone does not hand back the Family. Either failure is logged with
        ' the file name and returns False.
        If iRevitFamily1 Is Nothing Then
            If Not doc.LoadFamily(ia & im) Then
                Convertlog.Log.WriteLine(EncodedStringTable.DecodeText160() & im & EncodedStringTable.DecodeSeparatorText() & im)
                Return result
            End If
            iRevitFamily1 = RevitUtils.GetFamily(doc, Tekin_Nam)
            If iRevitFamily1 Is Nothing Then
                Convertlog.Log.WriteLine(EncodedStringTable.DecodeText161() & im & EncodedStringTable.DecodeSeparatorText() & im)
                Return result
            End If
        End If

        ' The collector runs over the active UI document, not the doc argument. loc stays Nothing
        ' if no FamilyInstance has the record's Eid.
        fc = New FilteredElementCollector(uiApp.ActiveUIDocument.Document)

        fc.OfClass(GetType(FamilyInstance))

        hostId = SIRCADdata.GirInfoForRebar(CInt(n1)).Eid
        loc = Nothing

        For Each inst As FamilyInstance In fc

            If TypeOf inst Is FamilyInstance Then

                If inst.Id.Equals(hostId) Then

                    loc = inst
                    Exit For

                End If

            End If

        Next

        ' Bars are placed only when hanchi is 0 with Chk_RebarGir set, or hanchi is 1 with
        ' Chk_RebarH_G set. For example, hanchi 1 with Chk_RebarH_G off skips the whole block, and
        ' the method still returns True.
        If (SIRCADdata.GirInfoForRebar(CInt(n1)).hanchi = 0 And SIRCADdata.Chk_RebarGir) Or (SIRCADdata.GirInfoForRebar(CInt(n1)).hanchi = 1 And SIRCADdata.Chk_RebarH_G) Then

            ' A missing host aborts only when bars would actually be placed.
            If loc Is Nothing Then Return result

            ' Blocks are numbered from 1 to ObiAbaraBlockN. Each holds Num1 bars, indexed from 1.
            For m1 = 1 To SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).ObiAbaraBlockN

                If Not elementIds Is Nothing Then

                    If elementIds.Count > 0 Then

                        elementIds.Clear()

                    End If
                End If

                n2 = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).Num1

                For m2 = 1 To n2

                    ' The bar diameter comes from the Y component of Info_XYZ1, not from a
                    ' separate size field.
                    D_rebar = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).Info_XYZ1(m2).Y

                    Fblo = EncodedStringTable.DecodeBarTypeName()

                    rebarBarType_new = Nothing

                    o = New XYZ(0, 0, 0)

                    p = New XYZ(0, 0, 0)

                    q = New XYZ(0, 0, 0)

                    r = New XYZ(0, 0, 0)

                    e1 = False

                    e2 = False

                    ' Revit座標系に変換
                    mw = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ST_XYZ1(m2).X) + RevitData.RevitOriginX
                    md = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ST_XYZ1(m2).Y) + RevitData.RevitOriginY
                    sm = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ST_XYZ1(m2).Z) + RevitData.RevitOriginZ

                    ep = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ED_XYZ1(m2).X) + RevitData.RevitOriginX
                    rw = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ED_XYZ1(m2).Y) + RevitData.RevitOriginY
                    rt = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ED_XYZ1(m2).Z) + RevitData.RevitOriginZ

                    ' Lengths are compared after conversion, so the 10 mm threshold also goes
                    ' through mm2inch. For example, a start and end 5 mm apart is logged and
                    ' skipped, and the next bar is tried.
                    w = CalcFigure.PointPointDist3D(mw, md, sm, ep, rw, rt)
                    If w < ConvertTool.mm2inch(10) Then
                        Convertlog.Log.WriteLine(EncodedStringTable.DecodeText224())
                        Continue For
                    End If

                    ' These hold the raw, unconverted table coordinates alongside the converted
                    ' ones.
                    tx = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ST_XYZ1(m2).X
                    ty = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ST_XYZ1(m2).Y
                    tz = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ST_XYZ1(m2).Z

                    endX = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ED_XYZ1(m2).X
                    endY = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ED_XYZ1(m2).Y
                    endZ = SIRCADdata.Detail3DArrayNew_Gir(CInt(girderIndex)).Fuku(m1).ED_XYZ1(m2).Z

                    ' Nothing hook types mean neither end gets a hook, so the Left orientations
                    ' have nothing to orient.
                    hookTypeId0 = Nothing
                    hookTypeId1 = Nothing
                    orientation0 = RebarHookOrientation.Left
                    orientation1 = RebarHookOrientation.Left
                    hookTypeId0Bot = Nothing
                    hookTypeId1Top = Nothing
                    normal = New XYZ(0, 0, 0)

                    dx = 0
                    dy = 0
                    dz = 0

                    ' o and p both hold the start point, and q and r both hold the end point. Only
                    ' p and r form the bar line.
                    o = New XYZ(mw, md, sm)  ' start-point
                    p = New XYZ(mw, md, sm)

                    q = New XYZ(ep, rw, rt)  ' end-point
                    r = New XYZ(ep, rw, rt)

                    barCurves = New List(Of Autodesk.Revit.DB.Curve)()

                    bar = Nothing

                    arcov = Nothing

                    x1 = mw

                    y1 = md

                    x2 = ep

                    y2 = rw

                    ' The direction is taken in plan only, so dz is forced to 0 before TransUnit.
                    ' The normal (dy, -dx, 0) is perpendicular to that plan direction. For
                    ' example, a bar running along +X gives dx > 0 and dy = 0, so the normal
                    ' points along -Y.
                    dx = x2 - x1
                    dy = y2 - y1

                    dz = 0

                    Call CalcFigure.TransUnit(dx, dy, dz)

                    normal = New XYZ(dy, -dx, dz)

                    ' This is a second length guard at a very small tolerance before
                    ' Line.CreateBound, which needs distinct endpoints.
                    If CalcFigure.PointPointDist3D(p.X, p.Y, p.Z, r.X, r.Y, r.Z) < 0.00001 Then
                        Convertlog.Log.WriteLine(EncodedStringTable.DecodeText224())
                        Continue For

                    End If

                    bar = Line.CreateBound(p, r)
                    barCurves.Add(bar)

                    offsetA = 0

                    offsetB = 0

                    memo = ""

                    ' The bar type is looked up by diameter under the Fblo name. A failure ends
                    ' the whole method with False, and rebars created earlier in this call remain
                    ' in the document.
                    rebarBarType_new = FindOrCreateBarType(doc, D_rebar, Fblo, 1, rod, 0)

                    If rebarBarType_new Is Nothing Then
                        Convertlog.Log.WriteLine(EncodedStringTable.DecodeText188() & Fblo & MyboxLib.NoSpc(CStr(D_rebar)))

                        Return result
                    End If

                    rebarEx1 = Nothing

                    ' An exception only skips this bar. The log gets the failing curves, the
                    ' original Fgo text and the host id, and the loops continue.
                    Try

                        rebarEx1 = CreateRebarFromCurves(rebarBarType_new, loc, hookTypeId0, hookTypeId1, normal, barCurves, orientation0, orientation1, RebarStyle.Standard)

                    Catch ex As Exception

                        Convertlog.Log.WriteLine(EncodedStringTable.DecodeText224())
                        Convertlog.Log.WriteLine(BuildCurveListLabel(barCurves, doc, s, loc.Id.ToString()))

                        Continue For
                    End Try

                    ' A Nothing result without an exception is treated as fatal and returns False.
                    If (rebarEx1 Is Nothing) Then

                        Convertlog.Log.WriteLine(EncodedStringTable.DecodeText224())

                        Return result
                    End If

                    rebarBarTypeCheck = Nothing

                    ' The same lookup is repeated with identical arguments after creation. A
                    ' Nothing result here also returns False.
                    rebarBarTypeCheck = FindOrCreateBarType(doc, D_rebar, Fblo, 1, rod, 0)

                    If rebarBarTypeCheck Is Nothing Then
                        Convertlog.Log.WriteLine(EncodedStringTable.DecodeText188() & Fblo & MyboxLib.NoSpc(CStr(D_rebar)))

                        Return result
                    End If
                    ' Each created bar is logged by its Rebar name.
                    Convertlog.Log.WriteLine(EncodedStringTable.DecodeText225() & rebarEx1.Name)

                Next

            Next

        End If

        ' True is reached after all blocks finish, even if some bars were skipped for length or
        ' creation exceptions, and also when the flag condition skipped placement entirely.
        result = True

        Return result

    End Function

End Class
