Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports App.Resources

Partial Public Class MakeBuzaiForm

#Region "断面キー"
    '鉄骨 小梁タイプ
    Partial Friend Structure VVV_TypeParam
        ''' <summary>
        ''' Key of the section sizes, matched against Commons.AngleSection.FA and
        ''' Commons.HSection.FA. An angle (L) takes its two legs and thickness (P1 to P3); every
        ''' other shape takes P1 to P4.
        ''' </summary>
        Friend ReadOnly Property FA_ID As String
            Get
                If SectionType = EncodedStringTable.џ() Then Return SectionKey(P1, P2, P3)
                Return SectionKey(P1, P2, P3, P4)
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Joins section sizes in mm, rounded to 0.1, as invariant text, so 75, 40, 5 and 7 give
    ''' "75x40x5x7". Shared by VVV_TypeParam.FA_ID and the FA keys of the steel tables.
    ''' </summary>
    Friend Shared Function SectionKey(ParamArray sizes() As Double) As String
        Return String.Join("x", sizes.Select(Function(s) Math.Round(s, 1).ToString(System.Globalization.CultureInfo.InvariantCulture)))
    End Function
#End Region

#Region "鉄骨柱の段別座標"
    ''' <summary>
    ''' Number of solids that make up one section of the given pattern; 0 for an unknown pattern.
    ''' Same table as ClassifyMemberSection.
    ''' </summary>
    Private Shared Function SolidCountOfPattern(pattern As String) As Integer
        Select Case pattern
            Case EncodedStringTable.DecodeText327() : Return 2
            Case EncodedStringTable.DecodeAt124Len2() : Return 3
            Case EncodedStringTable.DecodeAt94Len2(), EncodedStringTable.Decode10814_4(), EncodedStringTable.Decode10406_4() : Return 4
            Case EncodedStringTable.Decode106_2(), EncodedStringTable.DecodeFiveSolidPattern() : Return 5
            Case EncodedStringTable.DecodeSevenSolidPattern() : Return 7
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Patterns made of an H (its first three solids) with plates added beside it.
    ''' </summary>
    Private Shared Function IsPlatedPattern(pattern As String) As Boolean
        Return pattern = EncodedStringTable.Decode106_2() OrElse pattern = EncodedStringTable.DecodePattern2() OrElse
               pattern = EncodedStringTable.Decode10814_4() OrElse pattern = EncodedStringTable.Decode10406_4()
    End Function

    ''' <summary>
    ''' Solids of one tier of polygon polyIndex: side 1 (upper tier) takes the first solids of the
    ''' polygon, any other side the last ones, as many as the pattern has. An unknown pattern, or
    ''' one with more solids than the polygon, takes them all.
    ''' </summary>
    Private Shared Sub GetTierSolids(polyIndex As Integer, pattern As String, side As Integer, ByRef firstSolid As Integer, ByRef lastSolid As Integer)
        Dim solidNum As Integer = SIRCADdata.PolygonArrayNew(polyIndex).SolidNum
        Dim count As Integer = SolidCountOfPattern(pattern)
        If count <= 0 OrElse count > solidNum Then count = solidNum
        If side = 1 Then
            firstSolid = 1
            lastSolid = count
        Else
            firstSolid = solidNum - count + 1
            lastSolid = solidNum
        End If
    End Sub

    ''' <summary>
    ''' Centre of the lower (points 1 to half) or upper (half+1 to PointNum) face of one solid.
    ''' </summary>
    Private Shared Function SolidFaceCentre(polyIndex As Integer, solid As Integer, upper As Boolean) As XYZ
        With SIRCADdata.PolygonArrayNew(polyIndex).SolidN(solid)
            Dim half As Integer = .PointNum \ 2
            Dim x, y, z As Double
            Dim first As Integer = If(upper, half + 1, 1)
            For k As Integer = first To first + half - 1
                x += .XYZ(k).X : y += .XYZ(k).Y : z += .XYZ(k).z
            Next
            Return New XYZ(x / half, y / half, z / half)
        End With
    End Function

    ''' <summary>
    ''' Bottom (x1, y1, z1) and top (x2, y2, z2) centre points, in mm with the Revit origin added,
    ''' and the plan angle in degrees of one tier of a steel column polygon. side 1 is the upper
    ''' tier (SCS.Dan(1).TPat), any other side the lower one (BPAT). Like ComputeSolidBounds, a
    ''' two-point solid (PointNum -1) gives its points 1 and 2 and angle 0; otherwise the face
    ''' centres are averaged over the tier's solids (for an H with added plates over the H only,
    ''' the plates being told by ComputeSideOffsets) and the angle runs from point 1 to point 2 of
    ''' its first solid.
    ''' </summary>
    Private Sub CalculateCentroid(polyIndex As Integer, ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double,
                                  ByRef z1 As Double, ByRef z2 As Double, ByRef angle As Double, side As Integer)
        Dim firstSolid, lastSolid As Integer
        Dim pattern As String = If(side = 1, SIRCADdata.SCS.Dan(1).TPat, SIRCADdata.SCS.Dan(1).BPAT)
        GetTierSolids(polyIndex, pattern, side, firstSolid, lastSolid)
        If IsPlatedPattern(pattern) Then lastSolid = Math.Min(lastSolid, firstSolid + 2)
        Dim bottom As XYZ = New XYZ(0, 0, 0)
        Dim top As XYZ = New XYZ(0, 0, 0)
        With SIRCADdata.PolygonArrayNew(polyIndex).SolidN(firstSolid)
            If .PointNum = -1 Then
                bottom = New XYZ(.XYZ(1).X, .XYZ(1).Y, .XYZ(1).z)
                top = New XYZ(.XYZ(2).X, .XYZ(2).Y, .XYZ(2).z)
                angle = 0
            Else
                For s As Integer = firstSolid To lastSolid
                    bottom += SolidFaceCentre(polyIndex, s, False)
                    top += SolidFaceCentre(polyIndex, s, True)
                Next
                bottom /= (lastSolid - firstSolid + 1)
                top /= (lastSolid - firstSolid + 1)
                angle = CalcFigure.PointPointDegree360(.XYZ(1).X, .XYZ(1).Y, .XYZ(2).X, .XYZ(2).Y)
            End If
        End With
        Dim origin As New XYZ(ConvertTool.inch2mm(RevitData.RevitOriginX), ConvertTool.inch2mm(RevitData.RevitOriginY), ConvertTool.inch2mm(RevitData.RevitOriginZ))
        bottom += origin
        top += origin
        x1 = bottom.X : y1 = bottom.Y : z1 = bottom.Z
        x2 = top.X : y2 = top.Y : z2 = top.Z
    End Sub

    ''' <summary>
    ''' For section patterns that add plates to an H (4 or 5 solids), tells on which sides of the
    ''' H the added solids stand, in the section's own axes (x from point 1 to point 2 of its first
    ''' solid). The flags follow ClassifyMemberSection: y minus, y plus, x minus, x plus; they are
    ''' only ever set to True. A plate on the y minus side gives its depth (along y) and width
    ''' (along x) in offset1 and offset2, one on the y plus side in offset3 and offset4. side picks
    ''' the tier as in CalculateCentroid; pattern gives its solid count.
    ''' </summary>
    Private Sub ComputeSideOffsets(polyIndex As Integer, pattern As String, ByRef isYMinus As Boolean, ByRef isYPlus As Boolean,
                                   ByRef isXMinus As Boolean, ByRef isXPlus As Boolean, ByRef offset1 As Double, ByRef offset2 As Double,
                                   ByRef offset3 As Double, ByRef offset4 As Double, side As Integer)
        Dim firstSolid, lastSolid As Integer
        GetTierSolids(polyIndex, pattern, side, firstSolid, lastSolid)
        ' The first three solids are the H itself.
        If lastSolid - firstSolid + 1 <= 3 Then Return
        Dim centre As XYZ = New XYZ(0, 0, 0)
        For s As Integer = firstSolid To firstSolid + 2
            centre += SolidFaceCentre(polyIndex, s, False)
        Next
        centre /= 3
        Dim p1 = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(firstSolid).XYZ(1)
        Dim p2 = SIRCADdata.PolygonArrayNew(polyIndex).SolidN(firstSolid).XYZ(2)
        Dim ux As XYZ = New XYZ(p2.X - p1.X, p2.Y - p1.Y, 0).Normalize()
        Dim uy As XYZ = XYZ.BasisZ.CrossProduct(ux)
        For s As Integer = firstSolid + 3 To lastSolid
            Dim d As XYZ = SolidFaceCentre(polyIndex, s, False) - centre
            Dim lx As Double = d.DotProduct(ux)
            Dim ly As Double = d.DotProduct(uy)
            If Math.Abs(lx) >= Math.Abs(ly) Then
                If lx < 0 Then isXMinus = True Else isXPlus = True
            Else
                ' Extent of the plate's lower face along both section axes.
                Dim minX, maxX, minY, maxY As Double
                minX = Double.MaxValue : maxX = Double.MinValue : minY = Double.MaxValue : maxY = Double.MinValue
                With SIRCADdata.PolygonArrayNew(polyIndex).SolidN(s)
                    For k As Integer = 1 To .PointNum \ 2
                        Dim q As New XYZ(.XYZ(k).X, .XYZ(k).Y, 0)
                        minX = Math.Min(minX, q.DotProduct(ux)) : maxX = Math.Max(maxX, q.DotProduct(ux))
                        minY = Math.Min(minY, q.DotProduct(uy)) : maxY = Math.Max(maxY, q.DotProduct(uy))
                    Next
                End With
                If ly < 0 Then
                    isYMinus = True : offset1 = maxY - minY : offset2 = maxX - minX
                Else
                    isYPlus = True : offset3 = maxY - minY : offset4 = maxX - minX
                End If
            End If
        Next
    End Sub
#End Region

#Region "検索条件クラス"
    ''' <summary>符号と階で柱の断面比率を探す</summary>
    Private Class ElementContext
        Friend Fugo2 As String
        Friend Level As Integer

        Friend Function MatchesFugoInLevelRange(record As LevelRecord) As Boolean
            Return record.Fugo = Fugo2 AndAlso record.FirstLevel <= Level AndAlso Level <= record.SecondLevel
        End Function

        Friend Function MatchesFugoInLevelRangeAlternate(record As LevelRecord) As Boolean
            Return MatchesFugoInLevelRange(record)
        End Function
    End Class

    ''' <summary>大梁の始点・終点の通り番号に立つ柱を探す</summary>
    Private Class PointIndexFilter
        Friend StartX As Integer
        Friend StartY As Integer
        Friend EndX As Integer
        Friend EndY As Integer

        Friend Sub New(previous As PointIndexFilter)
            If previous IsNot Nothing Then
                StartX = previous.StartX : StartY = previous.StartY
                EndX = previous.EndX : EndY = previous.EndY
            End If
        End Sub

        Friend Function MatchesStartPoint(item As HashiraHaiti) As Boolean
            Return item.X = StartX AndAlso item.Y = StartY
        End Function

        Friend Function MatchesEndPoint(item As HashiraHaiti) As Boolean
            Return item.X = EndX AndAlso item.Y = EndY
        End Function
    End Class

    ''' <summary>端点が一致する既存ブレースを探す（向きは問わない）</summary>
    Private Class ArPointFilter
        Friend StartPoint2 As XYZ
        Friend EndPoint2 As XYZ
        Friend Reference As BuzaiItem

        Friend Function MatchesEndpoints(item As BuzaiItem) As Boolean
            Return (item.Point1.DistanceTo(StartPoint2) <= MatchTolerance AndAlso item.Point2.DistanceTo(EndPoint2) <= MatchTolerance) OrElse
                   (item.Point1.DistanceTo(EndPoint2) <= MatchTolerance AndAlso item.Point2.DistanceTo(StartPoint2) <= MatchTolerance)
        End Function

        Friend Function MatchesInstance(item As BuzaiItem) As Boolean
            Return item Is Reference
        End Function
    End Class

    ''' <summary>階・種別・方向で材料表の行を探す（階 0 は全階共通の行）</summary>
    Private Class BraceKeyFilter
        Friend Floor As Integer
        Friend Type As Integer
        Friend Direction As Integer

        Friend Function MatchesFloorTypeDirection(item As MateTable) As Boolean
            Return item.FL = Floor AndAlso item.Type1 = Type AndAlso item.Direction = Direction
        End Function

        Friend Function MatchesFloorTypeDirectionAlt(item As MateTable) As Boolean
            Return MatchesFloorTypeDirection(item)
        End Function

        Friend Function MatchesGroundTypeDirection(item As MateTable) As Boolean
            Return item.FL = 0 AndAlso item.Type1 = Type AndAlso item.Direction = Direction
        End Function

        Friend Function MatchesGroundTypeDirectionAlt(item As MateTable) As Boolean
            Return MatchesGroundTypeDirection(item)
        End Function
    End Class

    ''' <summary>
    ''' 基礎の配置点と階：コンクリート強度の行と、平面位置が MatchTolerance 以内の既存基礎を探す。
    ''' 高さの違いは呼び出し側が判定する（同じ高さなら再利用、違えば作り直し）。
    ''' </summary>
    Private Class LevelPointFilter
        Friend Origin As XYZ
        Friend Level As Integer

        Friend Sub New(previous As LevelPointFilter)
            If previous IsNot Nothing Then
                Origin = previous.Origin : Level = previous.Level
            End If
        End Sub

        Friend Function IsKindOneInRange(item As ConcreteGrade) As Boolean
            Return item.Kind = 1 AndAlso item.FL1 <= Level AndAlso Level <= item.FL2
        End Function

        Friend Function IsKindZeroInRange(item As ConcreteGrade) As Boolean
            Return item.Kind = 0 AndAlso item.FL1 <= Level AndAlso Level <= item.FL2
        End Function

        Friend Function IsNearOriginNonPile(item As BuzaiItem) As Boolean
            Return Not item.IsPile AndAlso IsNearInPlan(item)
        End Function

        Friend Function IsNearOriginPile(item As BuzaiItem) As Boolean
            Return item.IsPile AndAlso IsNearInPlan(item)
        End Function

        Private Function IsNearInPlan(item As BuzaiItem) As Boolean
            Return New XYZ(item.Point1.X - Origin.X, item.Point1.Y - Origin.Y, 0).GetLength() <= MatchTolerance
        End Function
    End Class

    ''' <summary>杭用の同じ条件（LevelPointFilter と同じもの）</summary>
    Private Class PileLevelFilter
        Inherits LevelPointFilter

        Friend Sub New(previous As PileLevelFilter)
            MyBase.New(previous)
        End Sub
    End Class

    ''' <summary>照合で見つかった既存部材</summary>
    Private Class DifferenceState
        Friend Segment As BuzaiItem

        Friend Sub New(previous As DifferenceState)
            If previous IsNot Nothing Then Segment = previous.Segment
        End Sub

        Friend Function IsSameInstance(item As BuzaiItem) As Boolean
            Return Segment IsNot Nothing AndAlso item.Instance IsNot Nothing AndAlso item.Instance.Id.Equals(Segment.Instance.Id)
        End Function
    End Class

    ''' <summary>杭用の同じもの（DifferenceState と同じもの）</summary>
    Private Class DiffState
        Inherits DifferenceState

        Friend Sub New(previous As DiffState)
            MyBase.New(previous)
        End Sub
    End Class

    ''' <summary>柱の帯筋記号（下部 BHKEI・上部 THKEI）で鉄筋形状表を探す</summary>
    Private Class ColumnSearchContext
        Friend BeamData As ScadSTAStructure.RCxSTA

        Friend Sub New(previous As ColumnSearchContext)
            If previous IsNot Nothing Then BeamData = previous.BeamData
        End Sub

        Friend Function MatchesBottomKey(item As RebarMarkInfo) As Boolean
            Return item.GetLabel() = MyboxLib.NoSpc(BeamData.BHKEI)
        End Function

        Friend Function MatchesTopKey(item As RebarMarkInfo) As Boolean
            Return item.GetLabel() = MyboxLib.NoSpc(BeamData.THKEI)
        End Function
    End Class

    ''' <summary>RC柱タイプのパラメータと階：配置情報（BeamList）を階と符号で探す</summary>
    Private Class ParamSet
        Friend SectionParams As CCCRC_TypeParam
        Friend FloorLevel As Integer

        Friend Sub New(previous As ParamSet)
            If previous IsNot Nothing Then
                SectionParams = previous.SectionParams : FloorLevel = previous.FloorLevel
            End If
        End Sub

        Friend Function MatchesFloorAndFugo(item As PlacementRecord) As Boolean
            Return item.Code = FloorLevel AndAlso item.Fugo = SectionParams.Fgo
        End Function
    End Class

    ''' <summary>継手の帯筋記号で鉄筋形状表を探す</summary>
    Private Class KeyFilter
        Friend KeyData As SectionRecord

        Friend Sub New(previous As KeyFilter)
            If previous IsNot Nothing Then KeyData = previous.KeyData
        End Sub

        Friend Function MatchesKey(item As RebarMarkInfo) As Boolean
            Return item.GetLabel() = KeyData.Kei
        End Function
    End Class
#End Region

End Class
