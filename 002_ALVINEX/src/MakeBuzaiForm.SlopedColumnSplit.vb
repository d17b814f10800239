Imports ClassLibrary1

Partial Public Class MakeBuzaiForm
    Inherits Form

''' <summary>
''' Always returns True, including the early exit, so results come back only through the ByRef
''' arguments. Fileflag is 0 or 1 to 5 without Sin_rev's early exit, and 12 to 14 (2 to 4 plus 10)
''' when Sin_rev is set. UpFlag, DownFlag, LeftFlag and RightFlag are only ever set True outside the
''' early exit, so a True passed in stays True.
''' </summary>
Private Function SplitPolygonSolid(ByVal PolyNo As Integer, ByVal Jbuzai As Integer, ByVal Jyusin_X As Double, ByVal x As Double, ByVal Jyusin_Y As Double, ByVal y As Double, ByVal Jyusin_Z As Double, ByVal z As Double, ByRef Dx As Double, ByRef Dy As Double, ByRef SizeX As Double, ByRef SizeY As Double, ByRef L3 As Double, ByRef L4 As Double, ByRef L1 As Double, ByRef L2 As Double, ByRef UpFlag As Boolean, ByRef DownFlag As Boolean, ByRef LeftFlag As Boolean, ByRef RightFlag As Boolean, ByVal Sin_rev As Boolean, ByRef Fileflag As Integer, ByVal fileflag2 As Integer, ByRef HX1 As Double, ByRef HY1 As Double) As Boolean
    ' Buzai receives a copy of entry PolyNo before anything else runs. The corner rebuild below
    ' writes into Buzai.SolidN(1), and the split pieces read their corners from it. The block at
    ' the end copies Buzai back over PolygonArrayNew(PolyNo) when the solid count is unchanged.
    ' Buzai is therefore both the working copy and the source of the final write-back.
    Dim Buzai As Polygon3DStructure
    Dim I As Integer
    Dim J As Integer
    ' Dx and Dy are overwritten from RCS at once, so any values passed in are ignored. Fileflag 2,
    ' 3 and 4 later replace one of them with a computed length.
    Dx = RCS.Dx
    Dy = RCS.Dy
    ' Deep copy of the member's solids, point by point. The branches below ReDim
    ' PolygonArrayNew(PolyNo).SolidN, which drops the old points, so the original corners are read
    ' from Buzai from then on.
    Buzai.LineID = PolygonArrayNew(PolyNo).LineID
    Buzai.SolidNum = PolygonArrayNew(PolyNo).SolidNum
    Buzai.SakuzuFlag = PolygonArrayNew(PolyNo).SakuzuFlag
    Buzai.HaiFile = PolygonArrayNew(PolyNo).HaiFile
    Buzai.HaiRec = PolygonArrayNew(PolyNo).HaiRec
    Buzai.Det3DRec = PolygonArrayNew(PolyNo).Det3DRec
    Buzai.StaFile = PolygonArrayNew(PolyNo).StaFile
    Buzai.StaRec = PolygonArrayNew(PolyNo).StaRec
    Buzai.Buzai1 = PolygonArrayNew(PolyNo).Buzai1
    Buzai.FgoID = PolygonArrayNew(PolyNo).FgoID
    Buzai.FgoName = PolygonArrayNew(PolyNo).FgoName
    Buzai.Buzai2 = PolygonArrayNew(PolyNo).Buzai2
    Buzai.SinSx = PolygonArrayNew(PolyNo).SinSx
    Buzai.SinSy = PolygonArrayNew(PolyNo).SinSy
    Buzai.SinSz = PolygonArrayNew(PolyNo).SinSz
    Buzai.SinEx = PolygonArrayNew(PolyNo).SinEx
    Buzai.SinEy = PolygonArrayNew(PolyNo).SinEy
    Buzai.SinEz = PolygonArrayNew(PolyNo).SinEz
    ' Index 0 of SolidN and XYZ is allocated but never filled; every loop runs from 1.
    ReDim Buzai.SolidN(Buzai.SolidNum)
    For I = 1 To Buzai.SolidNum
        ' PointFlag and PointNot travel with each solid. When the member is split, every new piece
        ' takes them from solid 1 of this copy, so all pieces carry the original solid's values.
        Buzai.SolidN(I).PointNum = PolygonArrayNew(PolyNo).SolidN(I).PointNum
        Buzai.SolidN(I).PointFlag = PolygonArrayNew(PolyNo).SolidN(I).PointFlag
        Buzai.SolidN(I).PointNot = PolygonArrayNew(PolyNo).SolidN(I).PointNot
        ' Each solid's point array is sized from its own PointNum, so solids with different point
        ' counts are copied as they stand.
        ReDim Buzai.SolidN(I).XYZ(Buzai.SolidN(I).PointNum)
        For J = 1 To Buzai.SolidN(I).PointNum
            Buzai.SolidN(I).XYZ(J).X = PolygonArrayNew(PolyNo).SolidN(I).XYZ(J).X
            Buzai.SolidN(I).XYZ(J).Y = PolygonArrayNew(PolyNo).SolidN(I).XYZ(J).Y
            Buzai.SolidN(I).XYZ(J).Z = PolygonArrayNew(PolyNo).SolidN(I).XYZ(J).Z
        Next J
    Next I
    'ここまで
    Dim Min_Buzai As Integer
    Dim Min_BuzaiNext As Integer
    Dim Min_BuzaiLast As Integer
    Dim Max_Buzai As Integer
    ' KIJYU_* and Kijyu_* are scratch coordinates reused many times. They serve as corner inputs
    ' to Observation, as outputs of CalcMove and as line end points for CalcCross. Each block sets
    ' them before it reads them.
    Dim KIJYU_X As Double
    Dim Kijyu_Y As Double
    Dim KIJYU_Z As Double
    Dim KIJYU_X2 As Double
    Dim Kijyu_Y2 As Double
    Dim KIJYU_Z2 As Double
    ' Ky1 and Ky2 receive CalcCross results in the BraceHeight 0 branch. Ky2 alone gives SideLen,
    ' and later the pair becomes the new point 1.
    Dim Ky1 As Double
    Dim Ky2 As Double
    Dim VecX As Double
    Dim VecY As Double
    Dim VecZ As Double
    Dim DirX As Double
    Dim DirY As Double
    Dim DirZ As Double
    ' half is half the face width and drives the in-plane offsets. Dist is reused for several
    ' unrelated lengths (face width, section depth, cut lengths, returned distances) and is
    ' rewritten before each use.
    Dim half As Double
    Dim Dist As Double
    Dim HX2 As Double
    Dim HY2 As Double
    ' Max_Z3 and Max_Z5 take the mean Z of a piece's first and second face, alongside HX1/HY1 and
    ' HX2/HY2. Under Fileflag 14 they are recomputed from entry fileflag2 and feed L3.
    Dim Max_Z3 As Double
    Dim Max_Z5 As Double
    Dim SideLen As Double
    ' zure is set and read only under Fileflag 14.
    Dim zure As Double

    Min_Buzai = 0
    Min_BuzaiNext = 0
    Min_BuzaiLast = 0
    Max_Buzai = 0
    KIJYU_X = 0
    Kijyu_Y = 0
    KIJYU_Z = 0
    KIJYU_X2 = 0
    Kijyu_Y2 = 0
    KIJYU_Z2 = 0
    Ky1 = 0
    Ky2 = 0
    ' G(1) and G(2) are the chosen start-face corner and its axis-wise neighbour after Observation
    ' with A. G(3) and G(4) are the same two corners on the far face. G(5) and G(6) are the
    ' midpoints of each pair. Index 0 is not used.
    Dim G(6) As Polygon3DPointStructure
    Dim A_after_X1(11) As Double
    Dim A_after_Y1(11) As Double
    Dim B1_after_X(11) As Double
    Dim B1_after_Y(11) As Double
    Dim B1_after_Z(11) As Double
    Dim B1_after_X2(11) As Double
    Dim B1_after_Y2(11) As Double
    Dim B1_after_Z2(11) As Double
    VecX = 0
    VecY = 0
    VecZ = 0
    DirX = 0
    DirY = 0
    DirZ = 0
    half = 0
    Dist = 0
    HX2 = 0
    HY2 = 0
    Max_Z3 = 0
    Max_Z5 = 0
    For I = 0 To 10
        A_after_X1(I) = 0
        A_after_Y1(I) = 0
        B1_after_X(I) = 0
        B1_after_Y(I) = 0
        B1_after_Z(I) = 0
        B1_after_X2(I) = 0
        B1_after_Y2(I) = 0
        B1_after_Z2(I) = 0
    Next I
    ' When RCS.KEIJYO equals "Ⅲ" no corners are rebuilt and no split is attempted.
    If RCS.KEIJYO = "Ⅲ" Then
    Else
        ' Section rectangle Dx by Dy centred on the start point, listed counter-clockwise before
        ' rotation. Example: Dx = 400, Dy = 200 at (0,0) gives (-200,-100), (200,-100), (200,100),
        ' (-200,100). Each corner is then turned by RCH.Angle about the centre. Only X and Y are
        ' written; Z keeps its stored value.
        Dim buzai_x(4) As Double
        ' buzai_x and buzai_y are reused for both rectangles; index 0 is not used.
        Dim buzai_y(4) As Double
        buzai_x(1) = Jyusin_X - Dx / 2
        buzai_y(1) = Jyusin_Y - Dy / 2
        buzai_x(2) = Jyusin_X + Dx / 2
        buzai_y(2) = Jyusin_Y - Dy / 2
        buzai_x(3) = Jyusin_X + Dx / 2
        buzai_y(3) = Jyusin_Y + Dy / 2
        buzai_x(4) = Jyusin_X - Dx / 2
        buzai_y(4) = Jyusin_Y + Dy / 2
        For J = 1 To 4
            Call Rotate(Jyusin_X, Jyusin_Y, RCH.Angle, buzai_x(J), buzai_y(J))
            ' Writing points 1 to 8 assumes SolidN(1) already holds at least 8 points.
            Buzai.SolidN(1).XYZ(J).X = buzai_x(J)
            Buzai.SolidN(1).XYZ(J).Y = buzai_y(J)
        Next J

        ' The far-end face repeats the same Dx by Dy rectangle and the same RCH.Angle, now centred
        ' on (x, y). Both faces are therefore congruent in plan, and corner J+4 is offset from
        ' corner J by exactly the plan run from the start point to the end point.
        buzai_x(1) = x - Dx / 2
        buzai_y(1) = y - Dy / 2
        buzai_x(2) = x + Dx / 2
        buzai_y(2) = y - Dy / 2
        buzai_x(3) = x + Dx / 2
        buzai_y(3) = y + Dy / 2
        buzai_x(4) = x - Dx / 2
        buzai_y(4) = y + Dy / 2
        For J = 1 To 4
            Call Rotate(x, y, RCH.Angle, buzai_x(J), buzai_y(J))
            ' The far-end rectangle goes into points 5 to 8, so point J+4 is always the partner of
            ' point J.
            Buzai.SolidN(1).XYZ(J + 4).X = buzai_x(J)
            Buzai.SolidN(1).XYZ(J + 4).Y = buzai_y(J)
        Next J

        ' Only a member still held as a single solid is split. Jbuzai values other than 1 to 5
        ' change nothing here.
        If PolygonArrayNew(PolyNo).SolidNum = 1 Then
            Select Case Jbuzai
                Case 1, 2, 3, 4
                    ' Jbuzai picks the face: 1 is the corner with least X, 2 greatest X, 3 least
                    ' Y, 4 greatest Y. On a tie the lowest index wins because the comparison is
                    ' strict. For example, at angle 0 corners 1 and 4 share the least X, so corner
                    ' 1 is chosen.
                    If Jbuzai = 1 Then
                        ' half is half the face width measured along the chosen face. It is Dx/2
                        ' when the face is found by X (Jbuzai 1 or 2) and Dy/2 when it is found by
                        ' Y (Jbuzai 3 or 4).
                        half = Dx / 2
                        Min_Buzai = 1
                        For I = 2 To 4
                            If Buzai.SolidN(1).XYZ(Min_Buzai).X > Buzai.SolidN(1).XYZ(I).X Then
                                Min_Buzai = I
                            End If
                        Next I
                    ElseIf Jbuzai = 2 Then
                        half = Dx / 2
                        Min_Buzai = 1
                        For I = 2 To 4
                            If Buzai.SolidN(1).XYZ(Min_Buzai).X < Buzai.SolidN(1).XYZ(I).X Then
                                Min_Buzai = I
                            End If
                        Next I
                    ElseIf Jbuzai = 3 Then
                        half = Dy / 2
                        Min_Buzai = 1
                        For I = 2 To 4
                            If Buzai.SolidN(1).XYZ(Min_Buzai).Y > Buzai.SolidN(1).XYZ(I).Y Then
                                Min_Buzai = I
                            End If
                        Next I
                    ElseIf Jbuzai = 4 Then
                        half = Dy / 2
                        Min_Buzai = 1
                        For I = 2 To 4
                            If Buzai.SolidN(1).XYZ(Min_Buzai).Y < Buzai.SolidN(1).XYZ(I).Y Then
                                Min_Buzai = I
                            End If
                        Next I
                    End If
                    'ここのUVNはわかっているMINとNEXTを元にUVNを作成し、地表の座標を求めている
                    DirX = x - Jyusin_X
                    DirY = y - Jyusin_Y
                    DirZ = 0
                    ' The plan direction of the member axis. Z is dropped, so only the horizontal
                    ' run counts when matching edges.
                    Call TransUnit(DirX, DirY, DirZ)

                    For I = 1 To 4
                        If I = Min_Buzai Then
                        Else
                            VecX = Buzai.SolidN(1).XYZ(I).X - Buzai.SolidN(1).XYZ(Min_Buzai).X
                            VecY = Buzai.SolidN(1).XYZ(I).Y - Buzai.SolidN(1).XYZ(Min_Buzai).Y
                            VecZ = 0
                            Call TransUnit(VecX, VecY, VecZ)
                            ' Both vectors are unit length, so the 1e-5 tolerance does not depend
                            ' on member size. Min_BuzaiNext is the corner whose edge from
                            ' Min_Buzai runs along the axis; if no edge matches, it stays 0.
                            If (Math.Abs(VecX - DirX) < 0.00001) And (Math.Abs(VecY - DirY) < 0.00001) And (Math.Abs(VecZ - DirZ) < 0.00001) Then
                                Min_BuzaiNext = I
                            End If
                            ' A dot product near zero marks the edge square to the axis. If none
                            ' qualifies, Min_BuzaiLast stays 0.
                            If (Math.Abs(VecX * DirX + VecY * DirY + VecZ * DirZ) < 0.00001) Then
                                Min_BuzaiLast = I
                            End If
                        End If
                    Next I

                    ' Example: RCH.Angle 0, member running along +X, Jbuzai 3. Corners 1 and 2 tie
                    ' for least Y, so Min_Buzai = 1. Edge 1 to 2 runs along +X, so Min_BuzaiNext =
                    ' 2. Edge 1 to 4 is square to it, so Min_BuzaiLast = 4, and corner 3 is left
                    ' over as Max_Buzai.
                    For I = 1 To 4
                        If (I = Min_Buzai) Or (I = Min_BuzaiNext) Or (I = Min_BuzaiLast) Then
                        Else
                            ' The corner left over is the diagonal one. If more than one remains,
                            ' the last index wins.
                            Max_Buzai = I
                        End If
                    Next I

                    ' A and B are allocated 0 to 4 in each dimension. CalcUVNMatrix receives the
                    ' fixed vector (0, 0, 10000), the member's start-to-end vector and the start
                    ' point, and InverseMatrix then fills B from A. Points are sent through
                    ' Observation with A below, and the cut points come back through Observation
                    ' with B, so A must be complete before B is derived.
                    Dim A(4, 4) As Double
                    Dim B(4, 4) As Double
                    Call CalcUVNMatrix(0, 0, 10000, x - Jyusin_X, y - Jyusin_Y, z - Jyusin_Z, Jyusin_X, Jyusin_Y, Jyusin_Z, A)
                    Call InverseMatrix(A, B)
                    ' The corners Min_Buzai and Min_BuzaiNext are read from Buzai, so their X and
                    ' Y are the rebuilt rectangle corners and their Z is whatever solid 1 already
                    ' held. If Min_BuzaiNext stayed 0, the second corner is point 0, which no loop
                    ' here fills.
                    KIJYU_X = Buzai.SolidN(1).XYZ(Min_Buzai).X
                    Kijyu_Y = Buzai.SolidN(1).XYZ(Min_Buzai).Y
                    KIJYU_Z = Buzai.SolidN(1).XYZ(Min_Buzai).Z
                    KIJYU_X2 = Buzai.SolidN(1).XYZ(Min_BuzaiNext).X
                    Kijyu_Y2 = Buzai.SolidN(1).XYZ(Min_BuzaiNext).Y
                    KIJYU_Z2 = Buzai.SolidN(1).XYZ(Min_BuzaiNext).Z

                    'この部分でUVNを作成し、座標変換を行っている
                    Call Observation(KIJYU_X, Kijyu_Y, KIJYU_Z, A, G(1).X, G(1).Y, G(1).Z)
                    Call Observation(KIJYU_X2, Kijyu_Y2, KIJYU_Z2, A, G(2).X, G(2).Y, G(2).Z)
                    ' G(5) is the midpoint of G(1) and G(2). Each of the next two CalcMove calls
                    ' starts from G(5) and moves half toward one corner, which re-spaces the pair
                    ' symmetrically. Example: G(1) at (-205, 0), G(2) at (205, 0) and half = 200
                    ' give G(5) = (0, 0), then G(1) = (-200, 0) and G(2) = (200, 0). Only X and Y
                    ' are replaced; Z stays as Observation gave it.
                    G(5).X = (G(1).X + G(2).X) / 2
                    G(5).Y = (G(1).Y + G(2).Y) / 2
                    G(5).Z = (G(1).Z + G(2).Z) / 2
                    '↑ここまでUVNを作成し、座標計算
                    Call CalcMove(G(5).X, G(5).Y, G(2).X, G(2).Y, G(1).X, G(1).Y, half, KIJYU_X, Kijyu_Y)
                    Call CalcMove(G(5).X, G(5).Y, G(1).X, G(1).Y, G(2).X, G(2).Y, half, KIJYU_X2, Kijyu_Y2)
                    G(1).X = KIJYU_X
                    G(1).Y = Kijyu_Y
                    G(2).X = KIJYU_X2
                    G(2).Y = Kijyu_Y2
                    ' The same two corners are now read on the far face through the +4 offset.
                    ' They give G(3) and G(4), which the same midpoint step re-spaces half either
                    ' side of G(6).
                    KIJYU_X = Buzai.SolidN(1).XYZ(Min_Buzai + 4).X
                    Kijyu_Y = Buzai.SolidN(1).XYZ(Min_Buzai + 4).Y
                    KIJYU_Z = Buzai.SolidN(1).XYZ(Min_Buzai + 4).Z
                    KIJYU_X2 = Buzai.SolidN(1).XYZ(Min_BuzaiNext + 4).X
                    Kijyu_Y2 = Buzai.SolidN(1).XYZ(Min_BuzaiNext + 4).Y
                    KIJYU_Z2 = Buzai.SolidN(1).XYZ(Min_BuzaiNext + 4).Z

                    Call Observation(KIJYU_X, Kijyu_Y, KIJYU_Z, A, G(3).X, G(3).Y, G(3).Z)
                    Call Observation(KIJYU_X2, Kijyu_Y2, KIJYU_Z2, A, G(4).X, G(4).Y, G(4).Z)
                    G(6).X = (G(3).X + G(4).X) / 2
                    G(6).Y = (G(3).Y + G(4).Y) / 2
                    G(6).Z = (G(3).Z + G(4).Z) / 2
                    Call CalcMove(G(6).X, G(6).Y, G(4).X, G(4).Y, G(3).X, G(3).Y, half, KIJYU_X, Kijyu_Y)
                    Call CalcMove(G(6).X, G(6).Y, G(3).X, G(3).Y, G(4).X, G(4).Y, half, KIJYU_X2, Kijyu_Y2)
                    G(3).X = KIJYU_X
                    G(3).Y = Kijyu_Y
                    G(4).X = KIJYU_X2
                    G(4).Y = Kijyu_Y2

                    KIJYU_X = G(1).X
                    Kijyu_Y = G(1).Y
                    ' Points 1, 3 and 2 are G(1), G(2) and their midpoint, each passed to CalcMove
                    ' with the local X direction (0,0)-(1,0) and BraceWidth as the distance.
                    Call CalcMove(KIJYU_X, Kijyu_Y, 0, 0, 1, 0, BraceWidth, A_after_X1(1), A_after_Y1(1))
                    KIJYU_X = G(2).X
                    Kijyu_Y = G(2).Y
                    Call CalcMove(KIJYU_X, Kijyu_Y, 0, 0, 1, 0, BraceWidth, A_after_X1(3), A_after_Y1(3))
                    KIJYU_X = (G(1).X + G(2).X) / 2
                    Kijyu_Y = (G(1).Y + G(2).Y) / 2
                    Call CalcMove(KIJYU_X, Kijyu_Y, 0, 0, 1, 0, BraceWidth, A_after_X1(2), A_after_Y1(2))
                    SideLen = 0
                    ' With BraceHeight 0 the cut comes from line crossings. Otherwise SideLen
                    ' comes from the quadratic below.
                    If BraceHeight = 0 Then
                        KIJYU_X2 = G(6).X
                        Kijyu_Y2 = G(6).Y
                        ' (VecY, -VecX) turns the vector from G(6) to point 2 a quarter turn
                        ' clockwise; for example, (3, 4) becomes (4, -3). Point 4 is G(6) moved
                        ' half along that perpendicular.
                        VecX = A_after_X1(2) - G(6).X
                        VecY = A_after_Y1(2) - G(6).Y
                        DirX = VecY
                        DirY = -VecX
                        Call CalcMove(KIJYU_X2, Kijyu_Y2, 0, 0, DirX, DirY, half, A_after_X1(4), A_after_Y1(4))
                        ' The line through point 4, parallel to G(6)-to-point 2, is crossed with
                        ' the far-face line G(3)-G(4). Only the Y of that crossing, Ky2, is read
                        ' next.
                        KIJYU_X = A_after_X1(4)
                        Kijyu_Y = A_after_Y1(4)
                        KIJYU_X2 = KIJYU_X + (A_after_X1(2) - G(6).X)
                        Kijyu_Y2 = Kijyu_Y + (A_after_Y1(2) - G(6).Y)
                        Call CalcCross(KIJYU_X, Kijyu_Y, KIJYU_X2, Kijyu_Y2, G(3).X, G(3).Y, G(4).X, G(4).Y, Ky1, Ky2)
                        ' SideLen is twice the Y gap between the crossing and G(6), so points 5
                        ' and 6 sit SideLen/2 either side of G(6).
                        SideLen = Math.Abs(Ky2 - G(6).Y) * 2
                        Call CalcMove(G(6).X, G(6).Y, G(6).X, G(6).Y, G(3).X, G(3).Y, SideLen / 2, A_after_X1(5), A_after_Y1(5))
                        Call CalcMove(G(6).X, G(6).Y, G(6).X, G(6).Y, G(4).X, G(4).Y, SideLen / 2, A_after_X1(6), A_after_Y1(6))
                        ' Point 7 is where the line through point 6, parallel to G(6)-to-point 2,
                        ' meets the line from G(2) to point 3.
                        KIJYU_X = A_after_X1(6)
                        Kijyu_Y = A_after_Y1(6)
                        KIJYU_X2 = A_after_X1(6) + (A_after_X1(2) - G(6).X)
                        Kijyu_Y2 = A_after_Y1(6) + (A_after_Y1(2) - G(6).Y)
                        Call CalcCross(KIJYU_X, Kijyu_Y, KIJYU_X2, Kijyu_Y2, G(2).X, G(2).Y, A_after_X1(3), A_after_Y1(3), A_after_X1(7), A_after_Y1(7))
                        ' The full face width; point 8 lies this far from point 7 toward G(1).
                        Dist = half * 2
                        Call CalcMove(A_after_X1(7), A_after_Y1(7), G(2).X, G(2).Y, G(1).X, G(1).Y, Dist, A_after_X1(8), A_after_Y1(8))
                        ' The same parallel, drawn through point 5 this time, is crossed with the
                        ' line from G(1) to point 1.
                        KIJYU_X = A_after_X1(5)
                        Kijyu_Y = A_after_Y1(5)
                        KIJYU_X2 = KIJYU_X + (A_after_X1(2) - G(6).X)
                        Kijyu_Y2 = Kijyu_Y + (A_after_Y1(2) - G(6).Y)
                        Call CalcCross(KIJYU_X, Kijyu_Y, KIJYU_X2, Kijyu_Y2, G(1).X, G(1).Y, A_after_X1(1), A_after_Y1(1), Ky1, Ky2)
                        ' Point 1 is replaced by its crossing with the line through point 5, and
                        ' point 9 is then found from this new point 1.
                        A_after_X1(1) = Ky1
                        A_after_Y1(1) = Ky2
                        KIJYU_X2 = A_after_X1(1) + (G(2).X - G(1).X)
                        Kijyu_Y2 = A_after_Y1(1) + (G(2).Y - G(1).Y)
                        Call CalcCross(A_after_X1(6), A_after_Y1(6), A_after_X1(7), A_after_Y1(7), A_after_X1(1), A_after_Y1(1), KIJYU_X2, Kijyu_Y2, A_after_X1(9), A_after_Y1(9))
                    Else
                        Dim AAA, BBB As Double
                        ' AAA is the Y gap from G(1) to G(6), and BBB is the X gap between them
                        ' less BraceWidth. Both feed the quadratic for SideLen below.
                        AAA = (G(6).Y - G(1).Y)
                        BBB = (G(6).X - G(1).X - BraceWidth)
                        Dim p1, p2, p3 As Double
                        p1 = 0
                        p2 = 0
                        p3 = 0
                        ' SideLen solves p1*s^2 + p2*s + p3 = 0. Example: half = 100, BBB = 200,
                        ' AAA = 0 gives p1 = -0.75, p2 = 0, p3 = 40000. The first root is 346.41 /
                        ' -1.5 = -230.94, which is negative, so the second root, 230.94, is taken.
                        p1 = (half * 2) ^ 2 / (4 * BBB ^ 2) - 1
                        p2 = -AAA * (half * 2) ^ 2 / (BBB ^ 2)
                        p3 = (AAA * half * 2 / BBB) ^ 2 + (half * 2) ^ 2
                        ' With a negative discriminant Math.Sqrt returns NaN; NaN < 0 is False, so
                        ' SideLen stays NaN. BBB = 0 or p1 = 0 divides by zero and yields Infinity
                        ' or NaN.
                        SideLen = (-p2 + Math.Sqrt(p2 ^ 2 - 4 * p1 * p3)) / (2 * p1)
                        If SideLen < 0 Then
                            SideLen = (-p2 - Math.Sqrt(p2 ^ 2 - 4 * p1 * p3)) / (2 * p1)
                        End If
                        ' Points 5 and 6 are placed exactly as in the other branch, SideLen/2 from
                        ' G(6) toward G(3) and toward G(4).
                        Call CalcMove(G(6).X, G(6).Y, G(6).X, G(6).Y, G(3).X, G(3).Y, SideLen / 2, A_after_X1(5), A_after_Y1(5))
                        Call CalcMove(G(6).X, G(6).Y, G(6).X, G(6).Y, G(4).X, G(4).Y, SideLen / 2, A_after_X1(6), A_after_Y1(6))
                        KIJYU_X = A_after_X1(6)
                        Kijyu_Y = A_after_Y1(6)
                        ' Here the direction for point 7 is point 5 to point 1, not G(6) to point
                        ' 2. The second line runs from G(2) to point 3 shifted 1000 units in -X,
                        ' not to point 3 itself.
                        KIJYU_X2 = A_after_X1(6) + (A_after_X1(1) - A_after_X1(5))
                        Kijyu_Y2 = A_after_Y1(6) + (A_after_Y1(1) - A_after_Y1(5))
                        Call CalcCross(KIJYU_X, Kijyu_Y, KIJYU_X2, Kijyu_Y2, G(2).X, G(2).Y, A_after_X1(3) - 1000, A_after_Y1(3), A_after_X1(7), A_after_Y1(7))
                        Dist = half * 2
                        Call CalcMove(A_after_X1(7), A_after_Y1(7), G(2).X, G(2).Y, G(1).X, G(1).Y, Dist, A_after_X1(8), A_after_Y1(8))
                        Call CalcCross(A_after_X1(6), A_after_Y1(6), A_after_X1(7), A_after_Y1(7), A_after_X1(1), A_after_Y1(1), A_after_X1(3), A_after_Y1(3), A_after_X1(9), A_after_Y1(9))
                    End If

                    If Sin_rev Then
                        ' Point 7 counts as short of G(2) when it shares G(2)'s X within 1e-5 and
                        ' lies at a lower Y, or shares its Y and lies at a lower X. Only then is
                        ' point 9's X tested against G(2).X to pick 2/3/4 (12/13/14 with Sin_rev).
                        If (Math.Abs(A_after_X1(7) - G(2).X) < 0.00001 And A_after_Y1(7) - G(2).Y < 0) Or (A_after_X1(7) - G(2).X < 0 And Math.Abs(A_after_Y1(7) - G(2).Y) < 0.00001) Then
                            ' If A_after_X1(9) is NaN, none of the three tests matches and
                            ' Fileflag keeps the value passed in.
                            If A_after_X1(9) - G(2).X > 0 Then
                                Fileflag = 12
                            ElseIf Math.Abs(A_after_X1(9) - G(2).X) < 0.00001 Then
                                Fileflag = 13
                            ElseIf A_after_X1(9) - G(2).X < 0 Then
                                Fileflag = 14
                            End If
                        Else
                            ' With Sin_rev and no such crossing, this clears every size, length
                            ' and flag output and leaves PolygonArrayNew(PolyNo) as it came in. Dx
                            ' and Dy keep the RCS values set at entry.
                            Fileflag = 0
                            L1 = 0
                            L2 = 0
                            SizeX = 0
                            SizeY = 0
                            L3 = 0
                            L4 = 0
                            UpFlag = False
                            DownFlag = False
                            LeftFlag = False
                            RightFlag = False
                            Return True
                        End If
                    Else
                        If (Math.Abs(A_after_X1(7) - G(2).X) < 0.00001 And A_after_Y1(7) - G(2).Y < 0) Or (A_after_X1(7) - G(2).X < 0 And Math.Abs(A_after_Y1(7) - G(2).Y) < 0.00001) Then
                            If A_after_X1(9) - G(2).X > 0 Then
                                Fileflag = 2
                            ElseIf Math.Abs(A_after_X1(9) - G(2).X) < 0.00001 Then
                                Fileflag = 3
                            ElseIf A_after_X1(9) - G(2).X < 0 Then
                                Fileflag = 4
                            End If
                        Else
                            ' Fileflag 1 covers every case where point 7 does not fall short of
                            ' G(2). Under Sin_rev that same case takes the early return instead.
                            Fileflag = 1
                        End If
                    End If
                    Call CalcCross(A_after_X1(6), A_after_Y1(6), A_after_X1(7), A_after_Y1(7), G(1).X, G(1).Y, G(2).X, G(2).Y, A_after_X1(10), A_after_Y1(10))
                    Select Case Fileflag
                        Case 3, 4, 13, 14
                            Call CalcCross(A_after_X1(1), A_after_Y1(1), A_after_X1(5), A_after_Y1(5), G(1).X, G(1).Y, G(2).X, G(2).Y, A_after_X1(11), A_after_Y1(11))
                        Case Else
                            Call CalcCross(A_after_X1(1), A_after_Y1(1), A_after_X1(8), A_after_Y1(8), G(1).X, G(1).Y, G(2).X, G(2).Y, A_after_X1(11), A_after_Y1(11))
                    End Select

                    'ややこしいコードの直上．削除不可
                    Call Observation(G(1).X, G(1).Y, G(1).Z, B, KIJYU_X, Kijyu_Y, KIJYU_Z)

                    For I = 1 To 11
                        ' All eleven points are taken back at G(1)'s local Z, so they share one
                        ' plane in that frame before the offsets below.
                        Call Observation(A_after_X1(I), A_after_Y1(I), G(1).Z, B, B1_after_X(I), B1_after_Y(I), B1_after_Z(I))
                    Next I

                    KIJYU_X = Buzai.SolidN(1).XYZ(Min_Buzai).X
                    Kijyu_Y = Buzai.SolidN(1).XYZ(Min_Buzai).Y
                    KIJYU_Z = Buzai.SolidN(1).XYZ(Min_Buzai).Z
                    KIJYU_X2 = Buzai.SolidN(1).XYZ(Min_BuzaiLast).X
                    Kijyu_Y2 = Buzai.SolidN(1).XYZ(Min_BuzaiLast).Y
                    KIJYU_Z2 = Buzai.SolidN(1).XYZ(Min_BuzaiLast).Z
                    ' Dist is the section depth across the chosen face: Dy for Jbuzai 1 or 2, Dx
                    ' for 3 or 4. Each B1_after_*2 point is its B1_after_* partner offset that far
                    ' along edge Min_Buzai to Min_BuzaiLast, so the two sets form opposite faces
                    ' of each piece.
                    If (Jbuzai = 1) Or (Jbuzai = 2) Then
                        Dist = Dy
                    Else
                        Dist = Dx
                    End If
                    For I = 1 To 11
                        Call CalcMove3D(B1_after_X(I), B1_after_Y(I), B1_after_Z(I), KIJYU_X, Kijyu_Y, KIJYU_Z, KIJYU_X2, Kijyu_Y2, KIJYU_Z2, Dist, B1_after_X2(I), B1_after_Y2(I), B1_after_Z2(I))
                    Next I

                    ' Fileflag 0 reaches here only as a value the caller passed in that no test
                    ' replaced. Nothing is split, so the write-back at the end copies Buzai over
                    ' the entry.
                    If Fileflag = 0 Then

                    ElseIf Fileflag = 1 Then
                        ' Fileflag 1 gives three 8-point solids, each with points 1-4 as one face
                        ' and 5-8 as the other. Solid 1 runs from the original end face (Min,
                        ' Next, Max, Last) to points 8/7, solid 2 from 8/7 to 1/9, and solid 3
                        ' from 1/9 to 5/6.
                        PolygonArrayNew(PolyNo).SolidNum = 3
                        ReDim PolygonArrayNew(PolyNo).SolidN(3)
                        PolygonArrayNew(PolyNo).SolidN(1).PointFlag = Buzai.SolidN(1).PointFlag
                        PolygonArrayNew(PolyNo).SolidN(1).PointNum = 8
                        PolygonArrayNew(PolyNo).SolidN(1).PointNot = Buzai.SolidN(1).PointNot
                        ReDim PolygonArrayNew(PolyNo).SolidN(1).XYZ(8)
                        ' Solid 1's first face runs Min, Next, Max, Last, which walks round the
                        ' start face because Max is diagonal to Min. Its second face is cut points
                        ' 8 and 7, followed by their depth-offset partners 7 and 8.
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(1).X = Buzai.SolidN(1).XYZ(Min_Buzai).X
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(1).Y = Buzai.SolidN(1).XYZ(Min_Buzai).Y
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(1).Z = Buzai.SolidN(1).XYZ(Min_Buzai).Z
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(2).X = Buzai.SolidN(1).XYZ(Min_BuzaiNext).X
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(2).Y = Buzai.SolidN(1).XYZ(Min_BuzaiNext).Y
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(2).Z = Buzai.SolidN(1).XYZ(Min_BuzaiNext).Z
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(3).X = Buzai.SolidN(1).XYZ(Max_Buzai).X
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(3).Y = Buzai.SolidN(1).XYZ(Max_Buzai).Y
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(3).Z = Buzai.SolidN(1).XYZ(Max_Buzai).Z
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(4).X = Buzai.SolidN(1).XYZ(Min_BuzaiLast).X
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(4).Y = Buzai.SolidN(1).XYZ(Min_BuzaiLast).Y
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(4).Z = Buzai.SolidN(1).XYZ(Min_BuzaiLast).Z
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(5).X = B1_after_X(8)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(5).Y = B1_after_Y(8)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(5).Z = B1_after_Z(8)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(6).X = B1_after_X(7)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(6).Y = B1_after_Y(7)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(6).Z = B1_after_Z(7)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(7).X = B1_after_X2(7)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(7).Y = B1_after_Y2(7)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(7).Z = B1_after_Z2(7)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(8).X = B1_after_X2(8)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(8).Y = B1_after_Y2(8)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(8).Z = B1_after_Z2(8)

                        PolygonArrayNew(PolyNo).SolidN(2).PointFlag = Buzai.SolidN(1).PointFlag
                        PolygonArrayNew(PolyNo).SolidN(2).PointNum = 8
                        PolygonArrayNew(PolyNo).SolidN(2).PointNot = Buzai.SolidN(1).PointNot
                        ReDim PolygonArrayNew(PolyNo).SolidN(2).XYZ(8)
                        ' Solid 2's first face copies solid 1's second face from the same
                        ' variables, so the two pieces meet on exactly the same four points. Its
                        ' second face is points 1 and 9 and their offset partners.
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(1).X = B1_after_X(8)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(1).Y = B1_after_Y(8)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(1).Z = B1_after_Z(8)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(2).X = B1_after_X(7)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(2).Y = B1_after_Y(7)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(2).Z = B1_after_Z(7)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(3).X = B1_after_X2(7)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(3).Y = B1_after_Y2(7)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(3).Z = B1_after_Z2(7)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(4).X = B1_after_X2(8)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(4).Y = B1_after_Y2(8)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(4).Z = B1_after_Z2(8)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(5).X = B1_after_X(1)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(5).Y = B1_after_Y(1)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(5).Z = B1_after_Z(1)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(6).X = B1_after_X(9)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(6).Y = B1_after_Y(9)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(6).Z = B1_after_Z(9)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(7).X = B1_after_X2(9)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(7).Y = B1_after_Y2(9)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(7).Z = B1_after_Z2(9)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(8).X = B1_after_X2(1)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(8).Y = B1_after_Y2(1)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(8).Z = B1_after_Z2(1)

                        PolygonArrayNew(PolyNo).SolidN(3).PointFlag = Buzai.SolidN(1).PointFlag
                        PolygonArrayNew(PolyNo).SolidN(3).PointNum = 8
                        PolygonArrayNew(PolyNo).SolidN(3).PointNot = Buzai.SolidN(1).PointNot
                        ReDim PolygonArrayNew(PolyNo).SolidN(3).XYZ(8)
                        ' Solid 3 likewise starts on solid 2's second face and ends on the face
                        ' through points 5 and 6. The three pieces therefore share faces in
                        ' sequence, with no gap between them.
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(1).X = B1_after_X(1)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(1).Y = B1_after_Y(1)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(1).Z = B1_after_Z(1)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(2).X = B1_after_X(9)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(2).Y = B1_after_Y(9)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(2).Z = B1_after_Z(9)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(3).X = B1_after_X2(9)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(3).Y = B1_after_Y2(9)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(3).Z = B1_after_Z2(9)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(4).X = B1_after_X2(1)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(4).Y = B1_after_Y2(1)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(4).Z = B1_after_Z2(1)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(5).X = B1_after_X(5)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(5).Y = B1_after_Y(5)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(5).Z = B1_after_Z(5)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(6).X = B1_after_X(6)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(6).Y = B1_after_Y(6)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(6).Z = B1_after_Z(6)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(7).X = B1_after_X2(6)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(7).Y = B1_after_Y2(6)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(7).Z = B1_after_Z2(6)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(8).X = B1_after_X2(5)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(8).Y = B1_after_Y2(5)
                        PolygonArrayNew(PolyNo).SolidN(3).XYZ(8).Z = B1_after_Z2(5)

                        ' HX1, HY1 and Max_Z3 are the mean of piece 3's first face; HX2, HY2 and
                        ' Max_Z5 that of its second face. HX1 and HY1 are also returned.
                        HX1 = 0
                        HY1 = 0
                        Max_Z3 = 0
                        ' Piece 3's first face is points 1 and 9 and their offset partners, and
                        ' its second face is points 5 and 6 and theirs. The centres therefore
                        ' measure the run across the last piece.
                        For J = 1 To 4
                            HX1 = HX1 + PolygonArrayNew(PolyNo).SolidN(3).XYZ(J).X
                            HY1 = HY1 + PolygonArrayNew(PolyNo).SolidN(3).XYZ(J).Y
                            Max_Z3 = Max_Z3 + PolygonArrayNew(PolyNo).SolidN(3).XYZ(J).Z
                        Next J
                        HX1 = HX1 / 4
                        HY1 = HY1 / 4
                        Max_Z3 = Max_Z3 / 4
                        '中心計算
                        HX2 = 0
                        HY2 = 0
                        Max_Z5 = 0
                        For J = 5 To 8
                            HX2 = HX2 + PolygonArrayNew(PolyNo).SolidN(3).XYZ(J).X
                            HY2 = HY2 + PolygonArrayNew(PolyNo).SolidN(3).XYZ(J).Y
                            Max_Z5 = Max_Z5 + PolygonArrayNew(PolyNo).SolidN(3).XYZ(J).Z
                        Next J
                        HX2 = HX2 / 4
                        HY2 = HY2 / 4
                        Max_Z5 = Max_Z5 / 4
                        '中心部分計算
                        L1 = HX2 - HX1
                        L2 = HY2 - HY1
                        ' Exactly one flag is set. A plan X offset within 1e-5 means a vertical
                        ' run (Up or Down by the sign of L2); otherwise Right or Left by the sign
                        ' of L1. Example: L1 = 0.000003 and L2 = -50 sets DownFlag. L1 and L2 are
                        ' made absolute only after this test.
                        If Math.Abs(L1) < 0.00001 Then
                            If L2 >= 0 Then
                                UpFlag = True
                            Else
                                DownFlag = True
                            End If
                        Else
                            If L1 >= 0 Then
                                RightFlag = True
                            Else
                                LeftFlag = True
                            End If
                        End If
                        ' Only absolute values leave through L1 and L2, so the sign of the run
                        ' survives only in the direction flags.
                        L1 = Math.Abs(L1)
                        L2 = Math.Abs(L2)
                        Dist = Math.Sqrt((A_after_X1(5) - A_after_X1(6)) ^ 2 + (A_after_Y1(5) - A_after_Y1(6)) ^ 2)
                        ' The cut length 5-6 replaces the section size lying along the face: SizeX
                        ' for Jbuzai 1 or 2, SizeY for 3 or 4. The other size stays Dx or Dy.
                        If (Jbuzai = 1) Or (Jbuzai = 2) Then
                            SizeX = Dist
                            SizeY = Dy
                        Else
                            SizeX = Dx
                            SizeY = Dist
                        End If

                        ' L3 is the gap from point 7 to G(2); L4 is the gap from point 1 to point
                        ' 8.
                        Dist = Math.Sqrt((A_after_X1(7) - G(2).X) ^ 2 + (A_after_Y1(7) - G(2).Y) ^ 2)
                        L3 = Dist
                        Dist = Math.Sqrt((A_after_X1(1) - A_after_X1(8)) ^ 2 + (A_after_Y1(1) - A_after_Y1(8)) ^ 2)
                        L4 = Dist

                    ElseIf Fileflag = 2 Then
                        ' Fileflag 2 writes no solids, so SolidNum stays 1. The write-back at the
                        ' end restores the entry from Buzai, rebuilt corners included. Every
                        ' result of this branch leaves through the ByRef arguments.
                        HX1 = 0
                        HY1 = 0
                        Max_Z3 = 0
                        ' Fileflag 2 measures from the face through points 10 and 11 to the face
                        ' through points 5 and 6.
                        HX1 = HX1 + B1_after_X(10)
                        HY1 = HY1 + B1_after_Y(10)
                        Max_Z3 = Max_Z3 + B1_after_Z(10)

                        HX1 = HX1 + B1_after_X(11)
                        HY1 = HY1 + B1_after_Y(11)
                        Max_Z3 = Max_Z3 + B1_after_Z(11)

                        HX1 = HX1 + B1_after_X2(10)
                        HY1 = HY1 + B1_after_Y2(10)
                        Max_Z3 = Max_Z3 + B1_after_Z2(10)

                        HX1 = HX1 + B1_after_X2(11)
                        HY1 = HY1 + B1_after_Y2(11)
                        Max_Z3 = Max_Z3 + B1_after_Z2(11)

                        HX1 = HX1 / 4
                        HY1 = HY1 / 4
                        Max_Z3 = Max_Z3 / 4
                        '中心計算
                        HX2 = 0
                        HY2 = 0
                        Max_Z5 = 0

                        HX2 = HX2 + B1_after_X(5)
                        HY2 = HY2 + B1_after_Y(5)
                        Max_Z5 = Max_Z5 + B1_after_Z(5)

                        HX2 = HX2 + B1_after_X(6)
                        HY2 = HY2 + B1_after_Y(6)
                        Max_Z5 = Max_Z5 + B1_after_Z(6)

                        HX2 = HX2 + B1_after_X2(6)
                        HY2 = HY2 + B1_after_Y2(6)
                        Max_Z5 = Max_Z5 + B1_after_Z2(6)

                        HX2 = HX2 + B1_after_X2(5)
                        HY2 = HY2 + B1_after_Y2(5)
                        Max_Z5 = Max_Z5 + B1_after_Z2(5)

                        HX2 = HX2 / 4
                        HY2 = HY2 / 4
                        Max_Z5 = Max_Z5 / 4

                        '中心部分計算
                        L1 = HX2 - HX1
                        L2 = HY2 - HY1
                        If Math.Abs(L1) < 0.00001 Then
                            If L2 >= 0 Then
                                UpFlag = True
                            Else
                                DownFlag = True
                            End If
                        Else
                            If L1 >= 0 Then
                                RightFlag = True
                            Else
                                LeftFlag = True
                            End If
                        End If
                        L1 = Math.Abs(L1)
                        L2 = Math.Abs(L2)
                        Dist = Math.Sqrt((A_after_X1(5) - A_after_X1(6)) ^ 2 + (A_after_Y1(5) - A_after_Y1(6)) ^ 2)
                        If (Jbuzai = 1) Or (Jbuzai = 2) Then
                            SizeX = Dist
                            SizeY = Dy
                        Else
                            SizeX = Dx
                            SizeY = Dist
                        End If
                        ' Here Dx or Dy itself is replaced by the length 10-11, so the caller
                        ' receives a changed section size.
                        Dist = Math.Sqrt((A_after_X1(10) - A_after_X1(11)) ^ 2 + (A_after_Y1(10) - A_after_Y1(11)) ^ 2)
                        If (Jbuzai = 1) Or (Jbuzai = 2) Then
                            Dx = Dist
                        Else
                            Dy = Dist
                        End If

                        ' Under Fileflag 2, L4 is the gap from point 1 to G(1), whereas Fileflag 1
                        ' measures point 1 to point 8.
                        Dist = Math.Sqrt((A_after_X1(1) - G(1).X) ^ 2 + (A_after_Y1(1) - G(1).Y) ^ 2)
                        L4 = Dist
                        L3 = 0
                    ElseIf (Fileflag = 12) Or (Fileflag = 13) Or (Fileflag = 14) Then
                        ' For 12 and 13 the first centre is the mean of points 1 to 4 of entry
                        ' fileflag2's first solid, not a face of this member. The second centre is
                        ' the face through points 10 and 11.
                        If (Fileflag = 12) Or (Fileflag = 13) Then
                            HX1 = 0
                            HY1 = 0
                            Max_Z3 = 0
                            For J = 1 To 4
                                ' fileflag2 indexes another entry of PolygonArrayNew. Its solid 1
                                ' must hold at least 4 points here and 8 for Fileflag 14.
                                HX1 = HX1 + PolygonArrayNew(fileflag2).SolidN(1).XYZ(J).X
                                HY1 = HY1 + PolygonArrayNew(fileflag2).SolidN(1).XYZ(J).Y
                                Max_Z3 = Max_Z3 + PolygonArrayNew(fileflag2).SolidN(1).XYZ(J).Z
                            Next J
                            HX1 = HX1 / 4
                            HY1 = HY1 / 4
                            Max_Z3 = Max_Z3 / 4

                            HX2 = 0
                            HY2 = 0
                            Max_Z5 = 0
                            HX2 = HX2 + B1_after_X(10)
                            HY2 = HY2 + B1_after_Y(10)
                            Max_Z5 = Max_Z5 + B1_after_Z(10)

                            HX2 = HX2 + B1_after_X(11)
                            HY2 = HY2 + B1_after_Y(11)
                            Max_Z5 = Max_Z5 + B1_after_Z(11)

                            HX2 = HX2 + B1_after_X2(10)
                            HY2 = HY2 + B1_after_Y2(10)
                            Max_Z5 = Max_Z5 + B1_after_Z2(10)

                            HX2 = HX2 + B1_after_X2(11)
                            HY2 = HY2 + B1_after_Y2(11)
                            Max_Z5 = Max_Z5 + B1_after_Z2(11)

                            HX2 = HX2 / 4
                            HY2 = HY2 / 4
                            Max_Z5 = Max_Z5 / 4
                            L1 = HX2 - HX1
                            L2 = HY2 - HY1
                        ElseIf Fileflag = 14 Then
                            ' Fileflag 14 takes both centres from this member. The second centre
                            ' is the face through points 10 and 11, and the first is the face
                            ' through points 9 and 1.
                            HX2 = 0
                            HY2 = 0
                            Max_Z5 = 0

                            HX2 = HX2 + B1_after_X(10)
                            HY2 = HY2 + B1_after_Y(10)
                            Max_Z5 = Max_Z5 + B1_after_Z(10)

                            HX2 = HX2 + B1_after_X(11)
                            HY2 = HY2 + B1_after_Y(11)
                            Max_Z5 = Max_Z5 + B1_after_Z(11)

                            HX2 = HX2 + B1_after_X2(10)
                            HY2 = HY2 + B1_after_Y2(10)
                            Max_Z5 = Max_Z5 + B1_after_Z2(10)

                            HX2 = HX2 + B1_after_X2(11)
                            HY2 = HY2 + B1_after_Y2(11)
                            Max_Z5 = Max_Z5 + B1_after_Z2(11)
                            HX2 = HX2 / 4
                            HY2 = HY2 / 4
                            Max_Z5 = Max_Z5 / 4
                            HX1 = 0
                            HY1 = 0
                            Max_Z3 = 0

                            HX1 = HX1 + B1_after_X(9)
                            HY1 = HY1 + B1_after_Y(9)
                            Max_Z3 = Max_Z3 + B1_after_Z(9)

                            HX1 = HX1 + B1_after_X(1)
                            HY1 = HY1 + B1_after_Y(1)
                            Max_Z3 = Max_Z3 + B1_after_Z(1)

                            HX1 = HX1 + B1_after_X2(9)
                            HY1 = HY1 + B1_after_Y2(9)
                            Max_Z3 = Max_Z3 + B1_after_Z2(9)

                            HX1 = HX1 + B1_after_X2(1)
                            HY1 = HY1 + B1_after_Y2(1)
                            Max_Z3 = Max_Z3 + B1_after_Z2(1)

                            HX1 = HX1 / 4
                            HY1 = HY1 / 4
                            Max_Z3 = Max_Z3 / 4

                            L1 = HX2 - HX1
                            L2 = HY2 - HY1
                        End If
                        ' The direction flags are taken from the signed runs before L1 and L2 are
                        ' cleared or made absolute.
                        If Math.Abs(L1) < 0.00001 Then
                            If L2 >= 0 Then
                                UpFlag = True
                            Else
                                DownFlag = True
                            End If
                        Else
                            If L1 >= 0 Then
                                RightFlag = True
                            Else
                                LeftFlag = True
                            End If
                        End If
                        ' For 12 and 13 only the flags carry the direction; L1 and L2 come back as
                        ' 0.
                        If Fileflag = 14 Then
                            L1 = Math.Abs(L1)
                            L2 = Math.Abs(L2)
                        Else
                            L1 = 0
                            L2 = 0
                        End If

                        ' Fileflag 14 returns the 5-6 cut as the section size along the face and
                        ' the 1-8 gap as L4. These are the same lengths Fileflag 1 returns.
                        If Fileflag = 14 Then
                            Dist = Math.Sqrt((A_after_X1(5) - A_after_X1(6)) ^ 2 + (A_after_Y1(5) - A_after_Y1(6)) ^ 2)
                            If (Jbuzai = 1) Or (Jbuzai = 2) Then
                                SizeX = Dist
                                SizeY = Dy
                            Else
                                SizeX = Dx
                                SizeY = Dist
                            End If
                            Dist = Math.Sqrt((A_after_X1(1) - A_after_X1(8)) ^ 2 + (A_after_Y1(1) - A_after_Y1(8)) ^ 2)
                            L4 = Dist
                            ' zure is the gap from point 1 to G(1), the same length that Fileflag
                            ' 2 returns as L4.
                            zure = Math.Sqrt((A_after_X1(1) - G(1).X) ^ 2 + (A_after_Y1(1) - G(1).Y) ^ 2)

                            ' Max_Z3 and Max_Z5 are recomputed here from entry fileflag2's two
                            ' faces. This replaces the face-centre heights worked out above for
                            ' this member.
                            Max_Z3 = 0
                            For J = 1 To 4
                                Max_Z3 = Max_Z3 + PolygonArrayNew(fileflag2).SolidN(1).XYZ(J).Z
                            Next J
                            Max_Z3 = Max_Z3 / 4

                            Max_Z5 = 0
                            For J = 5 To 8
                                Max_Z5 = Max_Z5 + PolygonArrayNew(fileflag2).SolidN(1).XYZ(J).Z
                            Next J
                            Max_Z5 = Max_Z5 / 4

                            ' L3 is the height between fileflag2's two faces less zure and L4.
                            ' Example: faces at 0 and 3000, zure 150 and L4 500 give L3 = 2350.
                            L3 = Max_Z5 - Max_Z3 - zure - L4
                        ElseIf Fileflag = 13 Then
                            ' Under Fileflag 13 the section size along the face is the 1-9 length
                            ' rather than the 5-6 cut.
                            Dist = Math.Sqrt((A_after_X1(1) - A_after_X1(9)) ^ 2 + (A_after_Y1(1) - A_after_Y1(9)) ^ 2)
                            If (Jbuzai = 1) Or (Jbuzai = 2) Then
                                SizeX = Dist
                                SizeY = Dy
                            Else
                                SizeX = Dx
                                SizeY = Dist
                            End If
                            Dist = Math.Sqrt((A_after_X1(1) - A_after_X1(8)) ^ 2 + (A_after_Y1(1) - A_after_Y1(8)) ^ 2)
                            L4 = Dist
                            L3 = 0
                        ElseIf Fileflag = 12 Then
                            ' Under Fileflag 12 the section size along the face is the 10-11
                            ' length, and L4 runs from point 11 to point 8.
                            Dist = Math.Sqrt((A_after_X1(10) - A_after_X1(11)) ^ 2 + (A_after_Y1(10) - A_after_Y1(11)) ^ 2)
                            If (Jbuzai = 1) Or (Jbuzai = 2) Then
                                SizeX = Dist
                                SizeY = Dy
                            Else
                                SizeX = Dx
                                SizeY = Dist
                            End If
                            Dist = Math.Sqrt((A_after_X1(11) - A_after_X1(8)) ^ 2 + (A_after_Y1(11) - A_after_Y1(8)) ^ 2)
                            L4 = Dist
                            L3 = 0
                        End If
                    ElseIf (Fileflag = 3) Or (Fileflag = 4) Then
                        ' Fileflag 3 and 4 also write no solids. They use the same two face
                        ' centres as Fileflag 2: the face through points 10 and 11, and the face
                        ' through points 5 and 6.
                        HX1 = 0
                        HY1 = 0
                        Max_Z3 = 0
                        HX1 = HX1 + B1_after_X(10)
                        HY1 = HY1 + B1_after_Y(10)
                        Max_Z3 = Max_Z3 + B1_after_Z(10)

                        HX1 = HX1 + B1_after_X(11)
                        HY1 = HY1 + B1_after_Y(11)
                        Max_Z3 = Max_Z3 + B1_after_Z(11)

                        HX1 = HX1 + B1_after_X2(10)
                        HY1 = HY1 + B1_after_Y2(10)
                        Max_Z3 = Max_Z3 + B1_after_Z2(10)

                        HX1 = HX1 + B1_after_X2(11)
                        HY1 = HY1 + B1_after_Y2(11)
                        Max_Z3 = Max_Z3 + B1_after_Z2(11)

                        HX1 = HX1 / 4
                        HY1 = HY1 / 4
                        Max_Z3 = Max_Z3 / 4
                        '中心計算
                        HX2 = 0
                        HY2 = 0
                        Max_Z5 = 0

                        HX2 = HX2 + B1_after_X(5)
                        HY2 = HY2 + B1_after_Y(5)
                        Max_Z5 = Max_Z5 + B1_after_Z(5)

                        HX2 = HX2 + B1_after_X(6)
                        HY2 = HY2 + B1_after_Y(6)
                        Max_Z5 = Max_Z5 + B1_after_Z(6)

                        HX2 = HX2 + B1_after_X2(6)
                        HY2 = HY2 + B1_after_Y2(6)
                        Max_Z5 = Max_Z5 + B1_after_Z2(6)

                        HX2 = HX2 + B1_after_X2(5)
                        HY2 = HY2 + B1_after_Y2(5)
                        Max_Z5 = Max_Z5 + B1_after_Z2(5)

                        HX2 = HX2 / 4
                        HY2 = HY2 / 4
                        Max_Z5 = Max_Z5 / 4

                        '中心部分計算
                        L1 = HX2 - HX1
                        L2 = HY2 - HY1
                        If Math.Abs(L1) < 0.00001 Then
                            If L2 >= 0 Then
                                UpFlag = True
                            Else
                                DownFlag = True
                            End If
                        Else
                            If L1 >= 0 Then
                                RightFlag = True
                            Else
                                LeftFlag = True
                            End If
                        End If
                        L1 = Math.Abs(L1)
                        L2 = Math.Abs(L2)
                        Dist = Math.Sqrt((A_after_X1(5) - A_after_X1(6)) ^ 2 + (A_after_Y1(5) - A_after_Y1(6)) ^ 2)
                        If (Jbuzai = 1) Or (Jbuzai = 2) Then
                            ' Fileflag 3 and 4 return the cut length through Dx or Dy, with SizeX,
                            ' SizeY, L3 and L4 all zero.
                            Dx = Dist
                        Else
                            Dy = Dist
                        End If
                        SizeX = 0
                        SizeY = 0
                        L3 = 0
                        L4 = 0
                    End If
                ' Jbuzai 5 lifts the lower face by BraceWidth along +Z: solid 1 spans the original
                ' points 1-4 to the lifted ones, solid 2 the lifted ones to the original 5-8.
                ' SizeX, SizeY, L4 and the four flags are left as passed in.
                Case 5
                    For I = 1 To 4
                        KIJYU_X = Buzai.SolidN(1).XYZ(I).X
                        Kijyu_Y = Buzai.SolidN(1).XYZ(I).Y
                        KIJYU_Z = Buzai.SolidN(1).XYZ(I).Z
                        Dist = BraceWidth
                        Call CalcMove3D(KIJYU_X, Kijyu_Y, KIJYU_Z, 0, 0, 0, 0, 0, 1, Dist, B1_after_X(I), B1_after_Y(I), B1_after_Z(I))
                    Next I
                    ' L3 returns the lift height itself. L1 and L2 are worked out from the face
                    ' centres further down.
                    L3 = BraceWidth
                    PolygonArrayNew(PolyNo).SolidNum = 2
                    ReDim PolygonArrayNew(PolyNo).SolidN(2)
                    PolygonArrayNew(PolyNo).SolidN(1).PointFlag = Buzai.SolidN(1).PointFlag
                    PolygonArrayNew(PolyNo).SolidN(1).PointNum = 8
                    PolygonArrayNew(PolyNo).SolidN(1).PointNot = Buzai.SolidN(1).PointNot
                    ReDim PolygonArrayNew(PolyNo).SolidN(1).XYZ(8)
                    ' Solid 1 keeps the original points 1 to 4 and takes the lifted copies as its
                    ' points 5 to 8. Solid 2 begins on those same lifted points, so the two pieces
                    ' share that face.
                    For I = 1 To 4
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).X = Buzai.SolidN(1).XYZ(I).X
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).Y = Buzai.SolidN(1).XYZ(I).Y
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).Z = Buzai.SolidN(1).XYZ(I).Z
                    Next I
                    For I = 5 To 8
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).X = B1_after_X(I - 4)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).Y = B1_after_Y(I - 4)
                        PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).Z = B1_after_Z(I - 4)
                    Next I

                    PolygonArrayNew(PolyNo).SolidN(2).PointFlag = Buzai.SolidN(1).PointFlag
                    PolygonArrayNew(PolyNo).SolidN(2).PointNum = 8
                    PolygonArrayNew(PolyNo).SolidN(2).PointNot = Buzai.SolidN(1).PointNot
                    ReDim PolygonArrayNew(PolyNo).SolidN(2).XYZ(8)
                    For I = 1 To 4
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).X = B1_after_X(I)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).Y = B1_after_Y(I)
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).Z = B1_after_Z(I)
                    Next I
                    For I = 5 To 8
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).X = Buzai.SolidN(1).XYZ(I).X
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).Y = Buzai.SolidN(1).XYZ(I).Y
                        PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).Z = Buzai.SolidN(1).XYZ(I).Z
                    Next I
                    ' HX1 and HY1 are the centre of the original points 1 to 4, and HX2 and HY2
                    ' the centre of the original points 5 to 8. Example: a start face centred on
                    ' (0, 0) and a far face centred on (300, -400) give L1 = 300 and L2 = -400.
                    HX1 = 0
                    HY1 = 0
                    Max_Z3 = 0
                    For I = 1 To 4
                        HX1 = HX1 + PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).X
                        HY1 = HY1 + PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).Y
                        Max_Z3 = Max_Z3 + PolygonArrayNew(PolyNo).SolidN(1).XYZ(I).Z
                    Next I
                    HX1 = HX1 / 4
                    HY1 = HY1 / 4
                    Max_Z3 = Max_Z3 / 4
                    '中心計算
                    HX2 = 0
                    HY2 = 0
                    Max_Z5 = 0
                    For I = 5 To 8
                        HX2 = HX2 + PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).X
                        HY2 = HY2 + PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).Y
                        Max_Z5 = Max_Z5 + PolygonArrayNew(PolyNo).SolidN(2).XYZ(I).Z
                    Next I
                    HX2 = HX2 / 4
                    HY2 = HY2 / 4
                    Max_Z5 = Max_Z5 / 4
                    '中心部分計算
                    L1 = HX2 - HX1
                    L2 = HY2 - HY1
                    ' Sin_rev turns Fileflag 5 into 0 but, unlike the Jbuzai 1 to 4 path, does not
                    ' return early.
                    If Sin_rev Then
                        Fileflag = 0
                    Else
                        Fileflag = 5
                    End If
            End Select
        End If
    End If
    ' The counts are equal whenever nothing was split, for example with KEIJYO Ⅲ, a member already
    ' holding more than one solid, a Jbuzai outside 1 to 5, or Fileflag 0, 2, 3, 4 or 12 to 14.
    ' The entry is then rebuilt from Buzai, so the rectangle corners written above replace solid
    ' 1's stored X and Y. After a split into three or two pieces the counts differ, and the new
    ' solids are kept.
    If PolygonArrayNew(PolyNo).SolidNum = Buzai.SolidNum Then
    PolygonArrayNew(PolyNo).SolidNum = Buzai.SolidNum
    ' ReDim without Preserve drops every old solid before the copy, so the entry ends with exactly
    ' Buzai's solids and point counts.
    ReDim PolygonArrayNew(PolyNo).SolidN(Buzai.SolidNum)
    For I = 1 To Buzai.SolidNum
        PolygonArrayNew(PolyNo).SolidN(I).PointNum = Buzai.SolidN(I).PointNum
        PolygonArrayNew(PolyNo).SolidN(I).PointFlag = Buzai.SolidN(I).PointFlag
        PolygonArrayNew(PolyNo).SolidN(I).PointNot = Buzai.SolidN(I).PointNot
        ReDim PolygonArrayNew(PolyNo).SolidN(I).XYZ(PolygonArrayNew(PolyNo).SolidN(I).PointNum)
        For J = 1 To PolygonArrayNew(PolyNo).SolidN(I).PointNum
            PolygonArrayNew(PolyNo).SolidN(I).XYZ(J).X = Buzai.SolidN(I).XYZ(J).X
            PolygonArrayNew(PolyNo).SolidN(I).XYZ(J).Y = Buzai.SolidN(I).XYZ(J).Y
            PolygonArrayNew(PolyNo).SolidN(I).XYZ(J).Z = Buzai.SolidN(I).XYZ(J).Z
        Next J
    Next I
    End If
    Return True
End Function

End Class
