' Creates Revit stirrup-tie rebar for one girder detail from the hoop outlines stored in
' Detail3DArrayNew_Gir(d). The rebar is hosted on the family instance whose recorded start and end
' coordinates in GirInfoForRebar match that detail. PlaceRebarForDetail first resolves that host
' and makes sure the rebar family is loaded. It then walks two groups of hoop data, the ObiAbara
' blocks and the Panel blocks, turning each hoop's point list into a closed loop of lines.
' FindOrCreateBarType and FindOrCreateHookType supply the types, and CreateRebarFromCurves creates
' each rebar. ConvSumupFlag decides whether one rebar per block is laid out as a numbered set or
' one rebar is made per hoop entry.
#Region "Imports"
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Structure
Imports ClientDll.Enums
Imports ClientDll.XRecord
#End Region


Partial Public Class MakeTekinForm
    Inherits Form


    ''' <summary>
    ''' ###Fc---- 梁鉄筋Hoop作成-------------------------------------------------------------------
    ''' </summary>
    ''' <param name="uiapp">(I ) </param>
    ''' <param name="MyDocument">(I ) Revitドキュメント</param>
    ''' <param name="d">(I ) Detail3Druiカウンタ</param>
    ''' <param name="NgirInfo">(I ) 梁鉄筋情報配列カウンタ</param>
    ''' <param name="Sorh_Siri">(I ) SorhCounter 1:上端 2:下端</param>
    ''' <param name="Blk">(I ) 施工ブロックカウンタ</param>
    ''' <param name="Pnl">(I ) パネルカウンタ</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Private Function PlaceRebarForDetail(uiapp As UIApplication, MyDocument As Document, d As Long, NgirInfo As Integer, Sorh_Siri As Integer, Blk As Integer, Pnl As Integer) As Boolean

        ' RtnVal stays False through every early Return, so any exit before the end reports
        ' failure to the caller. Most failures return at once: no matching host, a family that
        ' cannot be loaded, a missing bar or hook type, or a rebar that cannot be created. The
        ' ObiAbara branch without ConvSumupFlag is the exception, because there a thrown creation
        ' error is only logged.
        Dim RtnVal As Boolean = False
        Dim xii As Integer = 0
        Dim iyy As Integer = 0
        Dim test As Integer = 0
        Dim haba As Double = 0.0#         'Hoop幅
        Dim Nrebar As Long = 0
        Dim rebarElmId As ElementId
        Dim Cno As Integer = 0
        Dim Cno_memb As String = ""
        Dim RebarMateName As String
        Dim Pblk_num As Integer = 0
        Dim Sblk_num As Integer = 0
        Dim Eblk_num As Integer = 0
        Dim Hblk_num As Integer = 0
        Dim ii As Integer
        Dim intp As Double      ''パネルPMB
        Dim hintp As Double
        Dim hpit As Double
        Dim stamepocd As String
        ' friter holds the closed loop of line segments for one hoop. It is replaced with a new
        ' list before each hoop is built, so curves from one rebar never carry into the next.
        Dim friter As IList(Of Curve) = New List(Of Curve)
        Dim normorie As RebarHookOrientation
        Dim Endornorie As RebarHookOrientation
        ' ReferencePoint is passed to CreateRebarFromCurves together with the hook orientations.
        ' It normally holds the host's Pos1-to-Pos2 vector, but the sumup ObiAbara path can
        ' replace it with the hoop set's own direction.
        Dim ReferencePoint As New XYZ(0.0, 0.0, 0.0)
        Dim rvx As Double
        Dim rvy As Double
        Dim rvz As Double
        Dim rv1x As Double
        Dim rv1y As Double
        Dim rv1z As Double
        Dim rhoopn As Integer = 0
        Dim ix As Integer
        Dim rhx As Double
        Dim rhy As Double
        Dim rhz As Double
        Dim r1hx As Double
        Dim r1hy As Double
        Dim r1hz As Double
        Dim hookmake As String
        Dim hookdia As Double
        Dim rHtype As RebarHookType
        Dim rHtype2 As RebarHookType
        Dim c As Integer
        Dim debug As Integer
        Dim GirAbaraStx As Double
        Dim GirAbaraSty As Double
        Dim GirAbaraStz As Double
        Dim GirAbaraEnx As Double
        Dim GirAbaraEny As Double
        Dim GirAbaraEnz As Double
        Dim RotX As Double
        Dim RotY As Double
        Dim RotZ As Double
        Dim Iryou As Double
        Dim hanteix As Double
        Dim hanteiy As Double
        Dim hanteiz As Double
        Dim revitType As RebarBarType = Nothing
        Dim FamilySymName As String
        Dim FamilyName As String
        Dim famFileName As String
        Dim famPathName As String
        Dim loadfamily As Family
        Dim collector As FilteredElementCollector
        Dim rebarHost As Element
        Dim HoopArray(100) As Double
        Dim hoopidx As Integer
        Dim chk As Integer


        ' Searches entries 1..GirInfoForRebarN for one that has an element id and whose six start
        ' and end coordinates exactly equal the detail's StX..EnZ. Doubles are compared with plain
        ' equality, so a near match does not count. Nrebar stays 0 when nothing matches, and the
        ' method then returns False.
        xii = GirInfoForRebarN
        For r = 1 To xii
            If GirInfoForRebar(r).Eid IsNot Nothing Then
                If GirInfoForRebar(r).STX = Detail3DArrayNew_Gir(d).StX And GirInfoForRebar(r).STY = Detail3DArrayNew_Gir(d).StY And GirInfoForRebar(r).STZ = Detail3DArrayNew_Gir(d).StZ And
                   GirInfoForRebar(r).ENX = Detail3DArrayNew_Gir(d).EnX And GirInfoForRebar(r).ENY = Detail3DArrayNew_Gir(d).EnY And GirInfoForRebar(r).ENZ = Detail3DArrayNew_Gir(d).EnZ Then
                    Nrebar = r

                    Exit For
                End If
            End If
        Next
        If Nrebar = 0 Then
            Return RtnVal
        End If
        ' FamilySymName first names the rebar family used for lookup and loading. Later it is
        ' overwritten with the decoded hook-type name for each hoop.
        FamilySymName = RebarFamilyName
        FamilyName = Detail3DArrayNew_Gir(d).Fgo
        ' FamilyName is rebuilt two statements later, so stamepocd keeps the detail's original Fgo
        ' value. That value is passed to BuildCurveListLabel when a failed loop is logged.
        stamepocd = FamilyName

        If (IsRevitOneBox = True) Then
            famFileName = RebarFolderName & (2023).ToString() & RebarFamilyExt
        Else
            famFileName = RebarFolderName & (2023).ToString() & RebarFamilyExt
        End If

        ' famFileName (folder) and famPathName (family file) are joined to form the full path
        ' given to LoadFamily.
        famPathName = FamilySymName & RebarFamilyPathNative


        ' The family is loaded only when GetFamily cannot already find it. After a successful
        ' LoadFamily it is looked up again. Both a refused load and a failed second lookup are
        ' logged and return False.
        loadfamily = GetFamily(MyDocument, FamilySymName)
        FamilyName = Blk.ToString() & FamilyName & RebarFamilyParam & FamilySymName
        If loadfamily Is Nothing Then
            If MyDocument.LoadFamily(famFileName & famPathName) Then
                loadfamily = GetFamily(MyDocument, FamilySymName)
                If loadfamily Is Nothing Then
                    Convertlog.Log.wm("load family failed " & famPathName & vbCrLf & famPathName)
                    Return RtnVal
                End If
            Else
                Convertlog.Log.wm("load family not found " & famPathName & vbCrLf & famPathName)
                Return RtnVal
            End If
        End If
        ' The collector reads uiapp.ActiveUIDocument.Document rather than MyDocument, and matches
        ' family instances by id against the stored element id. The instance it finds hosts every
        ' rebar created below. Without it the method returns False before any type is made.
        collector = New FilteredElementCollector(uiapp.ActiveUIDocument.Document)
        collector.OfClass(GetType(FamilyInstance))

        ''rebarhost
        rebarElmId = GirInfoForRebar(Nrebar).Eid
        rebarHost = Nothing
        For Each elm As FamilyInstance In collector
            If TypeOf elm Is FamilyInstance Then
                If elm.Id.Equals(rebarElmId) Then
                    rebarHost = elm
                    Exit For
                End If
            End If
        Next
        If rebarHost Is Nothing Then Return RtnVal


        ' ConvSumupFlag set: each ObiAbara or Panel block yields a single rebar whose layout
        ' repeats it as a set. Clear: every hoop entry in a block becomes its own rebar.
        If ConvSumupFlag = True Then

            ' Hoops are made only when hanchi is 0 and Chk_RebarAba is set, or hanchi is 1 and
            ' Chk_RebarH_A is set. In any other case both block loops are skipped, nothing is
            ' created, and the method still returns True.
            If (GirInfoForRebar(Nrebar).hanchi = 0 And Chk_RebarAba = True) Or (GirInfoForRebar(Nrebar).hanchi = 1 And Chk_RebarH_A = True) Then
                Pblk_num = Detail3DArrayNew_Gir(d).ObiAbaraBlockN
                For i = 1 To Pblk_num

                    ' Blocks with a zero HoopNum or an empty Hoop are skipped before any type is
                    ' looked up. Hoop is then assigned to the Double haba, which becomes the bar
                    ' diameter for both the bar type and the hook types.
                    If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopNum = 0 Or Detail3DArrayNew_Gir(d).ObiAbara(i).Hoop = "" Then
                        Continue For
                    End If
                    Cno = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopNum
                    haba = Detail3DArrayNew_Gir(d).ObiAbara(i).Hoop
                    Cno_memb = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopMark
                    RebarMateName = GetRebarName(Detail3DArrayNew_Gir(d).ObiAbara(i).Mate)
                    ''Bartype
                    revitType = Nothing
                    ' The bar type is found or created from diameter haba, mark Cno_memb and the
                    ' block's material name. If no type comes back, the whole method ends with
                    ' False, not just this block.
                    revitType = FindOrCreateBarType(MyDocument, haba, Cno_memb, 0, RebarMateName, 0)
                    If revitType Is Nothing Then
                        Convertlog.Log.wm("rebartype not found. " & Cno_memb & NoSpc(haba))

                        Return RtnVal
                    End If
                    ' This test comes after the bar type lookup, so a negative HoopNum still finds
                    ' or creates a bar type before the block is skipped.
                    If Cno <= 0 Then
                        Continue For
                    End If

                    ' The loop makes one pass. Inside it, ix is reassigned to pick the hoop entry
                    ' whose points form the loop, so the progress label always shows 1/Cno for
                    ' this block.
                    For ix = 1 To 1
                        GuageLbl2.Text = "Making Rebar..." & ix.ToString & "/" & Cno.ToString
                        GuageLbl2.Refresh()
                        ' DoEvents lets the form repaint the progress label while Revit geometry
                        ' is being created in a long run.
                        Application.DoEvents()

                        friter = New List(Of Curve)
                        ' rvx..rvz is the host's Pos1-to-Pos2 vector. It becomes the default
                        ' ReferencePoint, and its X and Y signs are later compared with the
                        ' direction the hoop set runs.
                        rvx = GirInfoForRebar(Nrebar).Pos2.X - GirInfoForRebar(Nrebar).Pos1.X
                        rvy = GirInfoForRebar(Nrebar).Pos2.Y - GirInfoForRebar(Nrebar).Pos1.Y
                        rvz = GirInfoForRebar(Nrebar).Pos2.Z - GirInfoForRebar(Nrebar).Pos1.Z
                        ReferencePoint = New XYZ(rvx, rvy, rvz)
                        ' Both hook types are requested with the same decoded name, bar size haba,
                        ' hookdia 6.0 and flag 1. rHtype and rHtype2 therefore come from identical
                        ' arguments and are each null-checked separately.
                        FamilySymName = App.Resources.EncodedStringTable.DecodeText197()
                        hookdia = 6.0#
                        rHtype = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                        If rHtype Is Nothing Then
                            Convertlog.Log.wm("First Hook Type not found.")
                            Return RtnVal
                        End If

                        rHtype2 = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                        If rHtype2 Is Nothing Then
                            Convertlog.Log.wm("First Hook Type not found.")
                            Return RtnVal
                        End If
                        friter.Clear()

                        chk = 0

                        ' The loop uses hoop entry 1, or entry 2 when entry 1 has no points. If
                        ' entry 2 is also empty, the segment loop below never runs, chk stays 0,
                        ' and no rebar is made for this block.
                        If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).PointNum = 0 Then
                            ix = 2
                        Else
                            ix = 1
                        End If


                        ' Builds a closed polygon by joining each point to the next and the last
                        ' point back to point 1 through iyy. With PointNum 4 the segments are 1-2,
                        ' 2-3, 3-4 and 4-1. Each coordinate passes through mm2inch and is then
                        ' offset by RevitOrigin. If Line.CreateBound throws, for example because
                        ' two points are too close, chk becomes 0 and the block's loop is dropped.
                        For rhoopn = 1 To Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).PointNum
                            Try
                                chk = 1
                                Dim START1 As New XYZ(0, 0, 0)
                                Dim END1 As New XYZ(0, 0, 0)
                                If rhoopn = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).PointNum Then
                                    iyy = 1
                                Else
                                    iyy = rhoopn + 1
                                End If
                                rhx = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(rhoopn).X) + RevitOriginX
                                rhy = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(rhoopn).Y) + RevitOriginY
                                rhz = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(rhoopn).Z) + RevitOriginZ
                                r1hx = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(iyy).X) + RevitOriginX
                                r1hy = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(iyy).Y) + RevitOriginY
                                r1hz = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(iyy).Z) + RevitOriginZ
                                START1 = New XYZ(rhx, rhy, rhz)
                                END1 = New XYZ(r1hx, r1hy, r1hz)

                                Dim ln = Line.CreateBound(START1, END1)

                                friter.Add(ln)
                            Catch
                                chk = 0
                                Exit For
                            End Try
                        Next

                        ' chk is greater than 0 only when the segment loop ran at least once and
                        ' every segment was created.
                        If chk > 0 Then
                            Try 'rebar cableの線が無事作成できた
                                ' hoopidx and ii are the first and last entries in 1..HoopNum that
                                ' have points. Cno is recomputed as the number of entries spanning
                                ' them. For example, HoopNum 10 with points in entries 2 through 9
                                ' gives Cno = 9 - 2 + 1 = 8 bars in the set.
                                Dim bbb As Integer = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopNum

                                For zzz As Integer = 1 To bbb
                                    If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(zzz).PointNum > 0 Then
                                        hoopidx = zzz
                                        Exit For
                                    End If
                                Next
                                Dim bbyy As Integer = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopNum

                                For zzz As Integer = bbyy To 1 Step -1
                                    If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(zzz).PointNum > 0 Then
                                        ii = zzz

                                        Exit For
                                    End If
                                Next
                                Cno = ii - hoopidx + 1

                                ' A rebar is made only when both end hoops store exactly five XYZ
                                ' entries, of which points 1 to 4 are read below. Otherwise the
                                ' block is passed over without logging.
                                If Cno >= 1 And Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ.Count = 5 And Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ.Count = 5 Then


                                    normorie = RebarHookOrientation.Left
                                    Endornorie = RebarHookOrientation.Left
                                    If Cno >= 2 Then

                                        ' hanteix..hanteiz is the vector from the average of the
                                        ' first hoop's points 1-4 to the average of the last
                                        ' hoop's points. Example: first average X 0, last average
                                        ' X -3000, host rvx +5000 gives rvx*hanteix < 0, so the
                                        ' set runs against the host.
                                        hanteix = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(1).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(2).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(3).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(4).X) / 4 - (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(1).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(2).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(3).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(4).X) / 4
                                        hanteiy = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(1).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(2).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(3).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(4).Y) / 4 - (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(1).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(2).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(3).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(4).Y) / 4
                                        hanteiz = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(1).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(2).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(3).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(4).Z) / 4 - (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(1).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(2).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(3).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(4).Z) / 4


                                        ' When the set runs opposite the host direction in X or in
                                        ' Y, the reference vector becomes the set's own direction
                                        ' and both hooks flip to Right. Z is not tested. A
                                        ' single-bar set (Cno 1) keeps the host vector and Left
                                        ' hooks.
                                        If (rvx * hanteix < 0) Or (rvy * hanteiy < 0) Then
                                            ReferencePoint = New XYZ(hanteix, hanteiy, hanteiz)
                                            normorie = RebarHookOrientation.Right
                                            Endornorie = RebarHookOrientation.Right
                                        End If

                                    End If

                                    ' The shape comes from the single hoop entry chosen earlier
                                    ' (entry 1 or 2), not from hoopidx. That loop is what the
                                    ' layout below repeats Cno times.
                                    Dim iRebar As Rebar = CreateRebarFromCurves(revitType, rebarHost, rHtype, rHtype2, ReferencePoint, friter, normorie, Endornorie, RebarStyle.StirrupTie)

                                    If iRebar Is Nothing Then
                                        Convertlog.Log.wm("rebar hoop failed.")
                                        Return RtnVal
                                    End If
                                    Convertlog.Log.wm("rebar hoop created. " & iRebar.Name)

                                    Dim tmpVal As Double = 0.0#


                                    ' Spacing is the distance between point 1 of the first and
                                    ' last hoops divided by the number of gaps, then converted
                                    ' with mm2inch. Example: 800 apart with Cno 5 gives 800 / 4 =
                                    ' 200 before conversion. The True arguments are
                                    ' barsOnNormalSide, includeFirstBar and includeLastBar. With
                                    ' Cno 1 no layout is set and the rebar stays single.
                                    If Cno >= 2 Then
                                        tmpVal = PointPointDist3D(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(1).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(1).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(hoopidx).XYZ(1).Z,
                                                                Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(1).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(1).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ii).XYZ(1).Z)


                                        tmpVal = mm2inch(tmpVal / (Cno - 1))

                                        iRebar.GetShapeDrivenAccessor.SetLayoutAsNumberWithSpacing(Cno, tmpVal, True, True, True)
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any exception while sizing or laying out the set is logged with
                                ' the block's curves, host id and stamepocd, and the method
                                ' returns False.
                                Convertlog.Log.wm("rebar hoop failed.")
                                Convertlog.Log.wm(BuildCurveListLabel(friter, MyDocument, stamepocd, rebarHost.Id.ToString))
                                Return RtnVal
                            End Try
                        End If
                    Next
                Next

                ' In the Panel blocks the spacing comes directly from the stored Pit instead of
                ' being measured, and the bar type gets an empty material name. Blocks without a
                ' positive haba and a non-empty mark are skipped silently.
                Hblk_num = Detail3DArrayNew_Gir(d).PanelBlockN
                For i = 1 To Hblk_num
                    Cno = Detail3DArrayNew_Gir(d).Panel(i).HoopNum
                    intp = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).Pit)
                    haba = Detail3DArrayNew_Gir(d).Panel(i).Hoop
                    Cno_memb = Detail3DArrayNew_Gir(d).Panel(i).HoopMark
                    RebarMateName = ""

                    If haba > 0 And Cno_memb <> "" Then
                        ''Bartype
                        revitType = Nothing
                        ' flag records a failed segment. It is declared per block, so a failure in
                        ' an earlier block does not suppress this one.
                        Dim flag As Boolean = False

                        revitType = FindOrCreateBarType(MyDocument, haba, Cno_memb, 0, RebarMateName, 0)
                        If revitType Is Nothing Then
                            Convertlog.Log.wm("rebartype not found. " & Cno_memb & NoSpc(haba))
                            Return RtnVal
                        End If

                        If Cno <= 0 Then
                            Continue For
                        End If
                        ' One pass using hoop entry 1 only. Unlike the ObiAbara path there is no
                        ' fallback to entry 2, and the hooks always keep Left orientation with the
                        ' host vector as reference.
                        For ix = 1 To 1

                            friter = New List(Of Curve)
                            normorie = RebarHookOrientation.Left
                            Endornorie = RebarHookOrientation.Left
                            rvx = GirInfoForRebar(Nrebar).Pos2.X - GirInfoForRebar(Nrebar).Pos1.X
                            rvy = GirInfoForRebar(Nrebar).Pos2.Y - GirInfoForRebar(Nrebar).Pos1.Y
                            rvz = GirInfoForRebar(Nrebar).Pos2.Z - GirInfoForRebar(Nrebar).Pos1.Z
                            ReferencePoint = New XYZ(rvx, rvy, rvz)
                            FamilySymName = App.Resources.EncodedStringTable.DecodeText197()
                            hookdia = 6.0#
                            rHtype = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                            If rHtype Is Nothing Then
                                Convertlog.Log.wm("First Hook Type not found.")
                                Return RtnVal
                            End If

                            rHtype2 = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                            If rHtype2 Is Nothing Then
                                Convertlog.Log.wm("First Hook Type not found.")
                                Return RtnVal
                            End If
                            friter.Clear()
                            For rhoopn = 1 To Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).PointNum

                                Dim START1 As New XYZ(0, 0, 0)
                                Dim END1 As New XYZ(0, 0, 0)
                                If rhoopn = Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).PointNum Then
                                    iyy = 1
                                Else
                                    iyy = rhoopn + 1
                                End If
                                rhx = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).XYZ(rhoopn).X) + RevitOriginX
                                rhy = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).XYZ(rhoopn).Y) + RevitOriginY
                                rhz = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).XYZ(rhoopn).Z) + RevitOriginZ
                                r1hx = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).XYZ(iyy).X) + RevitOriginX
                                r1hy = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).XYZ(iyy).Y) + RevitOriginY
                                r1hz = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(ix).XYZ(iyy).Z) + RevitOriginZ
                                START1 = New XYZ(rhx, rhy, rhz)
                                END1 = New XYZ(r1hx, r1hy, r1hz)

                                Try
                                    Dim ln = Line.CreateBound(START1, END1)
                                    friter.Add(ln)
                                Catch
                                    flag = True
                                    Exit For

                                End Try

                            Next
                            If flag = False Then
                                Try

                                    Dim iRebar As Rebar = CreateRebarFromCurves(revitType, rebarHost, rHtype, rHtype2, ReferencePoint, friter, normorie, Endornorie, RebarStyle.StirrupTie)
                                    If iRebar Is Nothing Then
                                        Convertlog.Log.wm("rebar hoop failed.")
                                        Return RtnVal
                                    End If
                                    Convertlog.Log.wm("rebar hoop created. " & iRebar.Name)
                                    ' With more than one bar the rebar becomes a set of Cno bars
                                    ' at pitch intp. With exactly one bar it stays single.
                                    If Cno > 1 Then
                                        iRebar.GetShapeDrivenAccessor.SetLayoutAsNumberWithSpacing(Cno, intp, True, True, True)
                                    End If

                                Catch ex As Exception
                                    Convertlog.Log.wm("rebar hoop failed.")
                                    Convertlog.Log.wm(BuildCurveListLabel(friter, MyDocument, stamepocd, rebarHost.Id.ToString))
                                    Return RtnVal
                                End Try
                            End If

                        Next
                    End If
                Next

            End If
        Else

            ''0カンカンじゃないとき(アバラ)
            If (GirInfoForRebar(Nrebar).hanchi = 0 And Chk_RebarAba = True) Or (GirInfoForRebar(Nrebar).hanchi = 1 And Chk_RebarH_A = True) Then
                ' Without ConvSumupFlag, every hoop entry 1..HoopNum of a block becomes its own
                ' rebar, and no layout is set on any of them.
                Pblk_num = Detail3DArrayNew_Gir(d).ObiAbaraBlockN
                For i = 1 To Pblk_num

                    If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopNum = 0 Or Detail3DArrayNew_Gir(d).ObiAbara(i).Hoop = "" Then
                        Continue For
                    End If
                    Cno = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopNum
                    haba = Detail3DArrayNew_Gir(d).ObiAbara(i).Hoop
                    Cno_memb = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopMark
                    RebarMateName = GetRebarName(Detail3DArrayNew_Gir(d).ObiAbara(i).Mate)
                    ''Bartype
                    revitType = Nothing
                    revitType = FindOrCreateBarType(MyDocument, haba, Cno_memb, 0, RebarMateName, 0)
                    If revitType Is Nothing Then
                        Convertlog.Log.wm("rebartype not found. " & Cno_memb & NoSpc(haba))

                        Return RtnVal
                    End If
                    Dim sikiRD As Double
                    Dim sikiRU As Double
                    Dim sikiRDz As Double
                    Dim sikiR1U As Double
                    Dim sikiR1D As Double
                    Dim sikiR1Dz As Double
                    Dim st_l As Integer = 0
                    Dim ed_l As Integer = 0

                    ' st_l and ed_l are the first and last entries within 1..Cno that have points.
                    ' They anchor the axis used to correct four-point hoops.
                    For Hno = 1 To Cno
                        If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(Hno).PointNum > 0 Then
                            st_l = Hno

                            Exit For
                        End If
                    Next
                    For Hno = Cno To 1 Step -1
                        If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(Hno).PointNum > 0 Then
                            ed_l = Hno

                            Exit For
                        End If
                    Next
                    ' sikiRD, sikiRU and sikiRDz are the X, Y and Z of the midpoint of points 1
                    ' and 2 of the first hoop. sikiR1U, sikiR1D and sikiR1Dz are the same midpoint
                    ' for the last hoop. When no entry has points, the fallback pair runs from
                    ' (0,0,0) to (100,0,0).
                    If st_l > 0 And ed_l > 0 Then
                        sikiRD = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(st_l).XYZ(1).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(st_l).XYZ(2).X) / 2
                        sikiRU = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(st_l).XYZ(1).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(st_l).XYZ(2).Y) / 2
                        sikiRDz = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(st_l).XYZ(1).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(st_l).XYZ(2).Z) / 2

                        sikiR1U = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ed_l).XYZ(1).X + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ed_l).XYZ(2).X) / 2
                        sikiR1D = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ed_l).XYZ(1).Y + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ed_l).XYZ(2).Y) / 2
                        sikiR1Dz = (Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ed_l).XYZ(1).Z + Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ed_l).XYZ(2).Z) / 2
                    Else
                        sikiRD = 0.0#
                        sikiRU = 0.0#
                        sikiRDz = 0.0#
                        sikiR1U = 100.0#
                        sikiR1D = 0.0#
                        sikiR1Dz = 0.0#
                    End If


                    ' firstPos repeats the st_l search over 1..Cno, so it names the same first
                    ' entry that has points.
                    Dim firstPos As Short = 0
                    For cyy = 1 To Cno
                        If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(cyy).PointNum <> 0 Then
                            firstPos = cyy
                            Exit For
                        End If

                    Next
                    ' AxisRotate receives point 1 of the first hoop, both axis points and 270, and
                    ' returns RotX..RotZ. If the returned Z is above sikiRDz it is called again
                    ' with 90, so the kept result is never higher than the axis start. When
                    ' firstPos is 0, RotX..RotZ keep their earlier values.
                    If firstPos > 0 Then
                        AxisRotate(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(firstPos).XYZ(1).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(firstPos).XYZ(1).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(firstPos).XYZ(1).Z, sikiRD, sikiRU, sikiRDz, sikiR1U, sikiR1D, sikiR1Dz, 270.0#, RotX, RotY, RotZ)
                        If RotZ > sikiRDz Then
                            AxisRotate(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(firstPos).XYZ(1).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(firstPos).XYZ(1).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(firstPos).XYZ(1).Z, sikiRD, sikiRU, sikiRDz, sikiR1U, sikiR1D, sikiR1Dz, 90.0#, RotX, RotY, RotZ)
                        End If
                    End If
                    ' Each hoop entry gets its own rebar. Entries without points build no
                    ' segments, c stays 0, and they are skipped without logging.
                    For ix = 1 To Cno

                        GuageLbl2.Text = "Making Rebar..." & ix.ToString & "/" & Cno.ToString
                        GuageLbl2.Refresh()
                        Application.DoEvents()

                        friter = New List(Of Curve)
                        normorie = RebarHookOrientation.Left
                        Endornorie = RebarHookOrientation.Left
                        rvx = GirInfoForRebar(Nrebar).Pos2.X - GirInfoForRebar(Nrebar).Pos1.X
                        rvy = GirInfoForRebar(Nrebar).Pos2.Y - GirInfoForRebar(Nrebar).Pos1.Y
                        rvz = GirInfoForRebar(Nrebar).Pos2.Z - GirInfoForRebar(Nrebar).Pos1.Z
                        ReferencePoint = New XYZ(rvx, rvy, rvz)
                        FamilySymName = App.Resources.EncodedStringTable.DecodeText197()
                        hookdia = 6.0#
                        rHtype = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                        If rHtype Is Nothing Then
                            Convertlog.Log.wm("First Hook Type not found.")
                            Return RtnVal
                        End If

                        rHtype2 = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                        If rHtype2 Is Nothing Then
                            Convertlog.Log.wm("First Hook Type not found.")
                            Return RtnVal
                        End If
                        friter.Clear()

                        c = 0
                        Dim Flag_Parallel As Boolean = False
                        ' For four-point hoops, Flag_Parallel is set when edge 1-2 is
                        ' perpendicular to edge 2-3 (tolerance 0.0001) and to edge 1-4 (tolerance
                        ' 0.001). Any exception during the vector work leaves it False.
                        If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).PointNum = 4 Then
                            Dim cc As Integer
                            Try
                                Dim V1 As New XYZ(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).X - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).X,
                                       Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Y - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).Y,
                                       Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Z - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).Z)
                                Dim V2 As New XYZ(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).X - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).X,
                                       Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).Y - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Y,
                                       Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).Z - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Z)
                                Dim V3 As New XYZ(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(4).X - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).X,
                                       Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(4).Y - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).Y,
                                       Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(4).Z - Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).Z)

                                V1 = V1.Normalize()
                                V2 = V2.Normalize()
                                V3 = V3.Normalize()

                                If Math.Abs(V1.DotProduct(V2)) < 0.0001 AndAlso Math.Abs(V1.DotProduct(V3)) < 0.001 Then
                                    Flag_Parallel = True
                                End If

                            Catch ex As Exception
                                cc = 2

                            End Try

                        End If
                        ' When those right angles are missing and the block spans more than one
                        ' entry, the hoop is reshaped. Iryou is the length of edge 2-3. CalcMove3D
                        ' is given point 1, then point 2, with the axis start, RotX..RotZ and
                        ' Iryou, and point 4, then point 3, as its final arguments, so points 4
                        ' and 3 are the targets of the move.
                        If Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).PointNum = 4 And st_l <> ed_l Then
                            If Flag_Parallel = False Then
                                Iryou = PointPointDist3D(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Z,
                                        Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).Z)
                                CalcMove3D(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(1).Z, sikiRD, sikiRU, sikiRDz, RotX, RotY, RotZ, Iryou, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(4).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(4).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(4).Z)
                                CalcMove3D(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(2).Z, sikiRD, sikiRU, sikiRDz, RotX, RotY, RotZ, Iryou, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).X, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).Y, Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(3).Z)
                            End If
                        End If



                        ' The closed loop is built the same way as in the sumup path, last point
                        ' back to point 1, with c reset to 0 if any Line.CreateBound call fails.
                        For hc = 1 To Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).PointNum
                            c = 1

                            Dim STARTX As New XYZ(0, 0, 0)
                            Dim ENDX As New XYZ(0, 0, 0)
                            If hc = Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).PointNum Then
                                debug = 1
                            Else
                                debug = hc + 1
                            End If
                            GirAbaraStx = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(hc).X) + RevitOriginX
                            GirAbaraSty = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(hc).Y) + RevitOriginY
                            GirAbaraStz = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(hc).Z) + RevitOriginZ
                            GirAbaraEnx = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(debug).X) + RevitOriginX
                            GirAbaraEny = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(debug).Y) + RevitOriginY
                            GirAbaraEnz = mm2inch(Detail3DArrayNew_Gir(d).ObiAbara(i).HoopData(ix).XYZ(debug).Z) + RevitOriginZ
                            STARTX = New XYZ(GirAbaraStx, GirAbaraSty, GirAbaraStz)
                            ENDX = New XYZ(GirAbaraEnx, GirAbaraEny, GirAbaraEnz)

                            Try
                                Dim ln = Line.CreateBound(STARTX, ENDX)
                                friter.Add(ln)
                            Catch
                                c = 0
                                Exit For
                            End Try
                        Next
                        ' Here a thrown creation error is only logged and the loop moves on to the
                        ' next hoop. Only a Nothing result from CreateRebarFromCurves returns
                        ' False.
                        If c > 0 Then
                            Dim iRebar As Rebar
                            Try 'rebar cableの線が無事作成できた
                                iRebar = CreateRebarFromCurves(revitType, rebarHost, rHtype, rHtype2, ReferencePoint, friter, normorie, Endornorie, RebarStyle.StirrupTie)

                                If iRebar Is Nothing Then
                                    Convertlog.Log.wm("rebar hoop failed.")
                                    Return RtnVal
                                End If
                                Convertlog.Log.wm("rebar hoop created. " & iRebar.Name)
                                ' When IsBusy is set, the same curves are also drawn as model
                                ' lines through CreateModelLines.
                                If IsBusy = True Then
                                    CreateModelLines(friter, MyDocument)
                                End If
                            Catch ex As Exception
                                Convertlog.Log.wm("rebar hoop failed.")
                                Convertlog.Log.wm(BuildCurveListLabel(friter, MyDocument, stamepocd, rebarHost.Id.ToString))
                            End Try
                        End If
                    Next
                Next

                ' Panel blocks without ConvSumupFlag: each entry 1..HoopNum becomes a single rebar
                ' with Left hooks and no layout. Pit is not read.
                Hblk_num = Detail3DArrayNew_Gir(d).PanelBlockN
                For i = 1 To Hblk_num
                    Cno = Detail3DArrayNew_Gir(d).Panel(i).HoopNum

                    haba = Detail3DArrayNew_Gir(d).Panel(i).Hoop
                    Cno_memb = Detail3DArrayNew_Gir(d).Panel(i).HoopMark
                    RebarMateName = ""

                    If haba > 0 And Cno_memb <> "" Then

                        revitType = Nothing
                        revitType = FindOrCreateBarType(MyDocument, haba, Cno_memb, 0, RebarMateName, 0)
                        If revitType Is Nothing Then
                            Convertlog.Log.wm("rebartype not found. " & Cno_memb & NoSpc(haba))
                            Return RtnVal
                        End If


                        For Hno = 1 To Cno
                            friter = New List(Of Curve)

                            normorie = RebarHookOrientation.Left
                            Endornorie = RebarHookOrientation.Left
                            rvx = GirInfoForRebar(Nrebar).Pos2.X - GirInfoForRebar(Nrebar).Pos1.X
                            rvy = GirInfoForRebar(Nrebar).Pos2.Y - GirInfoForRebar(Nrebar).Pos1.Y
                            rvz = GirInfoForRebar(Nrebar).Pos2.Z - GirInfoForRebar(Nrebar).Pos1.Z
                            ReferencePoint = New XYZ(rvx, rvy, rvz)
                            FamilySymName = App.Resources.EncodedStringTable.DecodeText197()
                            hookdia = 6.0#
                            rHtype = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                            If rHtype Is Nothing Then
                                Convertlog.Log.wm("First Hook Type not found.")
                                Return RtnVal
                            End If

                            rHtype2 = FindOrCreateHookType(MyDocument, FamilySymName, haba, hookdia, 1)
                            If rHtype2 Is Nothing Then
                                Convertlog.Log.wm("First Hook Type not found.")
                                Return RtnVal
                            End If
                            ' ccc turns False when a segment fails. CreateRebarFromCurves is then
                            ' skipped and iRebar stays Nothing, so the Nothing check returns
                            ' False. A bad panel hoop therefore ends the method, while a bad
                            ' ObiAbara hoop above is only skipped.
                            Dim ccc As Boolean = True
                            friter.Clear()
                            For rhoopn = 1 To Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).PointNum

                                Dim STARTX As New XYZ(0, 0, 0)
                                Dim ENDX As New XYZ(0, 0, 0)
                                If rhoopn = Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).PointNum Then
                                    debug = 1
                                Else
                                    debug = rhoopn + 1
                                End If
                                GirAbaraStx = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).XYZ(rhoopn).X) + RevitOriginX
                                GirAbaraSty = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).XYZ(rhoopn).Y) + RevitOriginY
                                GirAbaraStz = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).XYZ(rhoopn).Z) + RevitOriginZ
                                GirAbaraEnx = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).XYZ(debug).X) + RevitOriginX
                                GirAbaraEny = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).XYZ(debug).Y) + RevitOriginY
                                GirAbaraEnz = mm2inch(Detail3DArrayNew_Gir(d).Panel(i).HoopData(Hno).XYZ(debug).Z) + RevitOriginZ
                                STARTX = New XYZ(GirAbaraStx, GirAbaraSty, GirAbaraStz)
                                ENDX = New XYZ(GirAbaraEnx, GirAbaraEny, GirAbaraEnz)

                                Try
                                    Dim ln = Line.CreateBound(STARTX, ENDX)
                                    friter.Add(ln)
                                Catch
                                    ccc = False
                                    Exit For

                                End Try

                            Next
                            Dim iRebar As Rebar

                            iRebar = Nothing
                            If ccc = True Then
                                Try
                                    iRebar = CreateRebarFromCurves(revitType, rebarHost, rHtype, rHtype2, ReferencePoint, friter, normorie, Endornorie, RebarStyle.StirrupTie)
                                Catch ex As Exception
                                    Convertlog.Log.wm("rebar hoop failed.")
                                    Convertlog.Log.wm(BuildCurveListLabel(friter, MyDocument, stamepocd, rebarHost.Id.ToString))
                                    Return RtnVal
                                End Try
                            End If
                            If iRebar Is Nothing Then
                                Convertlog.Log.wm("rebar hoop failed.")
                                Return RtnVal
                            End If
                            Convertlog.Log.wm("rebar hoop created. " & iRebar.Name)
                        Next
                    End If
                Next

            End If

        End If
        ' Reached only when no early Return fired, including the case where the hanchi and
        ' checkbox test created nothing.
        RtnVal = True
        Return RtnVal
    End Function



End Class
