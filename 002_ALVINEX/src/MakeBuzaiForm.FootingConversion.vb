' Converts one polygon record (index n) into a Revit footing instance, with optional piles and an
' optional group of the two. ConvertBuzai resolves the record's HaiRec and StaRec into grid and
' storey indices. It loads the matching FFH, FFF and FFS entries into shared SIRCADdata fields,
' then resolves the family symbols and creates piles through CreateBuzaiElements. Last it calls
' PlaceFoundation, which reads those same shared fields for the point, rotation, offset and
' material. The shared fields must therefore be set before either step runs. A progress label is
' shown around each slow step, with DoEvents so the form can repaint.
Imports System.Math

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the record is done or deliberately skipped, and False when a symbol cannot
    ''' be resolved or the footing cannot be placed. When x is True, records outside the convert
    ''' area are skipped, and each converted footing also gets an entry in KisInfoForRebar.
    ''' </summary>
    Private Function ConvertBuzai(ByRef n As Integer, ByVal x As Boolean) As Boolean

        Dim h As UIApplication = RevitData.RevitCommandData.Application
        Dim d As Document = h.ActiveUIDocument.Document

        Dim IndHX As Integer
        Dim IndStaX As Integer
        Dim iHai As Integer
        Dim iSta As Integer
        Dim iFL As Integer

        ' Both indices come from record n. IndHX is also the key that groups the pile records that
        ' follow this record.
        IndHX = SIRCADdata.PolygonArrayNew(n).HaiRec
        IndStaX = SIRCADdata.PolygonArrayNew(n).StaRec

        ' iHai, iSta and iFL are assigned only by this call. They index the FF tables, the
        ' convert-area check, the link-list key and the rebar entry.
        ScadTool.AIndToriz(IndHX, iHai, iSta, iFL)
        ' 配置するSIRCAD部材のデータ
        SIRCADdata.FFH = SIRCADdata.FFhai(iHai, iSta, iFL)
        ' FFF is picked by the same three indices as FFH. FFS is picked directly by the StaRec
        ' index.
        SIRCADdata.FFF = SIRCADdata.FFfks(iHai, iSta, iFL)
        SIRCADdata.FFS = SIRCADdata.FFsta(IndStaX)

        Dim ic As ICollection(Of ElementId)
        Dim KisoParam As FFF_TypeParam
        Dim KisoSymbol As FamilySymbol
        Dim bk3 As Boolean
        Dim PileSymbol As FamilySymbol
        Dim m As ElementSet
        Dim KisoInstance As FamilyInstance

        If x = True Then

            Dim validpile As Boolean = False
            ' A record outside the convert area returns True, so the caller does not count it as a
            ' failure.
            If ScadTool.CheckConvertArea(iHai, iSta, iFL, SIRCADdata.ConvAllSkeleton, DiffIndex.Column) = True Then
                validpile = True
            End If ' If ScadTool.CheckConvertArea( = True 

            If validpile = False Then
                Return True
            End If

            ' The counter is incremented before the array is checked. When it is full, the array
            ' grows with ten slots of headroom, so a call does not reallocate every time. For
            ' example, UBound 5 and a new count of 6 gives ReDim to 16. The footing id is written
            ' into this same slot once placement succeeds.
            SIRCADdata.KisInfoForRebarN += 1
            If UBound(SIRCADdata.KisInfoForRebar) < SIRCADdata.KisInfoForRebarN Then
                ReDim Preserve SIRCADdata.KisInfoForRebar(SIRCADdata.KisInfoForRebarN + 10)
            End If

            SIRCADdata.KisInfoForRebar(SIRCADdata.KisInfoForRebarN).STX = iHai
            SIRCADdata.KisInfoForRebar(SIRCADdata.KisInfoForRebarN).STY = iSta
            SIRCADdata.KisInfoForRebar(SIRCADdata.KisInfoForRebarN).STZ = iFL

        End If ' If x = True 

        ic = Nothing
        ' BuzaiFlag is set before ResolveBuzaiSymbol runs.
        RevitData.BuzaiFlag = EncodedStringTable.DecodeBuzaiFlag()
        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = EncodedStringTable.DecodeGaugeText1()
        GuageLbl2.Refresh()
        KisoParam = Nothing
        ' 画面のフリーズ発生即時解除
        System.Windows.Forms.Application.DoEvents()
        ' 基礎のシンボル
        KisoSymbol = ResolveBuzaiSymbol(d, n, iFL, KisoParam)

        ' Saves MappingReady as it stands after the footing symbol is resolved. It is restored
        ' just before PlaceFoundation, so any change made while loading pile symbols or creating
        ' piles is undone for the footing.
        bk3 = Commons.MappingReady

        ' With no footing symbol, nothing is created, not even piles.
        If KisoSymbol Is Nothing Then
            ' 『失敗』を返す
            Return False
        End If

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        m = Nothing

#Region " 杭の作製 "
        ' 杭
        If ConvertSIRCADSettingData.KuiFlag = False Then

        Else ' If KuiFlag = False 
            ' Slot 0 is a placeholder, and pile record indices start at slot 1. That is why a
            ' non-zero UBound means at least one pile was found.
            Dim sirPile(0) As Integer
            ' An FFS type of 0 leaves sirPile empty, so no pile symbol is loaded.
            If SIRCADdata.FFS.Type = 0 Then

            Else ' If FFS.Type = 0 
                Dim pilei As Integer = 0
                Dim KuiParam As Kui_TypeParam
                ' Scans the records after n. The first record with a different HaiRec ends the
                ' scan. Records with the same HaiRec but another LineID are passed over without
                ' ending it. Example: n = 10, with records 11 and 12 sharing HaiRec and LineID
                ' 2005, and record 13 differing, gives sirPile = {0, 11, 12}.
                For pilei = n + 1 To SIRCADdata.Polygon3DArrayNewNum
                    If IndHX = SIRCADdata.PolygonArrayNew(pilei).HaiRec Then
                        If SIRCADdata.PolygonArrayNew(pilei).LineID = 2005 Then
                            ' The array grows by one slot for each hit.
                            ReDim Preserve sirPile(UBound(sirPile) + 1)
                            sirPile(UBound(sirPile)) = pilei
                        End If
                    Else
                        Exit For
                    End If

                Next pilei

                If UBound(sirPile) <> 0 Then
                    GuageLbl2.Text = ""
                    GuageLbl2.Visible = True
                    GuageLbl2.Text = EncodedStringTable.DecodeGaugeText2()
                    GuageLbl2.Refresh()
                    KuiParam = Nothing
                    ' 画面のフリーズ発生即時解除
                    System.Windows.Forms.Application.DoEvents()
                    ' A missing pile symbol fails the whole record before the footing is placed.
                    PileSymbol = LoadFamilySymbol(d, n, iFL, KuiParam)
                    If PileSymbol Is Nothing Then
                        Return False
                    End If

                    GuageLbl2.Visible = False
                    GuageLbl2.Text = ""
                    GuageLbl2.Refresh()

                    ' In Difference mode, when ShouldProcessChecks is False, piles are not
                    ' created. The same test further down then ends the method with True before
                    ' the footing is placed.
                    If Not (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference AndAlso Not ShouldProcessChecks()) Then
                        GuageLbl2.Text = ""
                        GuageLbl2.Visible = True
                        GuageLbl2.Text = EncodedStringTable.DecodeGaugeText3()
                        GuageLbl2.Refresh()
                        System.Windows.Forms.Application.DoEvents()

                        ' m keeps the created pile elements so their ids can be grouped with the
                        ' footing later.
                        m = CreateBuzaiElements(h, d, PileSymbol, sirPile, n, iHai, iSta, iFL, x, KuiParam)
                    End If
                End If ' If UBound(sirPile) <> 0 
            End If ' If FFS.Type = 0 
        End If ' If KuiFlag = False 

#End Region ' 杭の作製

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference AndAlso Not ShouldProcessChecks() Then
            Return True
        End If

        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = EncodedStringTable.DecodeGaugeText4()
        GuageLbl2.Refresh()
        System.Windows.Forms.Application.DoEvents()

        ' Puts back the MappingReady value saved after the footing symbol was resolved.
        Commons.MappingReady = bk3
        ' 基礎の配置
        KisoInstance = PlaceFoundation(h, d, KisoSymbol, n, iFL, x, KisoParam)
        ' Every Nothing from PlaceFoundation is reported here as a failure. That includes its
        ' Difference-mode early exits.
        If KisoInstance Is Nothing Then
            Return False
        End If

        ' The key is formatted from the same three indices as the rebar entry. When an element is
        ' registered under it, its geometry is joined with the new footing.
        If RevitData.FoundationLinkList.ContainsKey(String.Format(EncodedStringTable.DecodeFoundationLinkKey(), iHai, iSta, iFL)) Then
            JoinGeometryUtils.JoinGeometry(d, RevitData.FoundationLinkList(String.Format(EncodedStringTable.DecodeFoundationLinkKey(), iHai, iSta, iFL)), KisoInstance)
        End If

        If x = True Then
            ' This fills the slot reserved by the earlier counter increment, which also happened
            ' only when x is True.
            SIRCADdata.KisInfoForRebar(SIRCADdata.KisInfoForRebarN).Eid = KisoInstance.Id
        End If

        ' ic is cleared once, and each pass adds one id, so after the loop ic holds the ids of
        ' all elements in m. When m is empty or Nothing, ic stays Nothing and no group is made.
        If m IsNot Nothing AndAlso m.Size > 0 Then
            Dim Tmp As IEnumerator = m.GetEnumerator()
            ' GetValidTypes is used only to obtain a mutable ICollection(Of ElementId). Its
            ' contents are cleared at once.
            ic = KisoInstance.GetValidTypes
            ic.Clear()
            Do While Tmp.MoveNext()
                Dim Tmp2 As Element = DirectCast(Tmp.Current, Element)
                ic.Add(Tmp2.Id)
            Loop
        End If ' If m IsNot Nothing AndAlso m.Size > 0 

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        ' 杭・基礎のグループ化
        If ConvertSIRCADSettingData.KuiKisoGroupFlag And ic IsNot Nothing Then
            ' The footing id is added after the pile ids, so the group holds the piles and the
            ' footing together.
            ic.Add(KisoInstance.Id)

            ' A Nothing result is logged, not treated as a failure. The method still returns True.
            Dim kisogrp As Group = d.Create.NewGroup(ic)
            If kisogrp Is Nothing Then
                Convertlog.Log.Wm(EncodedStringTable.DecodeGroupFailedMessage())
            Else ' If kisogrp Is Nothing 
                Convertlog.Log.Wm(EncodedStringTable.DecodeGroupSucceededMessage())
            End If ' If kisogrp Is Nothing 
        End If ' If KuiKisoGroupFlag And ic IsNot Nothing 

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        ' 成功
        Return True
    End Function

    ''' <summary>
    ''' Works out a placement point in mm and a rotation in degrees from the vertices of the
    ''' record's first solid, chosen by FFS.Type. It then resolves the level and concrete material,
    ''' and in Difference mode reuses, retypes or deletes an existing footing. It creates the
    ''' instance if needed, rotates it and sets its parameters. The iSta argument receives the iFL
    ''' value from ConvertBuzai, and it indexes Zpos, Tnam.Z and the filter checks.
    ''' </summary>
    Private Function PlaceFoundation(ByVal h As UIApplication,
                              ByVal d As Document,
                              ByVal i As FamilySymbol,
                              ByVal n As Integer, ByVal iSta As Integer, ByVal x As Boolean, ByVal m As FFF_TypeParam) As FamilyInstance
        ' pointFilter carries Origin and Level. It is the predicate target for the List.Find calls
        ' that pick the concrete grade and the existing footing candidate.
        Dim pointFilter As New LevelPointFilter(Nothing)
        Dim CrossBeam As Boolean = False
        Dim dBEHaba As Double = 0.0
        Dim dBEHuka As Double = 0.0
        Dim dBEHeighti As Double = 0.0
        Dim dBEAngle As Double = 0.0    ' ファンクション配置回転角度

        Dim sn As Integer
        Dim nn As Integer
        Dim x1(), y1(), z1() As Double
        ' The vertex arrays are 1-based and index 0 is unused. Type 11 reads 3 vertices, types 12,
        ' 21 and 32 read 5, types 31, 33, 41, 71 and 101 read 6, and any other type reads 4.
        Select Case SIRCADdata.FFS.Type
            Case 11
                nn = 3
                ReDim x1(nn)
                ReDim y1(nn)
                ReDim z1(nn)

                For sn = 1 To nn
                    x1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).X
                    y1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).Y
                    z1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).z
                Next ' For sn = 1 To nn
                ' For type 11 the third vertex itself is the insertion point, and the angle runs
                ' from vertex 3 toward vertex 2.
                dBEHaba = x1(3)
                dBEHuka = y1(3)
                dBEHeighti = z1(3)
                dBEAngle = CalcFigure.PointPointDegree360(x1(3), y1(3), x1(2), y1(2))

            Case 31, 33
                nn = 6
                ReDim x1(nn)
                ReDim y1(nn)
                ReDim z1(nn)

                For sn = 1 To nn
                    x1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).X
                    y1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).Y
                    z1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).z
                Next ' For sn = 1 To nn
                ' The centre is the mean of vertices 1, 3, 4 and 6, leaving out 2 and 5. For
                ' example, x values 0, 1000, 1000 and 0 give 500.
                dBEHaba = (x1(1) + x1(3) + x1(4) + x1(6)) / 4
                dBEHuka = (y1(1) + y1(3) + y1(4) + y1(6)) / 4
                dBEHeighti = (z1(1) + z1(3) + z1(4) + z1(6)) / 4
                dBEAngle = CalcFigure.PointPointDegree360(x1(1), y1(1), x1(6), y1(6))

            Case 12, 21, 32
                nn = 5
                ReDim x1(nn)
                ReDim y1(nn)
                ReDim z1(nn)

                For sn = 1 To nn
                    x1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).X
                    y1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).Y
                    z1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).z
                Next ' For sn = 1 To nn

                Dim CX1 As Double = 0
                Dim CY1 As Double = 0
                ' The crossing point gets no height of its own, so the mean height of vertices 3
                ' and 4 stands in for it.
                Dim CZ1 As Double = (z1(3) + z1(4)) / 2
                If CalcFigure.CalcCross(x1(2), y1(2), x1(3), y1(3), x1(5), y1(5), x1(4), y1(4), CX1, CY1) = -1 Then
                    ' 交点なし
                    If SIRCADdata.FFS.Type = 12 Then
                        Convertlog.Log.Wm(EncodedStringTable.DecodeSkipMessage12())
                    ElseIf SIRCADdata.FFS.Type = 21 Then
                        Convertlog.Log.Wm(EncodedStringTable.DecodeSkipMessage21())
                    Else ' If FFS.Type = 12 Then 
                        Convertlog.Log.Wm(EncodedStringTable.DecodeSkipMessageOther())
                    End If ' If FFS.Type = 12 Then 
                    Return Nothing
                End If ' If CalcFigure.CalcCross(...) = -1 

                ' The crossing point serves as the fourth corner. The centre is the mean of
                ' vertices 1, 2 and 5 and that point.
                dBEHaba = (x1(1) + x1(2) + x1(5) + CX1) / 4
                dBEHuka = (y1(1) + y1(2) + y1(5) + CY1) / 4
                dBEHeighti = (z1(1) + z1(2) + z1(5) + CZ1) / 4
                dBEAngle = CalcFigure.PointPointDegree360(x1(1), y1(1), x1(5), y1(5))

            Case 41
                ' The X direction averages vertices 1, 3, 4 and 6, and the Y direction averages 1,
                ' 2, 4 and 5. Both take the angle from vertex 1 to vertex 6. If DXY matches
                ' neither, no vertices are read, so the point is only the origin offset and the
                ' angle stays 0.
                Select Case SIRCADdata.FFS.DXY
                    Case EncodedStringTable.DecodeDirectionX()
                        nn = 6
                        ReDim x1(nn)
                        ReDim y1(nn)
                        ReDim z1(nn)

                        For sn = 1 To nn
                            x1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).X
                            y1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).Y
                            z1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).z
                        Next ' For sn = 1 To nn
                        dBEHaba = (x1(1) + x1(3) + x1(4) + x1(6)) / 4
                        dBEHuka = (y1(1) + y1(3) + y1(4) + y1(6)) / 4
                        dBEHeighti = (z1(1) + z1(3) + z1(4) + z1(6)) / 4
                        dBEAngle = CalcFigure.PointPointDegree360(x1(1), y1(1), x1(6), y1(6))

                    Case EncodedStringTable.DecodeDirectionY()
                        nn = 6
                        ReDim x1(nn)
                        ReDim y1(nn)
                        ReDim z1(nn)

                        For sn = 1 To nn
                            x1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).X
                            y1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).Y
                            z1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).z
                        Next ' For sn = 1 To nn
                        dBEHaba = (x1(1) + x1(2) + x1(4) + x1(5)) / 4
                        dBEHuka = (y1(1) + y1(2) + y1(4) + y1(5)) / 4
                        dBEHeighti = (z1(1) + z1(2) + z1(4) + z1(5)) / 4
                        dBEAngle = CalcFigure.PointPointDegree360(x1(1), y1(1), x1(6), y1(6))
                End Select
            Case 71, 101
                nn = 6
                ReDim x1(nn)
                ReDim y1(nn)
                ReDim z1(nn)

                For sn = 1 To nn
                    x1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).X
                    y1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).Y
                    z1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).z
                Next ' For sn = 1 To nn
                ' The centre is the mean of vertices 2, 3, 5 and 6. The angle follows edge 2-3,
                ' less 90 degrees when DXY is not the X direction.
                dBEHaba = (x1(2) + x1(3) + x1(6) + x1(5)) / 4
                dBEHuka = (y1(2) + y1(3) + y1(6) + y1(5)) / 4
                dBEHeighti = (z1(2) + z1(3) + z1(6) + z1(5)) / 4
                If SIRCADdata.FFS.DXY = EncodedStringTable.DecodeDirectionX() Then
                    dBEAngle = CalcFigure.PointPointDegree360(x1(2), y1(2), x1(3), y1(3))
                Else ' If FFS.DXY = DirectionX 
                    dBEAngle = CalcFigure.PointPointDegree360(x1(2), y1(2), x1(3), y1(3)) - 90
                End If ' If FFS.DXY = DirectionX 

            Case Else
                ' 標準の場合
                nn = 4
                ReDim x1(nn)
                ReDim y1(nn)
                ReDim z1(nn)

                For sn = 1 To nn
                    x1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).X
                    y1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).Y
                    z1(sn) = SIRCADdata.PolygonArrayNew(n).SolidN(1).XYZ(sn).z
                Next ' For sn = 1 To nn

                ' Example: corners (0,0), (2000,0), (2000,1000) and (0,1000) give the centre
                ' (1000,500).
                dBEHaba = (x1(1) + x1(2) + x1(3) + x1(4)) / 4
                dBEHuka = (y1(1) + y1(2) + y1(3) + y1(4)) / 4
                dBEHeighti = (z1(1) + z1(2) + z1(3) + z1(4)) / 4

                dBEAngle = CalcFigure.PointPointDegree360(x1(1), y1(1), x1(2), y1(2))
                ' Only this default case can set CrossBeam. It triggers the extra dimension
                ' parameters set after placement.
                If SIRCADdata.FFS.FH1 <> SIRCADdata.FFS.FH2 Then
                    CrossBeam = True
                End If ' If FFS.FH1 <> FFS.FH2 

        End Select ' Select Case FFS.Type
        ' 配置点の設定
        dBEHaba += ConvertTool.inch2mm(RevitData.RevitOriginX)
        ' The origin is converted into mm, so the sums stay in mm until the mm2inch conversion of
        ' Origin.
        dBEHuka += ConvertTool.inch2mm(RevitData.RevitOriginY)
        dBEHeighti += ConvertTool.inch2mm(RevitData.RevitOriginZ)

        ' A KKAI of -1 is resolved from KSOU. The special key gives 0, and other text gives its
        ' numeric value through Val, where non-numeric text gives 0. The result is written into
        ' the shared FFH.
        If SIRCADdata.FFH.KKAI = -1 Then
            If SIRCADdata.FFS.KSOU = EncodedStringTable.DecodeAllStoriesKey() Then
                SIRCADdata.FFH.KKAI = 0
            Else ' If FFS.KSOU = AllStoriesKey 
                SIRCADdata.FFH.KKAI = CInt(Val(SIRCADdata.FFS.KSOU))
            End If ' If FFS.KSOU = AllStoriesKey 
        End If ' If FFH.KKAI = -1
        ' Out-of-range values fall back to 0. For example, with Nspz 5, a KKAI of 7 becomes 0 and
        ' a KKAI of 6 is kept.
        If SIRCADdata.FFH.KKAI < 0 Or SIRCADdata.FFH.KKAI > SIRCADdata.Nspz + 1 Then
            SIRCADdata.FFH.KKAI = 0
        End If ' If FFH.KKAI < 0 Or FFH.KKAI > Nspz + 1 

        Dim SirCount As Integer = iSta

        ' kami is the footing height relative to the grid height of that storey, plus Z1level. For
        ' example, 9500 - 10000 + 0 = -500 mm. It becomes the offset parameter below.
        Dim kami As Double = dBEHeighti - SIRCADdata.BasicGrid.Zpos(SirCount) + SIRCADdata.Z1level

        ' Both level objects are looked up by the same storey name from Tnam.Z.
        Dim Leveli As Element = RevitUtils.GetLevelElement(h, SIRCADdata.Tnam.Z(SirCount))
        Dim neolevel As Level = RevitUtils.GetLevel(h, SIRCADdata.Tnam.Z(SirCount))
        pointFilter.Origin = New XYZ(ConvertTool.mm2inch(dBEHaba), ConvertTool.mm2inch(dBEHuka), ConvertTool.mm2inch(dBEHeighti))

        '起動されていない場合、ファミリを有効にする
        If Not (i.IsActive) Then
            ' Revit requires a family symbol to be active before an instance of it can be created.
            i.Activate()
        End If ' If Not (i.IsActive) 

        ' コンクリート強度の取得
        Dim msrName As String = ""
        ' Level must be 0 before the concrete-grade search, which reads it through pointFilter.
        pointFilter.Level = 0

        ' A kind-one grade in range takes priority over a kind-zero one. Either one gives msrName
        ' as a prefix plus the grade text.
        Dim concGrade As ConcreteGrade = SIRCADdata.ItemList.Find(AddressOf pointFilter.IsKindOneInRange)
        If concGrade IsNot Nothing Then
            msrName = EncodedStringTable.DecodeText439() & concGrade.GetGradeText()
        Else ' If concGrade IsNot Nothing 
            concGrade = SIRCADdata.ItemList.Find(AddressOf pointFilter.IsKindZeroInRange)
            If concGrade IsNot Nothing Then
                msrName = EncodedStringTable.DecodeText439() & concGrade.GetGradeText()
            End If ' If concGrade IsNot Nothing 
        End If ' If concGrade IsNot Nothing 

        ' The fallback uses the first MaterialArray_Conc entry, starting at index 1, whose PolyRec
        ' is this record.
        If msrName = "" Then
            Dim u As Integer
            For u = 1 To UBound(SIRCADdata.MaterialArray_Conc)
                If SIRCADdata.MaterialArray_Conc(u).PolyRec = n Then
                    ' コンクリート強度を取得する
                    msrName = String.Format(EncodedStringTable.DecodeAt17032Len10(), SIRCADdata.MaterialArray_Conc(u).ConcFC)
                    Exit For
                End If ' If MaterialArray_Conc(u).PolyRec = n 
            Next ' For u = 1 To UBound(MaterialArray_Conc)
        End If ' If msrName = "" 


        Dim jj As Integer = -1


        ' jj becomes the first con_Materials entry whose uppercased name contains msrName.
        If msrName <> "" Then

            Dim uu As Integer
            For uu = 0 To UBound(RevitUtils.con_Materials)
                If InStr(StrConv(RevitUtils.con_Materials(uu).MaterialName, VbStrConv.Uppercase), msrName) > 0 Then
                    jj = uu
                    Exit For
                End If ' If InStr(StrConv(con_Materials(uu).MaterialName, VbStrConv.Uppercase), msrName) > 0 
            Next ' For uu = 0 To UBound(con_Materials)
        End If ' If msrName <> "" 

        ' If nothing matches, the entry with the default concrete name is used. If that is missing
        ' too, jj stays -1 and is passed on as it is.
        If jj = -1 Then
            Dim uu As Integer
            For uu = 0 To UBound(RevitUtils.con_Materials)
                If RevitUtils.con_Materials(uu).MaterialName = EncodedStringTable.DecodeDefaultConcreteName() Then
                    jj = uu
                    Exit For
                End If ' If con_Materials(uu).MaterialName = DefaultConcreteName 
            Next ' For uu = 0 To UBound(con_Materials)
        End If ' If jj = -1 

        Dim neokiso As FamilyInstance = Nothing

        ' fcd stays True for a newly created instance. It becomes False once an existing footing
        ' is reused, and then the offset and concrete are rewritten only when their ConvertFlags
        ' are set.
        Dim fcd As Boolean = True
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then

            Dim diffState As New DifferenceState(Nothing)
            Dim fcindex As DiffIndex = DiffIndex.Foundation

            ' Picks an existing non-pile footing candidate near the new origin.
            diffState.Segment = BraceCandidates(fcindex).Find(AddressOf pointFilter.IsNearOriginNonPile)

            Dim neiki As FamilyInstance = If(diffState.Segment Is Nothing, Nothing, TryCast(diffState.Segment.Instance, FamilyInstance))
            ' The filter check uses the existing instance's type name when one was found, and the
            ' new symbol's name otherwise.
            Dim tname As String = If(neiki IsNot Nothing, neiki.Symbol.Name.ToUpper, i.Name)

            ' A filtered type returns the existing instance untouched. That instance may be
            ' Nothing.
            If IsInFilterList(fcindex, tname.ToUpper, iSta) = True Then
                Return neiki
            End If ' If IsInFilterList(fcindex, tname.ToUpper, iSta) = True Then

            If diffState.Segment IsNot Nothing Then
                ' The matched candidate is removed so that no later footing can claim it again.
                BraceCandidates(fcindex).RemoveAll(AddressOf diffState.IsSameInstance)

                If IsInSelectedOrigin(iSta, fcindex) = False Then Return Nothing

                ' A candidate within MatchTolerance is kept and retyped if needed. One farther
                ' away is deleted and a new instance is created.
                If diffState.Segment.Point1.DistanceTo(pointFilter.Origin) <= MatchTolerance Then

                    ' 既存のファミリインスタンスとマッチするベクターの時
                    If neiki.Symbol.Id <> i.Id Then
                        neiki.ChangeTypeId(i.Id)
                    End If ' If neiki.Symbol.Id <> i.Id Then

                    neokiso = neiki
                    ' まだ新規のものではない
                    fcd = False

                    ' 回転角度の計算：現行のBasisXを指定された方向まで回したときの角度
                    Dim sub_angle As Double = XYZ.BasisX.AngleOnPlaneTo(neokiso.HandOrientation, XYZ.BasisZ) * 180 / PI
                    ' Only the difference from the current orientation is applied below. For
                    ' example, a target of 90 degrees with 30 already applied leaves 60 degrees to
                    ' rotate.
                    dBEAngle -= sub_angle

                Else ' If diffState.Segment.Point1.DistanceTo(pointFilter.Origin) <= MatchTolerance 
                    d.Delete(neiki.Id)

                End If ' If diffState.Segment.Point1.DistanceTo(pointFilter.Origin) <= MatchTolerance 
            Else ' If diffState.Segment IsNot Nothing 
                If IsInSelectedOrigin(iSta, fcindex) = False Then Return Nothing

                ' With no existing candidate, a new footing is created only when ConvertFlags(7)
                ' is set.
                If ConvertFlags(7) = False Then
                    Return Nothing
                End If ' If ConvertFlags(7) = False 

            End If ' If diffState.Segment IsNot Nothing 
        End If ' If ConvertMode = ConvertModeEnum.Difference Then

        If neokiso Is Nothing Then

            Try
                ' Exceptions from creation are swallowed, and they end in the same log-and-Nothing
                ' path as a Nothing result.
                neokiso = d.Create.NewFamilyInstance(pointFilter.Origin, i, Leveli, neolevel, StructuralType.Footing)
                d.Regenerate()

            Catch ex As Exception
                neokiso = Nothing

            End Try
            If neokiso Is Nothing Then
                Convertlog.Log.Wm(EncodedStringTable.DecodeCreateFailedMessage())
                Return Nothing

            End If ' If neokiso Is Nothing 

            Convertlog.Log.Wm(EncodedStringTable.DecodeCreatedMessage() & i.Name)

            Dim kisoLocation As LocationPoint = DirectCast(neokiso.Location, LocationPoint)
            d.Regenerate()

        End If ' If neokiso Is Nothing 

        If dBEAngle <> 0 Then
            ' Rounds to two decimals with Int, which rounds toward negative infinity. For example,
            ' 45.678 becomes 45.68 and -12.345 becomes -12.34. A tiny angle such as -0.004 rounds
            ' to 0, which is why the zero test is repeated before rotating.
            dBEAngle = Int(dBEAngle * 100 + 0.5) / 100
        End If ' If dBEAngle <> 0.0 

        If dBEAngle <> 0 Then

            Try

                Dim ln As LocationPoint = DirectCast(neokiso.Location, LocationPoint)
                Dim startPoint As XYZ = ln.Point
                ' The end point lies one unit straight above the insertion point, giving a
                ' vertical rotation axis.
                Dim endPoint As New XYZ(startPoint.X, startPoint.Y, startPoint.Z + 1)

                Dim l As Line = Line.CreateBound(startPoint, endPoint)

                ' A False result from Rotate returns Nothing. An exception in this block is
                ' ignored, and the instance is kept unrotated.
                If ln.Rotate(l, ConvertTool.Ang2Rad(dBEAngle)) = False Then
                    Convertlog.Log.Wm(EncodedStringTable.DecodeRotateFailedMessage())
                    Return Nothing

                End If ' If ln.Rotate(l, Ang2Rad(dBEAngle)) = False 
            Catch

            End Try

        End If ' If dBEAngle <> 0.0 

        Try

            Dim aa As Parameter = Nothing
            ' The parameter is fetched by a numeric BuiltInParameter id. It is written only when
            ' ConvertFlags(4) is set or the instance is new, and only when it differs from kami by
            ' more than 0.00001 mm.
            aa = neokiso.Parameter(CType(-1001364, BuiltInParameter))
            If aa IsNot Nothing Then
                If ConvertFlags(4) = True OrElse fcd = True Then
                    If Math.Abs(ConvertTool.inch2mm(aa.AsDouble) - kami) > 0.00001 Then

                        If aa.Set(ConvertTool.mm2inch(kami)) = False Then
                            Convertlog.Log.Wm(EncodedStringTable.DecodeOffsetFailedPrefix() & aa.Definition.Name & EncodedStringTable.DecodeOffsetFailedSeparator() & kami)
                        End If ' If aa.Set(mm2inch(kami)) = False 
                    End If ' If Math.Abs(inch2mm(aa.AsDouble) - kami) > 0.00001 
                End If ' If ConvertFlags(4) = True OrElse fcd = True 
            End If ' If aa IsNot Nothing 

            If ConvertFlags(9) = True OrElse fcd = True Then
                ' Applies the concrete material picked by index jj.
                RevitUtils.SetParameter_Conc(neokiso, jj)      'コンクリート強度の変更
            End If ' If ConvertFlags(9) = True OrElse fcd = True 

            If CrossBeam = True Then
                aa = Nothing
                ' The cross-beam dimensions need a second solid and positive CX and CY. Vertices 5
                ' to 8 of that solid are copied into slots 1 to 4.
                If SIRCADdata.PolygonArrayNew(n).SolidNum > 1 And (SIRCADdata.FFS.CX > 0 And SIRCADdata.FFS.CY > 0) Then
                    nn = 4
                    ReDim x1(nn)
                    ReDim y1(nn)
                    ReDim z1(nn)

                    For sn = 5 To 8
                        x1(sn - nn) = SIRCADdata.PolygonArrayNew(n).SolidN(2).XYZ(sn).X
                        y1(sn - nn) = SIRCADdata.PolygonArrayNew(n).SolidN(2).XYZ(sn).Y
                        z1(sn - nn) = SIRCADdata.PolygonArrayNew(n).SolidN(2).XYZ(sn).z
                    Next ' For sn = 5 To 8

                    ' Edge 1-2 and edge 2-3 set the two size parameters.
                    Dim dist As Double = CalcFigure.PointPointDist(x1(1), y1(1), x1(2), y1(2))
                    RevitUtils.SetParameter_Number3(i, neokiso, EncodedStringTable.DecodeAt94Len2(), dist, False, m.OriFamName)

                    dist = CalcFigure.PointPointDist(x1(2), y1(2), x1(3), y1(3))
                    RevitUtils.SetParameter_Number3(i, neokiso, EncodedStringTable.DecodeDepthParameterName(), dist, False, m.OriFamName)

                    ' 基礎上端部、下端部、右、左端部寸法の設定
                    Dim TX As Double = (x1(1) + x1(2)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                    Dim TY As Double = (y1(1) + y1(2)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginY)

                    Dim BX As Double = (x1(4) + x1(3)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                    Dim BY As Double = (y1(4) + y1(3)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginY)

                    dist = Math.Abs(CalcFigure.LinePointDist(TX, TY, BX, BY, dBEHaba, dBEHuka))
                    RevitUtils.SetParameter_Number3(i, neokiso, EncodedStringTable.Decode108_4(), dist, False, m.OriFamName)

                    ' Uses the other pair of opposite edges for the remaining side dimension.
                    TX = (x1(1) + x1(4)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                    TY = (y1(1) + y1(4)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                    BX = (x1(2) + x1(3)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                    BY = (y1(2) + y1(3)) / 2 + ConvertTool.inch2mm(RevitData.RevitOriginY)

                    dist = Math.Abs(CalcFigure.LinePointDist(TX, TY, BX, BY, dBEHaba, dBEHuka))
                    RevitUtils.SetParameter_Number3(i, neokiso, EncodedStringTable.Decode13570_4(), dist, False, m.OriFamName)

                End If
            End If    '   If CrossBeam = True Then

        Catch

        End Try


        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then
            ' SetFffParameters runs only in Normal mode. Exceptions in the block above are
            ' swallowed, so the instance is still returned even if a parameter fails.
            SetFffParameters(i, neokiso, m, CrossBeam, True)
        End If ' If ConvertMode = ConvertModeEnum.Normal Then

        ' ReferenceElevation only ever moves down. It goes to the footing bottom minus 1000 mm;
        ' for example, 9500 - 800 - 1000 = 7700 mm, then converted with mm2inch.
        If ConvertTool.mm2inch(dBEHeighti - SIRCADdata.FFS.FH1 - 1000) < MakeLevelForm.ReferenceElevation Then

            MakeLevelForm.ReferenceElevation = ConvertTool.mm2inch(dBEHeighti - SIRCADdata.FFS.FH1 - 1000)

        End If ' If mm2inch(...) < ReferenceElevation 

        ' 成功
        Return neokiso
    End Function
End Class
