' Static 2D and 3D geometry helpers: rotating and moving points, intersecting lines, circles, arcs
' and planes, building plane equations, fitting a circle through three points, clipping segments
' to a rectangle, and measuring distances and angles. Several routines build on others here: the
' circle intersection uses PointPointDegree360, the three-point circle uses LinePointDist and
' LinePointDistArea, CircleAreaBox uses Rotate, CalcZpoint uses CalcDistance, and
' LineCircleCrossPoint uses ne. CalcUVNMatrix builds a view matrix that Observation applies and
' InverseMatrix inverts; all three index from 1 and keep the translation in column 4. Arc angles
' are degrees in CalcCircleCircleCrossPoint and CircleAreaBox but radians in CircleMinMax and
' LineCircleCrossPoint. The instance methods at the end test Revit curve loops, and only constants
' are shared between calls.
#Region "Imports"
Imports System.Math
Imports App.Resources

#End Region ' Imports

''' <summary>
''' Only constants live at class level. Most members are Shared and are called as CalcFigure.Name.
''' The curve-loop methods and AreLinesIntersecting are instance members and need an object.
''' </summary>
Public Class CalcFigure
    ''' <summary>
    ''' Absolute tolerance of 1e-5. CalcCrossLinePlane uses it for its parallel test, and
    ''' LinePointDist and LinePointDistArea use it for their degenerate-line and projection tests.
    ''' PointPointDegree360 declares its own local nc of 1e-4, which hides this one.
    ''' </summary>
    Const nc As Double = 0.00001
    ''' <summary>
    ''' Absolute tolerance used by CalcCross and AreLinesIntersecting.
    ''' </summary>
    Const nd As Double = 0.000001
    ''' <summary>
    ''' 軸まわり回転
    ''' </summary>
    ''' <param name="Px">座標(x)</param>
    ''' <param name="Py">座標(y)</param>
    ''' <param name="Pz">座標(z)</param>
    ''' <param name="Lx1">直線左端点(x)</param>
    ''' <param name="Ly1">直線左端点(y)</param>
    ''' <param name="Lz1">直線左端点(z)</param>
    ''' <param name="Lx2">直線終端点(x)</param>
    ''' <param name="Ly2">直線終端点(y)</param>
    ''' <param name="Lz2">直線終端点(z)</param>
    ''' <param name="Deg">逆時計の回転角度[deg]</param>
    ''' <param name="Xx">回転後の座標(x)</param>
    ''' <param name="Yy">回転後の座標(y)</param>
    ''' <param name="Zz">回転後の座標(z)</param>
    ''' <remarks></remarks>
    Public Shared Sub AxisRotate(ByVal Px As Double,
                                 ByVal Py As Double,
                                 ByVal Pz As Double,
                                 ByVal Lx1 As Double,
                                 ByVal Ly1 As Double,
                                 ByVal Lz1 As Double,
                                 ByVal Lx2 As Double,
                                 ByVal Ly2 As Double,
                                 ByVal Lz2 As Double,
                                 ByVal Deg As Double,
                                 ByRef Xx As Double,
                                 ByRef Yy As Double,
                                 ByRef Zz As Double)

        ' Rotates P about the infinite line through L1 and L2 with the axis-angle rotation matrix.
        ' The point is shifted so L1 sits at the origin, rotated about the unit axis, then shifted
        ' back. Positive Deg turns counterclockwise when looking from L2 back towards L1. Example:
        ' axis (0,0,0)→(0,0,1), P=(1,0,0) and Deg=90 give Cos=0, Sin=1 and the result (0,1,0).
        Dim Qx As Double
        Dim Qy As Double
        Dim Qz As Double

        Dim Rad As Double
        Dim Sin As Double
        Dim Cos As Double
        Dim Dx As Double
        Dim Dy As Double
        Dim Dz As Double
        Dim Ux As Double
        Dim Uy As Double
        Dim Uz As Double
        Dim D As Double

        Qx = Px
        Qy = Py
        Qz = Pz

        ' Atan(1)*4 is π, so Rad is the degrees-to-radians factor π/180.
        Rad = Math.Atan(1.0#) * 4.0# / 180.0#
        Sin = Math.Sin(Deg * Rad)
        Cos = Math.Cos(Deg * Rad)

        Dx = Px - Lx1
        Dy = Py - Ly1
        Dz = Pz - Lz1
        Ux = Lx2 - Lx1
        Uy = Ly2 - Ly1
        Uz = Lz2 - Lz1
        ' The matrix terms below assume a unit axis, so the direction is divided by its length; L1
        ' and L2 therefore have to be distinct points.
        D = System.Math.Sqrt(Ux * Ux + Uy * Uy + Uz * Uz)
        Ux = Ux / D
        Uy = Uy / D
        Uz = Uz / D

        ' Each output is one row of the rotation matrix dotted with (Dx,Dy,Dz). Diagonal terms
        ' have the form u²(1−cos)+cos, and off-diagonal terms have the form uᵢuⱼ(1−cos) ± uₖ·sin.
        Qx = Dx * (Ux * Ux * (1.0 - Cos) + Cos) + Dy * (Uy * Ux * (1.0 - Cos) - Uz * Sin) + Dz * (Uz * Ux * (1.0 - Cos) + Uy * Sin)
        Qy = Dx * (Ux * Uy * (1.0 - Cos) + Uz * Sin) + Dy * (Uy * Uy * (1.0 - Cos) + Cos) + Dz * (Uz * Uy * (1.0 - Cos) - Ux * Sin)
        Qz = Dx * (Ux * Uz * (1.0 - Cos) - Uy * Sin) + Dy * (Uy * Uz * (1.0 - Cos) + Ux * Sin) + Dz * (Uz * Uz * (1.0 - Cos) + Cos)

        ' Adding L1 back undoes the earlier shift, so points lying on the axis come out unchanged.
        Qx = Qx + Lx1
        Qy = Qy + Ly1
        Qz = Qz + Lz1

        Xx = Qx
        Yy = Qy
        Zz = Qz
    End Sub

    ''' <summary>
    ''' 円と円の交点（円弧数限定）
    ''' </summary>
    ''' <param name="Cx1">中心座標(x)                   </param>
    ''' <param name="Cy1">中心座標(y)                   </param>
    ''' <param name="Cr1">半径                         </param>
    ''' <param name="Rs1">開始角度                     </param>
    ''' <param name="Re1">終了角度                     </param>
    ''' <param name="Cx2">中心座標(x)                   </param>
    ''' <param name="Cy2">中心座標(y)                   </param>
    ''' <param name="Cr2">半径                         </param>
    ''' <param name="Rs2">開始角度                     </param>
    ''' <param name="Re2">終了角度                     </param>
    ''' <param name="X1">交点座標(x)                  </param>
    ''' <param name="Y1">交点座標(y)                  </param>
    ''' <param name="X2">交点座標(x)                  </param>
    ''' <param name="Y2">交点座標(y)                  </param>
    ''' <returns>判定    2/1/0(X1,Y1,X2,Y2/X1,Y1(/X2,Y2)/無し)</returns>
    ''' <remarks></remarks>
    Public Shared Function CalcCircleCircleCrossPoint(ByVal Cx1 As Double, Cy1 As Double, Cr1 As Double, Rs1 As Double, Re1 As Double,
                                                      ByVal Cx2 As Double, Cy2 As Double, Cr2 As Double, Rs2 As Double, Re2 As Double,
                                                      ByRef X1 As Double, ByRef Y1 As Double,
                                                      ByRef X2 As Double, ByRef Y2 As Double) As Integer

        ' Local tolerance of 1e-4 that hides the class constant nd (1e-6) for this whole function.
        ' It governs the concentric test, the near-vertical centre line and the tangent test.
        Dim nd = 0.0001
        Dim dst As Double
        Dim Ratio As Double
        Dim dA As Double
        Dim dR As Double
        Dim dX As Double
        Dim dY As Double
        Dim dq As Double

        Dim flg1 As Boolean
        Dim flg2 As Boolean

        flg1 = False
        flg2 = False

        ' Assigning to the function name sets the return value. The result stays 0 when the
        ' centres coincide, the circles are apart or nested, or a radius is zero; in those cases
        ' X1..Y2 are not written.
        CalcCircleCircleCrossPoint = 0
        dst = 0
        Ratio = 0     '中心線から交点までの距離
        dA = 0
        dR = 0
        dX = 0
        dY = 0
        dq = 0
        dst = Math.Sqrt((Cx1 - Cx2) ^ 2 + (Cy1 - Cy2) ^ 2)
        If (Math.Abs(Cx1 - Cx2) < nd) And (Math.Abs(Cy1 - Cy2) < nd) Then
        Else
            ' Two circles meet only when the centre distance lies between |Cr1−Cr2| and Cr1+Cr2.
            ' The two equalities are the tangent cases.
            If (dst <= Cr1 + Cr2) And (dst >= Math.Abs(Cr1 - Cr2)) And (Cr1 * Cr2 <> 0.0) Then
                ' Law of cosines at centre 1: Ratio is the cosine of the angle between the centre
                ' line and the line to a crossing point. Example: C1=(0,0), Cr1=5, C2=(8,0), Cr2=5
                ' give dst=8 and Ratio=(25+64−25)/(2·5·8)=0.8. That makes dR=0.6 and dA≈36.87°, so
                ' the points are (4,3) and (4,−3).
                Ratio = (Cr1 ^ 2 + dst ^ 2 - Cr2 ^ 2) / (2 * Cr1 * dst)
                ' A Ratio of exactly 0 gives a right angle, dA = 90°. dst is positive here.
                If dst > 0 Then
                    dR = Math.Sqrt(1 - Ratio ^ 2)
                    dA = Math.Atan2(dR, Ratio)
                    ' Atan2 returns values in [0, π], so the obtuse angle is kept directly:
                    ' Ratio = -0.6 gives dA ≈ 126.87°.
                    dX = Cx2 - Cx1
                    dY = Cy2 - Cy1
                    ' dq is the direction from centre 1 to centre 2 in radians. Atan gives values
                    ' in (−π/2, π/2), and π is added when dX is negative. A centre line within nd
                    ' of vertical is set to π/2 or 3π/2 by the sign of dY.
                    If Math.Abs(dX) > nd Then
                        dq = Math.Atan(dY / dX)
                        If dX < 0 Then
                            dq = dq + Math.PI
                        End If
                    Else
                        If dY > 0 Then
                            dq = Math.PI / 2
                        End If
                        If dY < 0 Then
                            dq = (3 * Math.PI) / 2
                        End If
                    End If
                    ' The two candidates sit at dq ± dA on circle 1, mirrored about the centre
                    ' line.
                    X1 = Cx1 + Cr1 * Math.Cos(dq + dA)
                    Y1 = Cy1 + Cr1 * Math.Sin(dq + dA)
                    X2 = Cx1 + Cr1 * Math.Cos(dq - dA)
                    Y2 = Cy1 + Cr1 * Math.Sin(dq - dA)

                    ' Candidates closer than nd in both axes form a single tangent point, so only
                    ' the first one is kept.
                    If (Math.Abs(X1 - X2) < nd) And (Math.Abs(Y1 - Y2) < nd) Then
                        flg1 = True
                        flg2 = False
                    Else
                        flg1 = True
                        flg2 = True
                    End If

                    ' Arc test for candidate 1 on arc 1. Rs and Re are degrees as measured by
                    ' PointPointDegree360 from the centre, and Rs=Re=0 means a full circle, which
                    ' skips the test. When Rs > Re the arc wraps through 0°, so an angle passes if
                    ' it is at least Rs or at most Re: with Rs=300 and Re=60, 10° passes and 180°
                    ' fails. A failing test clears the flag; each GoTo only skips that clearing.
                    If flg1 Then
                        '範囲チェック
                        If Rs1 = 0.0 And Re1 = 0.0 Then
                            GoTo LABEL_0
                        End If
                        ' dst is reused here to hold the angle of the point around the centre, in
                        ' the range [0, 360).
                        dst = PointPointDegree360(Cx1, Cy1, X1, Y1)
                        If Rs1 > Re1 Then
                            If Rs1 <= dst And dst <= 360.0 Then GoTo LABEL_0
                            If 0.0 <= dst And dst <= Re1 Then GoTo LABEL_0
                        Else
                            If Rs1 <= dst And dst <= Re1 Then GoTo LABEL_0
                        End If
                        flg1 = False
LABEL_0:
                    End If

                    ' Candidate 1 must also lie on arc 2, measured about centre 2.
                    If flg1 Then
                        '範囲チェック
                        If Rs2 = 0.0 And Re2 = 0.0 Then
                            GoTo LABEL_2
                        End If
                        dst = PointPointDegree360(Cx2, Cy2, X1, Y1)
                        If Rs2 > Re2 Then
                            If Rs2 <= dst And dst <= 360.0 Then GoTo LABEL_2
                            If 0.0 <= dst And dst <= Re2 Then GoTo LABEL_2
                        Else
                            If Rs2 <= dst And dst <= Re2 Then GoTo LABEL_2
                        End If
                        flg1 = False
LABEL_2:
                    End If

                    ' The same two tests apply to candidate 2. If it fails arc 1, the jump to
                    ' LABEL_4 skips the arc-2 test, since the flag is already cleared.
                    If flg2 Then
                        '範囲チェック
                        If Rs1 = 0.0 And Re1 = 0.0 Then
                            GoTo LABEL_3
                        End If
                        dst = PointPointDegree360(Cx1, Cy1, X2, Y2)
                        If Rs1 > Re1 Then
                            If Rs1 <= dst And dst <= 360.0 Then GoTo LABEL_3
                            If 0.0 <= dst And dst <= Re1 Then GoTo LABEL_3
                        Else
                            If Rs1 <= dst And dst <= Re1 Then GoTo LABEL_3
                        End If
                        flg2 = False
                        GoTo LABEL_4
LABEL_3:
                    End If

                    If flg2 Then
                        '範囲チェック
                        If Rs2 = 0.0 And Re2 = 0.0 Then
                            GoTo LABEL_5
                        End If
                        dst = PointPointDegree360(Cx2, Cy2, X2, Y2)
                        If Rs2 > Re2 Then
                            If Rs2 <= dst And dst <= 360.0 Then GoTo LABEL_5
                            If 0.0 <= dst And dst <= Re2 Then GoTo LABEL_5
                        Else
                            If Rs2 <= dst And dst <= Re2 Then GoTo LABEL_5
                        End If
                        flg2 = False

                    End If

LABEL_5:
LABEL_4:

                    ' The result counts the surviving candidates. When only the second survives it
                    ' is copied into X1,Y1, so a result of 1 always means X1,Y1 holds the point.
                    ' X2,Y2 keep the raw second candidate in every case that reaches here.
                    If flg1 And flg2 Then
                        CalcCircleCircleCrossPoint = 2
                    ElseIf flg1 Then
                        CalcCircleCircleCrossPoint = 1
                    ElseIf flg2 Then
                        CalcCircleCircleCrossPoint = 1
                        X1 = X2
                        Y1 = Y2
                    Else
                        CalcCircleCircleCrossPoint = 0
                    End If
                End If
            End If
        End If

        Return CalcCircleCircleCrossPoint

    End Function

    ''' <summary>
    ''' 直線と直線の交点
    ''' </summary>
    ''' <param name="Lx11">直線1の座標(x)               </param>
    ''' <param name="Ly11">直線1の座標(y)               </param>
    ''' <param name="Lx12">直線1の座標(x)               </param>
    ''' <param name="Ly12">直線1の座標(y)               </param>
    ''' <param name="Lx21">直線2の座標(x)               </param>
    ''' <param name="Ly21">直線2の座標(y)               </param>
    ''' <param name="Lx22">直線2の座標(x)               </param>
    ''' <param name="Ly22">直線2の座標(y)               </param>
    ''' <param name="Xx"> 交点(x)                     </param>
    ''' <param name="Yy"> 交点(y)                     </param>
    ''' <returns>判定(-1(平行)/0(両線分上で交差)/1(線分外で交差))</returns>
    ''' <remarks></remarks>
    Public Shared Function CalcCross(ByVal Lx11 As Double,
                                     ByVal Ly11 As Double,
                                     ByVal Lx12 As Double,
                                     ByVal Ly12 As Double,
                                     ByVal Lx21 As Double,
                                     ByVal Ly21 As Double,
                                     ByVal Lx22 As Double,
                                     ByVal Ly22 As Double,
                                     ByRef Xx As Double,
                                     ByRef Yy As Double) As Integer

        Dim Dx11 As Double
        Dim Dy11 As Double
        Dim Dx12 As Double
        Dim Dy12 As Double
        Dim Dx21 As Double
        Dim Dy21 As Double
        Dim Dx22 As Double
        Dim Dy22 As Double

        Dim ta As Double
        Dim tb As Double
        Dim tc As Double
        Dim td As Double
        Dim te As Double
        Dim tf As Double
        Dim tg As Double
        Dim th As Double
        Dim ti As Double

        Dim flg1 As Integer
        Dim flg2 As Integer


        ' Working copies. Each pair is then reordered by x, so the result does not depend on which
        ' endpoint was passed first.
        Dx11 = Lx11
        Dy11 = Ly11
        Dx12 = Lx12
        Dy12 = Ly12
        Dx21 = Lx21
        Dy21 = Ly21
        Dx22 = Lx22
        Dy22 = Ly22

        CalcCross = 0

        '直線の連続計算が防止のため並べる
        '２座標
        If Dx11 > Dx12 Then
            th = Dx11
            Dx11 = Dx12
            Dx12 = th
            ti = Dy11
            Dy11 = Dy12
            Dy12 = ti
        End If

        If Dx21 > Dx22 Then
            th = Dx21
            Dx21 = Dx22
            Dx22 = th
            ti = Dy21
            Dy21 = Dy22
            Dy22 = ti
        End If

        '＊ａ＊ｘ１　＊　ｂ＊ｙ１＋ｃ
        '＊ｄ＊ｘ２　＊　ｅ＊ｙ２＋ｆ
        'の形に変形して考える・・・傾きaと切片ｃを求めます
        ta = Dy12 - Dy11
        tb = -(Dx12 - Dx11)
        tc = Dy11 * (Dx12 - Dx11) - Dx11 * (Dy12 - Dy11)
        td = Dy22 - Dy21
        te = -(Dx22 - Dx21)
        tf = Dy21 * (Dx22 - Dx21) - Dx21 * (Dy22 - Dy21)

        ' tg is the determinant of the 2×2 system. A value near zero means parallel directions or
        ' a zero-length segment.
        tg = ta * te - td * tb
        If Math.Abs(tg) <= nd Then
            CalcCross = -1
            th = Dx11
            ti = Dy11
        Else

            'ｘ座標を求める
            th = (tb * tf - te * tc) / tg
            'ｙ座標を求める
            ti = (td * tc - ta * tf) / tg


            ' Worked example: (0,0)-(2,2) and (0,2)-(2,0) give ta=2, tb=−2, tc=0, td=−2, te=−2,
            ' tf=4 and tg=−8. Then th=(−8−0)/−8=1 and ti=(0−8)/−8=1, so the crossing is (1,1). It
            ' lies on both segments, so the result is 0.
            flg1 = 0
            flg2 = 0
            '交点が端点から離れているか線上かを判定
            ta = Math.Sqrt((Dx11 - th) * (Dx11 - th) + (Dy11 - ti) * (Dy11 - ti))
            ' The point is on segment 1 when its distances to the two ends add up to the segment
            ' length within nd. From here on, ta..tg are reused as distances and no longer hold
            ' line coefficients.
            tf = Math.Sqrt((Dx12 - th) * (Dx12 - th) + (Dy12 - ti) * (Dy12 - ti))
            td = Math.Sqrt((Dx12 - Dx11) * (Dx12 - Dx11) + (Dy12 - Dy11) * (Dy12 - Dy11))
            If Math.Abs(td - (ta + tf)) <= nd Then
                flg1 = 1
            End If

            tb = Math.Sqrt((Dx21 - th) * (Dx21 - th) + (Dy21 - ti) * (Dy21 - ti))
            tg = Math.Sqrt((Dx22 - th) * (Dx22 - th) + (Dy22 - ti) * (Dy22 - ti))
            te = Math.Sqrt((Dx22 - Dx21) * (Dx22 - Dx21) + (Dy22 - Dy21) * (Dy22 - Dy21))
            If Math.Abs(te - (tb + tg)) <= nd Then
                flg2 = 1
            End If
            If flg1 = 1 And flg2 = 1 Then
                CalcCross = 0
            Else
                CalcCross = 1
            End If
        End If

        Xx = th
        Yy = ti
        Return CalcCross

    End Function

    ''' <summary>
    ''' XYZ wrapper that uses only X and Y of the four points. The result point takes its Z from
    ''' L11, and the return code is the same −1/0/1 as in the coordinate version.
    ''' </summary>
    Public Shared Function CalcCross(L11 As Autodesk.Revit.DB.XYZ,
                                     L12 As Autodesk.Revit.DB.XYZ,
                                     L21 As Autodesk.Revit.DB.XYZ,
                                     L22 As Autodesk.Revit.DB.XYZ,
                                     ByRef c As Autodesk.Revit.DB.XYZ) As Integer

        ' Nothing for a Double is 0, so px and py start at zero until CalcCross fills them.
        Dim px As Double = Nothing
        Dim py As Double = Nothing

        CalcCross = CalcCross(L11.X, L11.Y, L12.X, L12.Y, L21.X, L21.Y, L22.X, L22.Y, px, py)
        c = New Autodesk.Revit.DB.XYZ(px, py, L11.Z)

        Return CalcCross
    End Function
    ''' <summary>
    ''' 直線と平面の交点
    ''' </summary>
    ''' <param name="Lx1">直線座標(x)</param>
    ''' <param name="Ly1">直線座標(y)</param>
    ''' <param name="Lz1">直線座標(z)</param>
    ''' <param name="Lx2">直線座標(x)</param>
    ''' <param name="Ly2">直線座標(y)</param>
    ''' <param name="Lz2">直線座標(z)</param>
    ''' <param name="Ka">平面方程式のA係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kb">平面方程式のB係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kc">平面方程式のC係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kd">平面方程式のD係数。(aX+bY+cZ+d)</param>
    ''' <param name="Xx">平面との交点(x)</param>
    ''' <param name="Yy">平面との交点(y)</param>
    ''' <param name="Zz">平面との交点(z)</param>
    ''' <returns>可否判定(0(無)/-1(有)－直線と平面の交点がない場合は、値を返しません。) </returns>
    ''' <remarks></remarks>
    Public Shared Function CalcCrossLinePlane(ByVal Lx1 As Double,
                                              ByVal Ly1 As Double,
                                              ByVal Lz1 As Double,
                                              ByVal Lx2 As Double,
                                              ByVal Ly2 As Double,
                                              ByVal Lz2 As Double,
                                              ByVal Ka As Double,
                                              ByVal Kb As Double,
                                              ByVal Kc As Double,
                                              ByVal Kd As Double,
                                              ByRef Xx As Double,
                                              ByRef Yy As Double,
                                              ByRef Zz As Double) As Integer

        Dim ux As Double
        Dim uy As Double
        Dim uz As Double
        Dim s As Double
        Dim t As Double

        ' The line is L1 + t·u with u = L2 − L1. Substituting into Ka·x + Kb·y + Kc·z + Kd = 0
        ' gives s·t = −(plane value at L1), where s is the dot product of the plane normal with u.
        ' t is not limited to [0,1], so the point may lie beyond the segment ends. Example: plane
        ' z=5 (0,0,1,−5) and line (0,0,0)-(0,0,2) give s=2 and t=5/2=2.5, so Z=5.
        ux = Lx2 - Lx1
        uy = Ly2 - Ly1
        uz = Lz2 - Lz1
        s = 0.0#
        t = 0.0#
        s = Ka * ux + Kb * uy + Kc * uz
        t = -(Ka * Lx1 + Kb * Ly1 + Kc * Lz1 + Kd)
        ' s below nc means the line runs parallel to the plane, or L1 equals L2. The function then
        ' returns 0 and leaves Xx, Yy and Zz unwritten.
        If System.Math.Abs(s) < nc Then
            CalcCrossLinePlane = 0

            Exit Function
        End If
        '交点は、平面と線分が交差する座標
        t = t / s
        'x座標
        Xx = Lx1 + ux * t
        'y座標
        Yy = Ly1 + uy * t
        'z座標
        Zz = Lz1 + uz * t
        ' −1 marks success here, whereas in CalcCross −1 means parallel lines.
        CalcCrossLinePlane = -1

        Return CalcCrossLinePlane
    End Function

    ''' <summary>
    ''' 平面の法線ベクトル
    ''' </summary>
    ''' <param name="x1">基準座標(x)</param>
    ''' <param name="y1">基準座標(y)</param>
    ''' <param name="z1">基準座標(z)</param>
    ''' <param name="x2">基準座標(x)</param>
    ''' <param name="y2">基準座標(y)</param>
    ''' <param name="z2">基準座標(z)</param>
    ''' <param name="x3">基準座標(x)</param>
    ''' <param name="y3">基準座標(y)</param>
    ''' <param name="z3">基準座標(z)</param>
    ''' <param name="px">法線の座標(x)</param>
    ''' <param name="py">法線の座標(y)</param>
    ''' <param name="pz">法線の座標(z)</param>
    ''' <remarks></remarks>
    Public Shared Sub CalcNormalPlane(ByVal x1 As Double,
ByVal y1 As Double,
ByVal z1 As Double,
ByVal x2 As Double,
ByVal y2 As Double,
ByVal z2 As Double,
ByVal x3 As Double,
ByVal y3 As Double,
ByVal z3 As Double,
ByRef px As Double,
ByRef py As Double,
ByRef pz As Double)

        ' The normal is the cross product (P2−P1)×(P3−P1) and is not normalised. Its length is
        ' twice the triangle's area, and it is zero for collinear or repeated points. Its sign
        ' follows the point order: (0,0,0),(1,0,0),(0,1,0) gives (0,0,1), and swapping the last
        ' two points gives (0,0,−1).
        Dim a1 As Double
        Dim b1 As Double
        Dim c1 As Double
        Dim a2 As Double
        Dim b2 As Double
        Dim c2 As Double

        '１～２のベクトルを求める
        a1 = x2 - x1
        b1 = y2 - y1
        c1 = z2 - z1
        '１～３のベクトルを求める
        a2 = x3 - x1
        b2 = y3 - y1
        c2 = z3 - z1
        '連立一次方程式としベクトルを求める（法線ベクトル）
        px = b1 * c2 - c1 * b2
        py = c1 * a2 - a1 * c2
        pz = a1 * b2 - b1 * a2

    End Sub

    ''' <summary>
    ''' 3辺法座標式
    ''' </summary>
    ''' <param name="X1">座標(x)</param>
    ''' <param name="Y1">座標(y)</param>
    ''' <param name="z1">座標(z)</param>
    ''' <param name="X2">座標(x)</param>
    ''' <param name="Y2">座標(y)</param>
    ''' <param name="z2">座標(z)</param>
    ''' <param name="x3">座標(x)</param>
    ''' <param name="y3">座標(y)</param>
    ''' <param name="z3">座標(z)</param>
    ''' <param name="Ka">平面方程式のA係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kb">平面方程式のB係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kc">平面方程式のC係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kd">平面方程式のD係数。(aX+bY+cZ+d)</param>
    ''' <remarks></remarks>
    Public Shared Sub CalcMartinNewell3(ByVal X1 As Double,
                                            ByVal Y1 As Double,
                                            ByVal z1 As Double,
                                            ByVal X2 As Double,
                                            ByVal Y2 As Double,
                                            ByVal z2 As Double,
                                            ByVal x3 As Double,
                                            ByVal y3 As Double,
                                            ByVal z3 As Double,
                                            ByRef Ka As Double,
                                            ByRef Kb As Double,
                                            ByRef Kc As Double,
                                            ByRef Kd As Double)

        ' The per-edge sums over edges 1→2, 2→3 and 3→1 give the plane normal (Ka,Kb,Kc) without a
        ' separate cross product. Example: (0,0,0),(1,0,0),(0,1,0) gives Ka=0, Kb=0 and
        ' Kc=(−1)(0)+(1)(1)+(0)(1)=1, which matches CalcNormalPlane for the same points.
        Ka = (Y1 - Y2) * (z1 + z2) + (Y2 - y3) * (z2 + z3) + (y3 - Y1) * (z3 + z1)
        Kb = (z1 - z2) * (X1 + X2) + (z2 - z3) * (X2 + x3) + (z3 - z1) * (x3 + X1)
        Kc = (X1 - X2) * (Y1 + Y2) + (X2 - x3) * (Y2 + y3) + (x3 - X1) * (y3 + Y1)
        ' Kd makes point 1 satisfy Ka·x + Kb·y + Kc·z + Kd = 0, the form CalcCrossLinePlane and
        ' PlanePointDist take.
        Kd = -(Ka * X1 + Kb * Y1 + Kc * z1)

    End Sub

    ''' <summary>
    ''' 座標移動
    ''' </summary>
    ''' <param name="Px">移動座標(x)</param>
    ''' <param name="Py">移動座標(y)</param>
    ''' <param name="Vx1">座標(x)</param>
    ''' <param name="Vy1">座標(y)</param>
    ''' <param name="Vx2">座標(x)</param>
    ''' <param name="Vy2">座標(y)</param>
    ''' <param name="Dist">変位</param>
    ''' <param name="Xx">移動後の座標(x)</param>
    ''' <param name="Yy">移動後の座標(y)</param>
    ''' <remarks></remarks>
    Public Shared Sub CalcMove(ByVal Px As Double,
                               ByVal Py As Double,
                               ByVal Vx1 As Double,
                               ByVal Vy1 As Double,
                               ByVal Vx2 As Double,
                               ByVal Vy2 As Double,
                               ByVal Dist As Double,
                               ByRef Xx As Double,
                               ByRef Yy As Double)
        ' Moves P by Dist along the unit direction from V1 to V2; a negative Dist moves it
        ' backwards.
        Dim X As Double
        Dim Y As Double
        Dim A As Double
        Dim Rx As Double
        Dim Ry As Double

        X = Vx2 - Vx1
        Y = Vy2 - Vy1

        ' Axis-aligned directions get exact unit components without a square root. Coincident V1
        ' and V2 give X=0 and Y=0 and take the Ry=−1 branch, so the point moves Dist in −y.
        If X = 0 Then
            If Y > 0 Then
                Rx = 0
                Ry = 1
            Else
                Rx = 0
                Ry = -1
            End If
        ElseIf Y = 0 Then
            If X > 0 Then
                Rx = 1
                Ry = 0
            Else
                Rx = -1
                Ry = 0
            End If
        Else
            ' General case: divide by the length. Example: V1=(0,0), V2=(3,4) and Dist=10 give
            ' (Rx,Ry)=(0.6,0.8) and a shift of (6,8).
            A = Math.Sqrt(X * X + Y * Y)
            Rx = X / A
            Ry = Y / A
        End If

        Xx = Px + Dist * Rx
        Yy = Py + Dist * Ry

    End Sub

    Public Shared Sub CalcMove3D(ByVal Px As Double, ByVal Py As Double, ByVal Pz As Double,
                                 ByVal Vx1 As Double, ByVal Vy1 As Double, ByVal Vz1 As Double,
                                 ByVal Vx2 As Double, ByVal Vy2 As Double, ByVal Vz2 As Double,
                                 ByVal Dist As Double,
                                 ByRef Xx As Double, ByRef Yy As Double, ByRef Zz As Double)

        ' 3D counterpart of CalcMove: P shifts by Dist along the direction V1→V2, scaled to that
        ' length. A Dist of 0 or coincident V1 and V2 return P unchanged.
        Dim L As Double
        Dim Rx As Double
        Dim Ry As Double
        Dim Rz As Double
        Dim Fact As Double
        Dim Dx As Double
        Dim Dy As Double
        Dim Dz As Double

        Dx = Px
        Dy = Py
        Dz = Pz

        If Dist <> 0 Then
            Rx = Vx2 - Vx1
            Ry = Vy2 - Vy1
            Rz = Vz2 - Vz1
            L = Math.Sqrt(Rx * Rx + Ry * Ry + Rz * Rz)
            If L <> 0 Then
                ' Fact turns the raw direction into a step of length Dist. Example: direction
                ' (0,0,2) and Dist=5 give Fact=2.5 and a step of (0,0,5).
                Fact = Dist / L
                Dx = Px + Rx * Fact
                Dy = Py + Ry * Fact
                Dz = Pz + Rz * Fact
            End If
        End If

        Xx = Dx
        Yy = Dy
        Zz = Dz

    End Sub

    ''' <summary>
    ''' XYZ form of CalcMove3D. norm may be a direction of any nonzero length and is normalised
    ''' through Dist / length. A zero Dist or a zero-length norm returns a new XYZ equal to
    ''' startPoint.
    ''' </summary>
    Public Shared Function CalcMove3D(startPoint As Autodesk.Revit.DB.XYZ, norm As Autodesk.Revit.DB.XYZ, Dist As Double) As Autodesk.Revit.DB.XYZ
        Dim d As Autodesk.Revit.DB.XYZ

        Dim L As Double
        Dim Fact As Double
        Dim Dx As Double
        Dim Dy As Double
        Dim Dz As Double

        Dx = startPoint.X
        Dy = startPoint.Y
        Dz = startPoint.Z

        If Dist <> 0 Then
            L = Math.Sqrt(norm.X * norm.X + norm.Y * norm.Y + norm.Z * norm.Z)
            If L <> 0 Then
                Fact = Dist / L
                Dx = startPoint.X + norm.X * Fact
                Dy = startPoint.Y + norm.Y * Fact
                Dz = startPoint.Z + norm.Z * Fact
            End If
        End If

        d = New Autodesk.Revit.DB.XYZ(Dx, Dy, Dz)

        Return d
    End Function

    ''' <summary>
    ''' 空間上の直線と直線の交点
    ''' </summary>
    ''' <param name="P1x">A点のX座標</param>
    ''' <param name="P1y">A点のY座標</param>
    ''' <param name="P1z">A点のZ座標</param>
    ''' <param name="V1x">A点のX方向の線分の大きさ</param>
    ''' <param name="V1y">A点のY方向の線分の大きさ</param>
    ''' <param name="V1z">A点のZ方向の線分の大きさ</param>
    ''' <param name="P2x">B点のX座標</param>
    ''' <param name="P2y">B点のY座標</param>
    ''' <param name="P2z">B点のZ座標</param>
    ''' <param name="V2x">B点のX方向の線分の大きさ</param>
    ''' <param name="V2y">B点のY方向の線分の大きさ</param>
    ''' <param name="V2z">B点のZ方向の線分の大きさ</param>
    ''' <param name="Q1x">交点のX座標</param>
    ''' <param name="Q1y">交点のY座標</param>
    ''' <param name="Q1z">交点のZ座標</param>
    ''' <param name="Q2x">交点のX座標</param>
    ''' <param name="Q2y">交点のY座標</param>
    ''' <param name="Q2z">交点のZ座標</param>
    ''' <returns>交点あり:true、交差直線なし:false</returns>
    ''' <remarks></remarks>
    Public Shared Function CalCrossPointLineAndLine_3D(ByVal P1x As Double, ByVal P1y As Double, ByVal P1z As Double,
                                 ByVal V1x As Double, ByVal V1y As Double, ByVal V1z As Double,
                                 ByVal P2x As Double, ByVal P2y As Double, ByVal P2z As Double,
                                 ByVal V2x As Double, ByVal V2y As Double, ByVal V2z As Double,
                                 ByRef Q1x As Double, ByRef Q1y As Double, ByRef Q1z As Double,
                                 ByRef Q2x As Double, ByRef Q2y As Double, ByRef Q2z As Double) As Boolean
        ' Finds the closest points of two 3D lines, P1 + t1·V1 and P2 + t2·V2. When the lines
        ' meet, Q1 and Q2 coincide at the crossing. Every path returns True, so comparing Q1 with
        ' Q2 is the only way to tell skew lines from crossing ones.
        Dim t1, t2, tt1, tt2 As Double
        Dim i As Long
        Dim aa, bb, cc, dd, ee, den As Double
        t1 = 0.1#
        t2 = 0.1#
        ' Start from the closest parameters solved directly; the loop then confirms them.
        aa = V1x ^ 2 + V1y ^ 2 + V1z ^ 2
        ' aa, bb, cc, dd and ee are the dot products in the two equations that make the derivative
        ' of |P1 + t1·V1 − P2 − t2·V2|² zero. The determinant formula with den = aa·cc − bb²
        ' solves them.
        bb = V1x * V2x + V1y * V2y + V1z * V2z
        cc = V2x ^ 2 + V2y ^ 2 + V2z ^ 2
        dd = (P1x - P2x) * V1x + (P1y - P2y) * V1y + (P1z - P2z) * V1z
        ee = (P1x - P2x) * V2x + (P1y - P2y) * V2y + (P1z - P2z) * V2z
        den = aa * cc - bb * bb
        ' den is zero for parallel directions; the parameters then stay at 0.1 and the loop
        ' settles them. Example: P1=(0,0,0), V1=(1,0,0), P2=(0,1,1), V2=(0,1,0) give aa=1, bb=0,
        ' cc=1, dd=0 and ee=−1. That yields t1=0 and t2=−1, so Q1=(0,0,0) and Q2=(0,0,1).
        If den <> 0 Then
            t1 = (bb * ee - cc * dd) / den
            t2 = (aa * ee - bb * dd) / den
        End If
        For i = 1 To 100
            tt1 = ((P2x + t2 * V2x) * V1x + (P2y + t2 * V2y) * V1y + (P2z + t2 * V2z) * V1z - P1x * V1x - P1y * V1y - P1z * V1z) / (V1x ^ 2 + V1y ^ 2 + V1z ^ 2)
            tt2 = ((P1x + tt1 * V1x) * V2x + (P1y + tt1 * V1y) * V2y + (P1z + tt1 * V1z) * V2z - P2x * V2x - P2y * V2y - P2z * V2z) / (V2x ^ 2 + V2y ^ 2 + V2z ^ 2)

            ' The loop stops once both parameters move by at most 1e-4, otherwise after 100
            ' passes. The Q points use the last tt1 and tt2.
            If (Math.Abs(t1 - tt1) <= 0.0001) And (Math.Abs(t2 - tt2) <= 0.0001) Then Exit For

            t1 = tt1
            t2 = tt2
        Next
        Q1x = P1x + tt1 * V1x
        Q1y = P1y + tt1 * V1y
        Q1z = P1z + tt1 * V1z

        Q2x = P2x + tt2 * V2x
        Q2y = P2y + tt2 * V2y
        Q2z = P2z + tt2 * V2z
        Return True
    End Function

    ''' <summary>
    ''' 3点から中心点算定
    ''' </summary>
    ''' <param name="X1">円弧座標(x)</param>
    ''' <param name="Y1">円弧座標(y)</param>
    ''' <param name="X2">円弧座標(x)</param>
    ''' <param name="Y2">円弧座標(y)</param>
    ''' <param name="X3">円弧座標(x)</param>
    ''' <param name="Y3">円弧座標(y)</param>
    ''' <param name="Ox">中心座標</param>
    ''' <param name="Oy">中心座標</param>
    ''' <param name="Rr">半径</param>
    ''' <returns>可否判定</returns>
    ''' <remarks></remarks>
    Public Shared Function CalcThreePointToCenterPoint(ByVal X1 As Double,
                                                       ByVal Y1 As Double,
                                                       ByVal X2 As Double,
                                                       ByVal Y2 As Double,
                                                       ByVal X3 As Double,
                                                       ByVal Y3 As Double,
                                                       ByRef Ox As Double,
                                                       ByRef Oy As Double,
                                                       ByRef Rr As Double) As Boolean

        Dim x01, y01, x02, y02, x03, y03, ta, tb, tc, td, te, tf, tg, ti, tj, tk, tl As Double

        ' Each coordinate passes through Format$ with a pattern string from EncodedStringTable and
        ' is read back with Val. Every later test, and the returned centre and radius, therefore
        ' use those reformatted values rather than the raw inputs.
        tb = 0.0#
        tc = 0.0#
        tg = 0.0#
        ti = 0.0#
        tk = 0.0#
        tl = 0.0#

        '書式化
        x01 = Val(Format$(X1, EncodedStringTable.DecodeAt17580Len6()))
        y01 = Val(Format$(Y1, EncodedStringTable.DecodeAt17580Len6()))
        x02 = Val(Format$(X2, EncodedStringTable.DecodeAt17580Len6()))
        y02 = Val(Format$(Y2, EncodedStringTable.DecodeAt17580Len6()))
        x03 = Val(Format$(X3, EncodedStringTable.DecodeAt17580Len6()))
        y03 = Val(Format$(Y3, EncodedStringTable.DecodeAt17580Len6()))
        CalcThreePointToCenterPoint = True

        ' If point 3 is within 1e-4 of the line through points 1 and 2, there is no unique circle.
        ' The function then returns False and leaves Ox, Oy and Rr unwritten.
        If (Math.Abs(LinePointDist(x01, y01, x02, y02, x03, y03)) <= 0.0001) Then
            CalcThreePointToCenterPoint = False
            GoTo LABEL_0
        End If
        ' LinePointDistArea returns Double.MaxValue when point 3 projects outside segment 1-2, and
        ' the diameter test below is then skipped.
        tb = Math.Abs(LinePointDistArea(x01, y01, x02, y02, x03, y03))
        If tb <> Double.MaxValue Then
            ' When point 3 lies half the length of segment 1-2 from its midpoint, 1-2 is taken as
            ' the diameter. For example, (0,0), (2,0) and (1,1) give centre (1,0) and
            ' radius 1.
            If Math.Abs(PointPointDist((x01 + x02) / 2.0, (y01 + y02) / 2.0, x03, y03) - PointPointDist(x01, y01, x02, y02) / 2.0) <= 0.0001 Then
                '中心点
                Rr = PointPointDist(x01, y01, x02, y02) / 2.0
                Ox = (x01 + x02) / 2.0
                Oy = (y01 + y02) / 2.0
                GoTo LABEL_0
            End If
        End If

        'a,bの算出
        If (Math.Abs(y02 - y03) < 0.0001) Then
            ' The general case solves x² + y² + D·x + E·y + F = 0 through the three points. It
            ' subtracts the equation at point 3 from those at points 1 and 2. tb here is the x
            ' coefficient left after E has been eliminated, and its earlier distance value is
            ' discarded.
            tb = x02 - x03
        Else
            ' A zero product makes the subtracted term zero, so this branch gives the same tb as
            ' the full formula.
            If (x02 - x03) * (y01 - y03) = 0 Then
                tb = x01 - x03
            Else
                tb = x01 - x03 - (x02 - x03) * (y01 - y03) / (y02 - y03)
            End If
        End If

        ' tc is the constant side of point 1's equation minus point 3's: (x3²−x1²) + (y3²−y1²).
        tc = x03 ^ 2 - x01 ^ 2 + y03 ^ 2 - y01 ^ 2

        ' When points 2 and 3 share a y, their difference equation has no E term, so D = −(x2 +
        ' x3) comes straight out of ti.
        If (Math.Abs(y02 - y03) < 0.0001) Then
            tg = tc - (x03 ^ 2 - x02 ^ 2)
        Else
            tg = (x03 ^ 2 - x02 ^ 2 + y03 ^ 2 - y02 ^ 2) * (y01 - y03) / (y02 - y03)
        End If

        ' ti is D. Worked example with reformatted points (0,0), (2,0) and (0,2): tb=−2, tc=4 and
        ' tg=0, so ti=−2. Then tb=0, tk=(0−(−2)(2))/(−2)=−2 and tl=0, giving centre (1,1) and
        ' radius √2.
        ti = (tc - tg) / tb
        ' tb is reused as the constant side of point 2's equation minus point 3's, which is needed
        ' to solve for E.
        tb = x03 ^ 2 - x02 ^ 2 + y03 ^ 2 - y02 ^ 2
        If (Math.Abs(y02 - y03) < 0.0001) Then
            tk = (tc - ti * (x01 - x03)) / (y01 - y03)
        Else
            tk = (tb - ti * (x02 - x03)) / (y02 - y03)
        End If
        ' tl is F, taken from point 1's equation once D and E are known.
        tl = -(x01 ^ 2 + y01 ^ 2 + ti * x01 + tk * y01)

        ' The centre of x² + y² + D·x + E·y + F = 0 is (−D/2, −E/2), and its radius is √(D²/4 +
        ' E²/4 − F).
        Ox = -(ti / 2.0)
        Oy = -(tk / 2.0)

        Rr = Math.Sqrt(ti ^ 2 / 4.0 + tk ^ 2 / 4.0 - tl)

LABEL_0:

        Return CalcThreePointToCenterPoint

    End Function

    ''' <summary>
    ''' ビュー変換行列
    ''' </summary>
    ''' <param name="Ux">カメラの方向 x座標</param>
    ''' <param name="Uy">カメラの方向 y座標</param>
    ''' <param name="Uz">カメラの方向 z座標</param>
    ''' <param name="Vx">カメラアップベクトル x座標</param>
    ''' <param name="Vy">カメラアップベクトル y座標</param>
    ''' <param name="Vz">カメラアップベクトル z座標</param>
    ''' <param name="Ox">カメラの視点 x座標</param>
    ''' <param name="Oy">カメラの視点 y座標</param>
    ''' <param name="Oz">カメラの視点 z座標</param>
    ''' <param name="Qmat">ビュー変換行列</param>
    ''' <remarks></remarks>
    Public Shared Sub CalcUVNMatrix(ByVal Ux As Double,
                                    ByVal Uy As Double,
                                    ByVal Uz As Double,
                                    ByVal Vx As Double,
                                    ByVal Vy As Double,
                                    ByVal Vz As Double,
                                    ByVal Ox As Double,
                                    ByVal Oy As Double,
                                    ByVal Oz As Double,
                                    ByRef Qmat(,) As Double)

        ' Builds a view matrix from a viewing direction U, an up hint V and an eye point O. Only
        ' indices 1..3 are used: rows 1..3 hold mutually orthogonal unit axes and column 4 the
        ' translation. Observation then maps a point p to (row1·(p−O), row2·(p−O), row3·(p−O)),
        ' while index 0 and row 4 stay zero.
        Dim Nx As Double
        Dim Ny As Double
        Dim Nz As Double
        Dim A As Double
        Dim i As Integer
        Dim j As Integer

        ' A fresh 5×5 array is allocated on every call and replaces whatever array the caller
        ' passed in.
        Qmat = New Double(4, 4) {}

        For i = 0 To 4
            For j = 0 To 4
                Qmat(i, j) = 0.0#
            Next j
        Next i

        Dim Zx As Double
        Dim Zy As Double
        Dim Zz As Double
        Dim Xx As Double
        Dim Xy As Double
        Dim Xz As Double
        Dim Yx As Double
        Dim Yy As Double
        Dim Yz As Double

        Zx = Ux
        Zy = Uy
        Zz = Uz
        Xx = Vx
        Xy = Vy
        Xz = Vz

        ' Row 3 is U×V, which is perpendicular to both the direction and the up hint.
        Yx = Zy * Xz - Zz * Xy
        Yy = Zz * Xx - Zx * Xz
        Yz = Zx * Xy - Zy * Xx
        Qmat(3, 1) = Yx
        Qmat(3, 2) = Yy
        Qmat(3, 3) = Yz
        ' Row 2 is row3×U. It is perpendicular to both U and row 3, so it lies in the plane
        ' spanned by U and V.
        A = Yx
        Xx = Yy * Zz - Yz * Zy
        Xy = Yz * Zx - A * Zz
        Xz = A * Zy - Yy * Zx
        Qmat(2, 1) = Xx
        Qmat(2, 2) = Xy
        Qmat(2, 3) = Xz
        ' Row 1 is row2×row3, which points along +U; rebuilding it from the other two keeps all
        ' three rows orthogonal. Example: U=(0,0,1) and V=(1,0,0) give row3=(0,1,0), row2=(1,0,0)
        ' and row1=(0,0,1).
        Zx = Xy * Yz - Xz * Yy
        Zy = Xz * Yx - Xx * Yz
        Zz = Xx * Yy - Xy * Yx
        Qmat(1, 1) = Zx
        Qmat(1, 2) = Zy
        Qmat(1, 3) = Zz
        For i = 1 To 3
            Nx = Qmat(i, 1)
            Ny = Qmat(i, 2)
            Nz = Qmat(i, 3)
            A = Math.Sqrt(Nx * Nx + Ny * Ny + Nz * Nz)
            ' A zero-length row, from U parallel to V or a zero input, is left as zeros instead of
            ' being divided.
            If A = 0 Then
            Else
                Qmat(i, 1) = Qmat(i, 1) / A
                Qmat(i, 2) = Qmat(i, 2) / A
                Qmat(i, 3) = Qmat(i, 3) / A
            End If
        Next i
        ' Column 4 is −(row·O), so the eye point maps to the origin. Continuing the example with
        ' O=(0,0,5), the point (2,3,5) becomes (0,2,3).
        Qmat(1, 4) = -(Ox * Qmat(1, 1) + Oy * Qmat(1, 2) + Oz * Qmat(1, 3))
        Qmat(2, 4) = -(Ox * Qmat(2, 1) + Oy * Qmat(2, 2) + Oz * Qmat(2, 3))
        Qmat(3, 4) = -(Ox * Qmat(3, 1) + Oy * Qmat(3, 2) + Oz * Qmat(3, 3))

    End Sub

    ''' <summary>
    ''' 垂線
    ''' </summary>
    ''' <param name="Px">始点座標(x)</param>
    ''' <param name="Py">始点座標(y)</param>
    ''' <param name="Lx1">直線座標(x)</param>
    ''' <param name="Ly1">直線座標(y)</param>
    ''' <param name="Lx2">直線座標(x)</param>
    ''' <param name="Ly2">直線座標(y)</param>
    ''' <param name="Xx">直線上の垂点座標(x)</param>
    ''' <param name="Yy">直線上の垂点座標(y)</param>
    ''' <remarks></remarks>
    Public Shared Sub CalcVertical(ByVal Px As Double,
                                   ByVal Py As Double,
                                   ByVal Lx1 As Double,
                                   ByVal Ly1 As Double,
                                   ByVal Lx2 As Double,
                                   ByVal Ly2 As Double,
                                   ByRef Xx As Double,
                                   ByRef Yy As Double)
        ' Finds the foot of the perpendicular from P onto the line through L1 and L2 by
        ' intersecting that line with the perpendicular line through P.
        Dim A1 As Double
        Dim B1 As Double
        Dim C1 As Double
        Dim A2 As Double
        Dim B2 As Double
        Dim C2 As Double
        Dim D As Double

        ' The line takes the form A1·x + B1·y + C1 = 0 from the direction (dx, dy), with A1=dy and
        ' B1=−dx.
        A1 = Ly2 - Ly1
        B1 = -(Lx2 - Lx1)
        C1 = Ly1 * (Lx2 - Lx1) - Lx1 * (Ly2 - Ly1)
        ' The perpendicular swaps and negates the coefficients, and C2 is chosen so that P
        ' satisfies its equation.
        A2 = -B1
        B2 = A1
        C2 = Px * B1 - Py * A1
        ' D equals A1² + B1², the squared length of L1L2, so L1 and L2 must differ. Example: line
        ' (0,0)-(4,0) and P=(1,3) give A1=0, B1=−4, C1=0, A2=4, B2=0 and C2=−4. Then D=16 and the
        ' foot is (1,0).
        D = A1 * B2 - A2 * B1

        Xx = (B1 * C2 - B2 * C1) / D
        Yy = (A2 * C1 - A1 * C2) / D

    End Sub

    ''' <summary>
    ''' 準Z座標算出
    ''' </summary>
    ''' <param name="Px1">座標(x)1</param>
    ''' <param name="Py1">座標(y)1</param>
    ''' <param name="Pz1">座標(z)1</param>
    ''' <param name="Px2">座標(x)2</param>
    ''' <param name="Py2">座標(y)2</param>
    ''' <param name="Pz2">座標(z)2</param>
    ''' <param name="Px3">座標(x)3</param>
    ''' <param name="Py3">座標(y)3</param>
    ''' <param name="ZZ">Z座標</param>
    ''' <remarks></remarks>
    Public Shared Sub CalcZpoint(ByVal Px1 As Double,
                   ByVal Py1 As Double,
                   ByVal Pz1 As Double,
                   ByVal Px2 As Double,
                   ByVal Py2 As Double,
                   ByVal Pz2 As Double,
                   ByVal Px3 As Double,
                   ByVal Py3 As Double,
                   ByRef ZZ As Double)

        ' Extends the grade from P1 to P2 to a third plan point. The rise per unit of horizontal
        ' distance is applied over the horizontal distance from P2 to P3.
        Dim D1 As Double
        Dim Rt As Double
        Dim D2 As Double

        Call CalcDistance(Px1, Py1, Px2, Py2, D1)
        ' Coincident plan points give a zero grade, so ZZ is then Pz2.
        If D1 = 0 Then
            Rt = 0.0#
        Else
            Rt = (Pz2 - Pz1) / D1
        End If
        ' The distance is unsigned, so P3 is always treated as lying further along. P1=(0,0,0) and
        ' P2=(10,0,2) give Rt=0.2, and both P3=(15,0) and P3=(5,0) yield ZZ=3.
        Call CalcDistance(Px2, Py2, Px3, Py3, D2)
        ZZ = Pz2 + D2 * Rt

    End Sub

    ''' <summary>
    ''' 距離算出
    ''' </summary>
    ''' <param name="Px1">座標(x)1</param>
    ''' <param name="Py1">座標(y)1</param>
    ''' <param name="Px2">座標(x)2</param>
    ''' <param name="Py2">座標(y)2</param>
    ''' <param name="D">直線距離</param>
    ''' <remarks></remarks>
    Public Shared Sub CalcDistance(ByVal Px1 As Double,
                    ByVal Py1 As Double,
                    ByVal Px2 As Double,
                    ByVal Py2 As Double,
                    ByRef D As Double)

        ' Plain 2D Euclidean distance returned through D, the same value PointPointDist returns.
        Dim X1 As Double
        Dim Y1 As Double

        X1 = (Px2 - Px1) ^ 2
        Y1 = (Py2 - Py1) ^ 2

        D = Math.Sqrt(X1 + Y1)
    End Sub

    ''' <summary>
    ''' 円を囲む最小矩形
    ''' </summary>
    ''' <param name="CX">中心座標(x)          </param>
    ''' <param name="CY">中心座標(y)          </param>
    ''' <param name="Rr">半径                </param>
    ''' <param name="R1">開始角度            </param>
    ''' <param name="R2">終了角度            </param>
    ''' <param name="MinX">矩形座標(x)小      </param>
    ''' <param name="MinY">矩形座標(y)小      </param>
    ''' <param name="MaxX">矩形座標(x)大      </param>
    ''' <param name="MaxY">矩形座標(y)大      </param>
    ''' <remarks></remarks>
    Public Shared Sub CircleAreaBox(ByVal CX As Double,
                              ByVal CY As Double,
                                    ByVal Rr As Double,
                                    ByVal R1 As Double,
                                    ByVal R2 As Double,
                                    ByRef MinX As Double,
                                    ByRef MinY As Double,
                                    ByRef MaxX As Double,
                                    ByRef MaxY As Double)
        ' Bounding box of an arc given in degrees. The box starts from the arc's two endpoints and
        ' is widened to each cardinal extreme (0°, 90°, 180°, 270°) the arc sweeps through,
        ' counterclockwise from R1 to R2.
        Dim fa As Double
        Dim fb As Double
        Dim fc As Double
        Dim fd As Double
        Dim fe As Double
        Dim ff As Double


        fa = 0.0#
        fb = 0.0#
        fc = 0.0#
        fd = 0.0#
        fe = 0.0#
        ff = 0.0#
        ' Starting from the widest possible sentinels lets the first endpoint set all four bounds.
        MinX = Double.MaxValue
        MaxX = Double.MinValue
        MinY = Double.MaxValue
        MaxY = Double.MinValue

        ' R1 = R2 = 0 means a full circle, so the box is the circle's enclosing square.
        If R1 = 0.0 And R2 = 0.0 Then
            MinX = CX - Rr
            MinY = CY - Rr
            MaxX = CX + Rr
            MaxY = CY + Rr
        Else
            ' Normalises the start into [0, 360): 450 becomes 90, 360 becomes 0 and −90 becomes
            ' 270.
            fa = R1
            While fa > 0.0
                fa = fa - 360.0
            End While
            While fa < 0.0
                fa = fa + 360.0
            End While
            ' The endpoint is found by rotating the point at angle 0, (CX+Rr, CY), about the
            ' centre by the normalised angle.
            fc = CX + Rr
            fd = CY
            Rotate(CX, CY, fa, fc, fd)
            If MinX > fc Then
                MinX = fc
            End If
            If MinY > fd Then
                MinY = fd
            End If
            If MaxX < fc Then
                MaxX = fc
            End If
            If MaxY < fd Then
                MaxY = fd
            End If

            fb = R2
            While fb > 0.0
                fb = fb - 360.0
            End While
            While fb < 0.0
                fb = fb + 360.0
            End While
            fe = CX + Rr
            ff = CY
            Rotate(CX, CY, fb, fe, ff)
            If MinX > fe Then
                MinX = fe
            End If
            If MinY > ff Then
                MinY = ff
            End If
            If MaxX < fe Then
                MaxX = fe
            End If
            If MaxY < ff Then
                MaxY = ff
            End If

            ' fa > fb means the arc wraps through 0°, so the right extreme CX+Rr is always
            ' included. Each other cardinal angle is included if it lies after the start or before
            ' the end. Example: fa=80 and fb=10 sweep 90°, 180°, 270° and 0°, so the box becomes
            ' the full square.
            If fa > fb Then
                MaxX = CX + Rr
                If fa < 90.0 Then
                    MaxY = CY + Rr
                End If
                If fa < 180.0 Then
                    MinX = CX - Rr
                End If
                If fa < 270.0 Then
                    MinY = CY - Rr
                End If
                If 90.0 < fb Then
                    MaxY = CY + Rr
                End If
                If 180.0 < fb Then
                    MinX = CX - Rr
                End If
                If 270.0 < fb Then
                    MinY = CY - Rr
                End If
            Else
                ' On a non-wrapping arc, a cardinal angle counts only if it lies strictly between
                ' the ends. Example: fa=30 and fb=120 add only 90°. That gives MinX=CX−0.5·Rr,
                ' MaxX=CX+0.866·Rr, MinY=CY+0.5·Rr and MaxY=CY+Rr.
                If fa < 90.0 And 90.0 < fb Then
                    MaxY = CY + Rr
                End If
                If fa < 180.0 And 180.0 < fb Then
                    MinX = CX - Rr
                End If
                If fa < 270.0 And 270.0 < fb Then
                    MinY = CY - Rr
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' 円を囲む最小矩形
    ''' </summary>
    ''' <param name="CX">中心座標(x)</param>
    ''' <param name="CY">中心座標(y)</param>
    ''' <param name="Rr">半径</param>
    ''' <param name="R1">開始角度</param>
    ''' <param name="R2">終了角度</param>
    ''' <param name="MinX">矩形座標(x)小</param>
    ''' <param name="MinY">矩形座標(y)小</param>
    ''' <param name="MaxX">矩形座標(x)大</param>
    ''' <param name="MaxY">矩形座標(y)大</param>
    ''' <remarks>xy最大最小はX座標の円要素の交点としています</remarks>
    Public Shared Sub CircleMinMax(ByVal CX As Double,
                                   ByVal CY As Double,
                                    ByVal Rr As Double,
                                   ByVal R1 As Double,
                                   ByVal R2 As Double,
                                   ByRef MinX As Double,
                                   ByRef MinY As Double,
                                   ByRef MaxX As Double,
                                   ByRef MaxY As Double)

        ' Arc bounding box with angles in radians, handled one extreme at a time: Xmin at π, Xmax
        ' at 0, Ymin at 3π/2 and Ymax at π/2. If the arc passes the extreme direction, the bound
        ' is the full radius. Otherwise the endpoint angularly nearer to that direction supplies
        ' the bound.
        Dim CenX As Double
        Dim CenY As Double
        Dim Cr As Double
        Dim Fs As Double
        Dim Fe As Double
        Dim Rr1 As Double
        Dim Tt1 As Double
        Dim Tt2 As Double
        Dim Xmin As Double
        Dim Xmax As Double
        Dim Ymin As Double
        Dim Ymax As Double

        Dim a As Double
        Dim Pi As Double

        CenX = CX
        CenY = CY
        Cr = Rr
        Fs = R1
        Fe = R2

        ' A start and end within 1e-6 of each other are treated as a full circle.
        If (Math.Abs(Fs - Fe) <= 0.000001) Then
            '全円のとき
            Xmin = CenX - Cr
            Ymin = CenY - Cr
            Xmax = CenX + Cr
            Ymax = CenY + Cr
            GoTo LABEL_0
        End If

        ' a is π and Pi is 2π here, not π.
        a = Math.Atan(1.0) * 4.0
        Pi = a * 2.0

        '--  ２下げても未たすこと（宛）
        While (Fs > Fe)
            ' Fe is raised until it is at least Fs, then lowered so the sweep Fe − Fs is at most
            ' 2π.
            Fe = Fe + Pi
        End While
        '--  ２を越えないこと（宛）
        While (Fe - Fs > Pi)
            Fe = Fe - Pi
        End While

        ' The cardinal angle is lowered below Fs in 2π steps and then raised by one step. For Fs
        ' in [0, 2π) this places it in [Fs, Fs+2π), so one range test against [Fs, Fe] decides
        ' whether the arc passes it.
        Rr1 = a
        '--  ２下げても未たすこと（宛）
        While (Rr1 >= Fs)
            Rr1 = Rr1 - Pi
        End While
        '--  ２上げて範囲内に入る（要素との比較時判定のため）
        Rr1 = Rr1 + Pi
        '--  交点か？
        If (Fs <= Rr1) And (Rr1 <= Fe) Then
            ' Example with Fs=π/6 and Fe=π/3: π is outside the arc, Tt1=5π/6 and Tt2=2π/3. The end
            ' at π/3 is nearer, so Xmin = CenX + 0.5·Cr.
            Xmin = CenX - Cr
        Else
            '--  交点に対してどら位離れているか？
            Tt1 = Math.Abs(Fs - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt1 >= Pi)
                ' Angular gaps are reduced below 2π and then folded to at most π, so a gap
                ' measured the long way round counts as the short way.
                Tt1 = Tt1 - Pi
            End While
            '--  pi/2（１/４円周）越えないこと（宛）
            If (Tt1 > a) Then
                Tt1 = Pi - Tt1
            End If

            '--  終了要素
            Tt2 = Math.Abs(Fe - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt2 >= Pi)
                Tt2 = Tt2 - Pi
            End While
            '--  ２分の１/１円周越えないこと（宛）
            If (Tt2 > a) Then
                Tt2 = Pi - Tt2
            End If
            '--  交点に近い端点を交点とする（きっちり指定角度があるとは限らないため）
            If (Tt1 < Tt2) Then
                Xmin = CenX + Cr * Math.Cos(Fs)
            Else
                Xmin = CenX + Cr * Math.Cos(Fe)
            End If
        End If
        ' The same procedure applies to Xmax, with the cardinal angle 0.
        Rr1 = 0.0
        '--  ２下げても未たすこと（宛）
        While (Rr1 >= Fs)
            Rr1 = Rr1 - Pi
        End While
        '--  ２上げて範囲内にいる（要素との比較時判定のため）
        Rr1 = Rr1 + Pi
        '--  交点か？
        If (Fs <= Rr1) And (Rr1 <= Fe) Then
            Xmax = CenX + Cr
        Else
            '--  交点に対してどら位離れているか？
            Tt1 = Math.Abs(Fs - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt1 >= Pi)
                Tt1 = Tt1 - Pi
            End While
            '--  pi/2（１/２円周）越えないこと（宛）
            If (Tt1 > a) Then
                Tt1 = Pi - Tt1
            End If
            '--  終了要素との又の差（pi/2:１/４円周ぺつもの）
            Tt2 = Math.Abs(Fe - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt2 >= Pi)
                Tt2 = Tt2 - Pi
            End While
            '--  pi/2（１/２円周）越えないこと（宛）
            If (Tt2 > a) Then
                Tt2 = Pi - Tt2
            End If
            '--  交点に近い端点を交点とする（きっちり指定角度があるとは限らないため）
            If (Tt1 < Tt2) Then
                Xmax = CenX + Cr * Math.Cos(Fs)
            Else
                Xmax = CenX + Cr * Math.Cos(Fe)
            End If
        End If
        ' Ymin uses 3π/2 and the sine of the nearer end. With Fs=π/6 and Fe=π/3 the folded gaps
        ' are 2π/3 and 5π/6, so Ymin = CenY + 0.5·Cr.
        Rr1 = a * 3.0 / 2.0
        '--  ２下げても未たすこと（宛）
        While (Rr1 >= Fs)
            Rr1 = Rr1 - Pi
        End While
        '--  ２上げて範囲内にいる（要素との比較時判定のため）
        Rr1 = Rr1 + Pi
        '--  交点か？
        If (Fs <= Rr1) And (Rr1 <= Fe) Then
            Ymin = CenY - Cr
        Else
            '--  交点に対してどら位離れているか？
            Tt1 = Math.Abs(Fs - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt1 >= Pi)
                Tt1 = Tt1 - Pi
            End While
            '--  pi/2（１/２円周）越えないこと（宛）
            If (Tt1 > a) Then
                Tt1 = Pi - Tt1
            End If
            '--  終了要素との又の差（pi/2:１/４円周ぺつもの）
            Tt2 = Math.Abs(Fe - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt2 >= Pi)
                Tt2 = Tt2 - Pi
            End While
            '--  pi/2（１/２円周）越えないこと（宛）
            If (Tt2 > a) Then
                Tt2 = Pi - Tt2
            End If
            '--  交点に近い端点を交点とする（きっちり指定角度があるとは限らないため）
            If (Tt1 < Tt2) Then
                Ymin = CenY + Cr * Math.Sin(Fs)
            Else
                Ymin = CenY + Cr * Math.Sin(Fe)
            End If
        End If
        ' Ymax uses π/2 and the sine of the nearer end.
        Rr1 = a / 2.0
        '--  ２下げても未たすこと（宛）
        While (Rr1 >= Fs)
            Rr1 = Rr1 - Pi
        End While
        '--  ２上げて範囲内にいる（要素との比較時判定のため）
        Rr1 = Rr1 + Pi
        '--  交点か？
        If (Fs <= Rr1) And (Rr1 <= Fe) Then
            Ymax = CenY + Cr
        Else
            '--  交点に対してどら位離れているか？
            Tt1 = Math.Abs(Fs - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt1 >= Pi)
                Tt1 = Tt1 - Pi
            End While
            '--  pi/2（１/２円周）越えないこと（宛）
            If (Tt1 > a) Then
                Tt1 = Pi - Tt1
            End If
            '--  終了要素との又の差（pi/2:１/４円周ぺつもの）
            Tt2 = Math.Abs(Fe - Rr1)
            '--  ２下げても未たすこと（宛）
            While (Tt2 >= Pi)
                Tt2 = Tt2 - Pi
            End While
            '--  pi/2（１/２円周）越えないこと（宛）
            If (Tt2 > a) Then
                Tt2 = Pi - Tt2
            End If
            '--  交点に近い端点を交点とする（きっちり指定角度があるとは限らないため）
            If (Tt1 < Tt2) Then
                Ymax = CenY + Cr * Math.Sin(Fs)
            Else
                Ymax = CenY + Cr * Math.Sin(Fe)
            End If
        End If
' The full-circle shortcut jumps here with all four bounds already set.
LABEL_0:
        MinX = Xmin
        MinY = Ymin
        MaxX = Xmax
        MaxY = Ymax
    End Sub

    ''' <summary>
    ''' 矩形による線分切りと座標変換
    ''' </summary>
    ''' <param name="Lx1">線分座標(x)1</param>
    ''' <param name="Ly1">線分座標(y)1</param>
    ''' <param name="Lx2">線分座標(x)2</param>
    ''' <param name="Ly2">線分座標(y)2</param>
    ''' <param name="Cx1">矩形座標(x)</param>
    ''' <param name="Cy1">矩形座標(y)</param>
    ''' <param name="Cx2">矩形座標(x)</param>
    ''' <param name="Cy2">矩形座標(y)</param>
    ''' <param name="Iret">結果に対する対応(0右処理をしない/1右処理をする)</param>
    ''' <remarks></remarks>
    Public Shared Sub Clipping(ByRef Lx1 As Double,
                               ByRef Ly1 As Double,
                               ByRef Lx2 As Double,
                               ByRef Ly2 As Double,
                               ByVal Cx1 As Double,
                               ByVal Cy1 As Double,
                               ByVal Cx2 As Double,
                               ByVal Cy2 As Double,
                               ByRef Iret As Integer)
        ' Clips a segment to an axis-aligned rectangle using 4-bit outcodes: 1 left, 2 right, 4
        ' below, 8 above. On entry, a nonzero Iret asks for the clipped ends to be written back
        ' into Lx1..Ly2. On exit, Iret is 0 when both ends were already inside, 1 when the segment
        ' was cut down to its inside part, and −1 when it lies wholly outside.
        Dim iinp As Integer
        Dim cc1 As Integer
        Dim cc2 As Integer
        Dim ccd As Integer
        Dim me1 As Integer
        Dim tmp As Double
        Dim dx As Double
        Dim dy As Double
        Dim px As Double
        Dim py As Double
        Dim al1 As Double
        Dim bt1 As Double
        Dim al2 As Double
        Dim bt2 As Double
        Dim xmin As Double
        Dim ymin As Double
        Dim xmax As Double
        Dim ymax As Double

        '==入力=========================================
        iinp = Iret
        al1 = Lx1
        bt1 = Ly1
        al2 = Lx2
        bt2 = Ly2
        xmin = Cx1
        ymin = Cy1
        xmax = Cx2
        ymax = Cy2
        '==変換=========================================
        '２座標
        If (xmin > xmax) Then
            ' The rectangle corners may come in any order, so they are sorted into min and max
            ' first.
            tmp = xmin
            xmin = xmax
            xmax = tmp
        End If
        If (ymin > ymax) Then
            tmp = ymin
            ymin = ymax
            ymax = tmp
        End If
        '==1/2(2端点対象領域コード設定)=================
        '(1)
        cc1 = 0
        ' Outcode of end 1. An end can carry one x bit and one y bit; for example, a point above
        ' and to the left gets 1+8=9.
        If al1 < xmin Then
            cc1 = cc1 + 1
        End If
        If al1 > xmax Then
            cc1 = cc1 + 2
        End If
        If bt1 < ymin Then
            cc1 = cc1 + 4
        End If
        If bt1 > ymax Then
            cc1 = cc1 + 8
        End If
        '(2)
        cc2 = 0
        If al2 < xmin Then
            cc2 = cc2 + 1
        End If
        If al2 > xmax Then
            cc2 = cc2 + 2
        End If
        If bt2 < ymin Then
            cc2 = cc2 + 4
        End If
        If bt2 > ymax Then
            cc2 = cc2 + 8
        End If
        '==線分切り=====================================
        '(1)Defalut
        Iret = 0
        ' Both codes are zero, so the segment is wholly inside and nothing is clipped.
        If (cc1 = 0) And (cc2 = 0) Then
        Else
            '(2)ベクトル作成
            dx = al2 - al1
            ' The direction comes from the original ends. Moved ends stay on the same line, so the
            ' direction remains valid throughout the loop.
            dy = bt2 - bt1
            '(3)交点算定
            Iret = 1
            '(3.1)区域内になるまで繰り返す
            Do While cc1 <> 0 Or cc2 <> 0
                '(3.2)完全に外
                If ((cc1 And cc2) <> 0) Then
                    ' A shared bit means both ends are beyond the same edge, so no part can be
                    ' inside. This test also keeps the divisions below finite: a vertical segment
                    ' outside the x range carries the same x bit at both ends, and a horizontal
                    ' segment outside the y range carries the same y bit.
                    Iret = -1
                    Exit Do
                End If
                '(3.3)交点位置
                If (cc1 <> 0) Then
                    ' The end that is still outside moves to the first edge its code names,
                    ' checked in the order left, right, below, above.
                    me1 = cc1
                Else
                    me1 = cc2
                End If
                If ((me1 And 1) <> 0) Then
                    px = xmin
                    py = bt1 + dy * (px - al1) / dx
                ElseIf ((me1 And 2) <> 0) Then
                    px = xmax
                    py = bt1 + dy * (px - al1) / dx
                ElseIf ((me1 And 4) <> 0) Then
                    py = ymin
                    px = al1 + dx * (py - bt1) / dy
                ElseIf ((me1 And 8) <> 0) Then
                    py = ymax
                    px = al1 + dx * (py - bt1) / dy
                End If
                ' The moved end is re-coded. It may still be outside another edge, in which case
                ' the loop runs again.
                ccd = 0
                If px < xmin Then
                    ccd = ccd + 1
                End If
                If px > xmax Then
                    ccd = ccd + 2
                End If
                If py < ymin Then
                    ccd = ccd + 4
                End If
                If py > ymax Then
                    ccd = ccd + 8
                End If
                ' Example: rectangle (0,0)-(10,10) and segment (−5,5)-(5,5). End 1 has code 1 and
                ' moves to (0,5) with code 0, so the loop ends with Iret=1.
                If me1 = cc1 Then
                    al1 = px
                    bt1 = py
                    cc1 = ccd
                Else
                    al2 = px
                    bt2 = py
                    cc2 = ccd
                End If
            Loop
        End If
        '==出力=====================================
        If (iinp <> 0) Then
            ' Coordinates are written back whenever write-back was requested, including after a −1
            ' result, when the ends may already have been partly moved.
            Lx1 = al1
            Ly1 = bt1
            Lx2 = al2
            Ly2 = bt2
        End If

    End Sub

    ''' <summary>
    ''' 平面の方程式
    ''' </summary>
    ''' <param name="x0">座標(x)</param>
    ''' <param name="y0">座標(y)</param>
    ''' <param name="z0">座標(z)</param>
    ''' <param name="x1">座標(x)</param>
    ''' <param name="y1">座標(y)</param>
    ''' <param name="z1">座標(z)</param>
    ''' <param name="x2">座標(x)</param>
    ''' <param name="y2">座標(y)</param>
    ''' <param name="z2">座標(z)</param>
    ''' <param name="Ka">平面方程式のA係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kb">平面方程式のB係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kc">平面方程式のC係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kd">平面方程式のD係数。(aX+bY+cZ+d)</param>
    ''' <returns>可否判定</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPlaneEquation(ByVal x0 As Double, ByVal y0 As Double, ByVal z0 As Double,
          ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double,
          ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double,
          ByRef Ka As Double, ByRef Kb As Double, ByRef Kc As Double, ByRef Kd As Double) As Boolean

        ' Computes the same normal as CalcNormalPlane, (P1−P0)×(P2−P0), and sets f4 so that P0
        ' satisfies Ka·x+Kb·y+Kc·z+Kd=0. Example: (0,0,1),(1,0,1),(0,1,1) give (0,0,1,−1), the
        ' plane z=1. The function always returns True, even for collinear points, which give
        ' all-zero coefficients.
        Dim f1 As Double
        Dim f2 As Double
        Dim f3 As Double
        Dim f4 As Double

        Dim a1 As Double
        Dim b1 As Double
        Dim c1 As Double
        Dim a2 As Double
        Dim b2 As Double
        Dim c2 As Double

        '平面法線ベクトル
        a1 = x1 - x0
        b1 = y1 - y0
        c1 = z1 - z0
        a2 = x2 - x0
        b2 = y2 - y0
        c2 = z2 - z0
        '平面方程式
        f1 = b1 * c2 - c1 * b2
        f2 = c1 * a2 - a1 * c2
        f3 = a1 * b2 - b1 * a2
        f4 = -(x0 * (b1 * c2 - c1 * b2) + y0 * (c1 * a2 - a1 * c2) + z0 * (a1 * b2 - b1 * a2))

        GetPlaneEquation = True

        Ka = f1
        Kb = f2
        Kc = f3
        Kd = f4

        Return GetPlaneEquation

    End Function

    ''' <summary>
    ''' ベクトル間の角度
    ''' </summary>
    ''' <param name="Vx1">座標(x)1</param>
    ''' <param name="Vy1">座標(y)1</param>
    ''' <param name="Vx2">座標(x)2</param>
    ''' <param name="Vy2">座標(y)2</param>
    ''' <returns>角度</returns>
    ''' <remarks></remarks>
    Public Shared Function graAngle_2D(ByVal Vx1 As Double, Vy1 As Double, Vx2 As Double, Vy2 As Double) As Double
        ' Angle from vector 1 to vector 2 in radians, counterclockwise positive, built from the
        ' cosine (dot product) and sine (cross product) of the unit vectors. Results run from
        ' about −π/2 to 3π/2, so a clockwise turn of more than 90° is reported as a large positive
        ' angle.
        Dim dGraAngle_2D As Double
        Dim fCos As Double
        Dim fSin As Double
        Dim dl1 As Double
        Dim dl2 As Double
        Dim fDiv As Double

        dGraAngle_2D = 0.0#
        fCos = 0.0
        fSin = 0.0
        dl1 = 0.0
        dl2 = 0.0
        fDiv = 0.0

        'Length
        dl1 = Math.Sqrt(Vx1 * Vx1 + Vy1 * Vy1)
        dl2 = Math.Sqrt(Vx2 * Vx2 + Vy2 * Vy2)
        ' Either vector shorter than 1e-6 yields 0 rather than a division by zero.
        If Math.Abs(dl1) <= 0.000001 Or Math.Abs(dl2) <= 0.000001 Then
            graAngle_2D = 0.0
        Else
            ' Unit
            Dim u1x As Double
            Dim u1y As Double
            Dim u2x As Double
            Dim u2y As Double
            u1x = Vx1 / dl1
            u1y = Vy1 / dl1
            u2x = Vx2 / dl2
            u2y = Vy2 / dl2

            fCos = u1x * u2x + u1y * u2y

            fSin = u1x * u2y - u1y * u2x

            ' When the cosine is within 1e-4 of zero, the tangent would blow up, so ±π/2 is taken
            ' from the sign of the sine.
            If Math.Abs(fCos) <= 0.0001 Then
                '' cosが０の時はπ/2の近傍
                dGraAngle_2D = Math.Sign(fSin) * 3.141592654 / 2.0#
            Else
                '' 角度求める
                fDiv = fSin / fCos
                dGraAngle_2D = Math.Atan(fDiv)
            End If
            ' Atan only covers (−π/2, π/2), so adding π moves the result into quadrants II and
            ' III. Example: (1,0) to (−1,−1) gives cos=sin=−0.707 and Atan(1)=π/4, plus π = 5π/4
            ' (225°). (1,0) to (−1,0) gives π.
            If fSin <= 0.0 And fCos < 0.0 Then
                '第３象限
                dGraAngle_2D = dGraAngle_2D + 3.141592654
            ElseIf fSin >= 0.0 And fCos < 0.0 Then
                '第２象限
                dGraAngle_2D = dGraAngle_2D + 3.141592654
            End If

            graAngle_2D = dGraAngle_2D
        End If
    End Function

    ''' <summary>
    ''' 逆行列
    ''' </summary>
    ''' <param name="MAT">行列</param>
    ''' <param name="Inv">逆行列</param>
    ''' <remarks></remarks>
    Public Shared Sub InverseMatrix(ByVal MAT(,) As Double, ByRef Inv(,) As Double)

        ' Inverse of a rigid transform in the CalcUVNMatrix layout: the 3×3 part is transposed and
        ' the translation becomes −Rᵀ·t. This is the true inverse only when rows 1..3 are
        ' orthonormal, as CalcUVNMatrix makes them when no row had zero length. A new 5×5 array
        ' replaces Inv.
        Inv = New Double(4, 4) {}

        Inv(1, 1) = MAT(1, 1)
        Inv(1, 2) = MAT(2, 1)
        Inv(1, 3) = MAT(3, 1)
        Inv(2, 1) = MAT(1, 2)
        Inv(2, 2) = MAT(2, 2)
        Inv(2, 3) = MAT(3, 2)
        Inv(3, 1) = MAT(1, 3)
        Inv(3, 2) = MAT(2, 3)
        Inv(3, 3) = MAT(3, 3)
        Inv(1, 4) = -(MAT(1, 4) * Inv(1, 1) + MAT(2, 4) * Inv(1, 2) + MAT(3, 4) * Inv(1, 3))
        Inv(2, 4) = -(MAT(1, 4) * Inv(2, 1) + MAT(2, 4) * Inv(2, 2) + MAT(3, 4) * Inv(2, 3))
        Inv(3, 4) = -(MAT(1, 4) * Inv(3, 1) + MAT(2, 4) * Inv(3, 2) + MAT(3, 4) * Inv(3, 3))

    End Sub

    ''' <summary>
    ''' 線円交点
    ''' </summary>
    ''' <param name="Lx1">線左座標(x)</param>
    ''' <param name="Ly1">線左座標(y)</param>
    ''' <param name="Lx2">線右座標(x)</param>
    ''' <param name="Ly2">線右座標(y)</param>
    ''' <param name="CX">円中心座標(x)</param>
    ''' <param name="CY">円中心座標(y)</param>
    ''' <param name="Rr">円半径</param>
    ''' <param name="R1">開始角度</param>
    ''' <param name="R2">終了角度</param>
    ''' <param name="Cx1">交点座標(x)小</param>
    ''' <param name="Cy1">交点座標(y)小</param>
    ''' <param name="Cx2">交点座標(x)大</param>
    ''' <param name="Cy2">交点座標(y)大</param>
    ''' <param name="Iret">判定</param>
    Public Shared Sub LineCircleCrossPoint(ByVal Lx1 As Double, Ly1 As Double, Lx2 As Double, Ly2 As Double,
                                           ByVal CX As Double, CY As Double, Rr As Double, R1 As Double, R2 As Double,
                                           ByRef Cx1 As Double, ByRef Cy1 As Double, ByRef Cx2 As Double, ByRef Cy2 As Double,
                                           ByRef Iret As Integer)

        ' Intersects the infinite line through L1 and L2 with a circle and records per-point flags
        ' in Iret. &H1 means point 1 exists, &H2 that it lies inside the segment's bounding box,
        ' and &H4 that it lies on the arc from R1 to R2 in radians. &H10, &H20 and &H40 are the
        ' same flags for point 2. When both points exist, point 1 ends up being the one nearer L1.
        Dim a As Double           '直線の式    ax+by+c=0の係数
        Dim b As Double
        Dim c As Double
        Dim d As Double           '円の式   x2+y2+dx+ey+f=0の係数
        Dim e As Double
        Dim f As Double
        Dim g As Double           '(y)
        Dim h As Double           '係数 (y)
        Dim i As Double           '   (y)
        Dim j As Double           '判別位
        Dim n As Double           'x    交点の解 （自動微分式用）
        Dim o As Double           'y
        Dim x As Double           'x
        Dim y As Double           'y

        Dim al1 As Double         '直線の左座標　ｘ座標　
        Dim bt1 As Double         '     左座標　ｙ座標　
        Dim al2 As Double         '     右座標　ｘ座標　
        Dim bt2 As Double         '     右座標　ｙ座標　
        Dim xx0 As Double         '円の中心座標　ｘ座標
        Dim yy0 As Double         '円の中心座標　ｙ座標
        Dim r0 As Double          '円の半径
        Dim thet1 As Double       '約半径線の開始角度
        Dim thet2 As Double       '約半径線の終了角度

        al1 = Lx1
        bt1 = Ly1
        al2 = Lx2
        bt2 = Ly2

        xx0 = CX
        yy0 = CY
        r0 = Rr
        thet1 = R1
        thet2 = R2
        '弧の開始角度から終了角度の向きがラジアンと同じ

        Iret = 0        '返り値をクリア
        ' These are cleared so the outputs are 0 when there is no intersection, and the second
        ' point is 0 for a tangent.
        n = 0.0#        'nをクリア
        o = 0.0#        'oをクリア
        x = 0.0#        'xをクリア
        y = 0.0#        'yをクリア

        '線分   ax+by+c=0

        a = bt1 - bt2
        ' Line through the two points as a·x + b·y + c = 0, with a = y1−y2 and b = x2−x1.
        b = al2 - al1
        c = al1 * bt2 - al2 * bt1

        '円     x2+y2+dx+ey+f=0

        d = -2.0 * xx0
        ' The circle (x−xx0)² + (y−yy0)² = r0² is expanded to x² + y² + d·x + e·y + f = 0.
        e = -2.0 * yy0
        f = xx0 * xx0 + yy0 * yy0 - r0 * r0


        ' Substituting the line eliminates x when |a| ≥ |b| (solve for y, kept in o) and y
        ' otherwise (solve for x, kept in n). The back-substitution through the line equation then
        ' divides by its larger coefficient.
        If (Math.Abs(a) >= Math.Abs(b)) Then
            g = a * a + b * b
            h = 2.0 * b * c + a * a * e - a * b * d
            i = c * c - a * c * d + a * a * f
            ' j is the discriminant of g·t² + h·t + i = 0. Negative means no crossing, exactly
            ' zero means a tangent with only point 1, and positive means two points.
            j = h * h - 4.0 * g * i
            If (j >= 0.0#) Then
                If (j = 0.0#) Then
                    Iret = Iret Or &H1
                    o = -h / (2.0 * g)
                    n = -(b * o + c) / a
                Else
                    j = Math.Sqrt(j)
                    Iret = Iret Or &H1
                    o = (-h + j) / (2.0 * g)
                    n = -(b * o + c) / a
                    Iret = Iret Or &H10
                    y = (-h - j) / (2.0 * g)
                    x = -(b * y + c) / a
                End If
            End If
        Else
            ' Example: line (−2,0)-(2,0) and a circle at (0,0) with r0=1. This gives a=0, b=4,
            ' c=0, d=e=0 and f=−1, so g=16, h=0, i=−16 and j=1024, leading to n=1 and x=−1 with
            ' o=y=0.
            g = a * a + b * b
            h = 2.0 * a * c + b * b * d - a * b * e
            i = c * c - b * c * e + b * b * f
            j = h * h - 4.0 * g * i
            If (j >= 0.0#) Then
                If (j = 0.0#) Then
                    Iret = Iret Or &H1
                    n = -h / (2.0 * g)
                    o = -(a * n + c) / b
                Else
                    j = Math.Sqrt(j)
                    Iret = Iret Or &H1
                    n = (-h + j) / (2.0 * g)
                    o = -(a * n + c) / b
                    Iret = Iret Or &H10
                    x = (-h - j) / (2.0 * g)
                    y = -(a * x + c) / b
                End If
            End If
        End If

        '2座標
        a = al1
        ' a..d are reused as the segment's bounding box: a,b hold the lower x,y and c,d the upper
        ' x,y.
        b = bt1
        c = al2
        d = bt2

        If (a > c) Then
            e = a
            a = c
            c = e
        End If

        If (b > d) Then
            e = b
            b = d
            d = e
        End If

        If ((Iret And &H1) <> 0) Then

            ' A point counts as on the segment when it lies in the segment's bounding box, using
            ' exact comparisons.
            If ((a <= n And n <= c) And (b <= o And o <= d)) Then
                Iret = Iret Or &H2
            End If

            ' Equal start and end angles mean a full circle; otherwise ne checks the point's polar
            ' angle against the arc.
            If (thet1 = thet2) Then
                Iret = Iret Or &H4
            ElseIf (ne(n, o, xx0, yy0, thet1, thet2) <> 0) Then
                Iret = Iret Or &H4
            End If

        End If

        If ((Iret And &H10) <> 0) Then

            If ((a <= x And x <= c) And (b <= y And y <= d)) Then
                Iret = Iret Or &H20
            End If

            If (thet1 = thet2) Then
                Iret = Iret Or &H40
            ElseIf (ne(x, y, xx0, yy0, thet1, thet2) <> 0) Then
                Iret = Iret Or &H40
            End If

        End If

        ' When both points exist and point 1 is farther from L1, the points and their flag groups
        ' are exchanged. Iret / &H10 moves the high group down and Iret * &H10 moves the low group
        ' up before masking. In the example, (1,0) is 9 squared units from (−2,0) against 1 for
        ' (−1,0). So Cx1 becomes −1, Cx2 becomes 1, and Iret stays &H77 because both groups are
        ' equal.
        If ((Iret And &H11) = &H11) Then

            If (((n - al1) * (n - al1) + (o - bt1) * (o - bt1)) > (((x - al1) * (x - al1) + (y - bt1) * (y - bt1)))) Then
                a = Iret / &H10
                b = Iret * &H10
                Iret = (a And &HF) Or (b And &HF0)
                c = n
                d = o
                n = x
                o = y
                x = c
                y = d
            End If

        End If

        Cx1 = n
        Cy1 = o
        Cx2 = x
        Cy2 = y

        Return

    End Sub

    ''' <summary>
    ''' Returns −1 when the polar angle of (a,b) about the centre (c,d) falls within the
    ''' counterclockwise arc from e to f in radians, and 0 otherwise.
    ''' </summary>
    Private Shared Function ne(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Double, ByVal f As Double) As Integer
        Dim wang As Double

        ' wang is a fresh local that is always zero here, so it is set to π on every call.
        If (wang = 0.0#) Then
            wang = Math.Atan(1.0#) * 4.0#
        End If
        '--  始点(a,b)=>の場所を原点とする
        Dim sx As Double
        Dim sy As Double
        Dim al As Double
        ' The angle comes from Atan of the smaller component over the larger, which keeps the
        ' ratio within ±1, and is shifted by π for the left or lower half. The result lies between
        ' −π/4 and 7π/4.
        sx = a - c
        sy = b - d
        '-   始点（0,0）点を円の中心座標(e,f)とする系での偏角(vang)
        If (Math.Abs(sx) > Math.Abs(sy)) Then
            al = Math.Atan(sy / sx)
            If (sx < 0.0#) Then
                al = al + wang
            End If
        Else
            al = wang / 2.0# - Math.Atan(sx / sy)
            If (sy < 0.0#) Then
                al = al + wang
            End If
        End If
        '--  初期に>=0にする.Fis<wang<Fieの表し方で
        While (al >= e)
            al = al - wang * 2.0#
        End While
        ' al is now below e + 2π, and at least e unless it began 2π or more below e. The next loop
        ' brings f into (e, e + 2π] on the same terms, so the sweep is never longer than one turn.
        al = al + wang * 2.0#


        'From> 0 <=>To
        While (f > e)
            f = f - wang * 2.0#
        End While
        'From> 0 <=>To
        f = f + wang * 2.0#

        '(3)(vang,Fis,Fie)の大小関係を調べる

        If (e <= al And al <= f) Then GoTo LABEL_01
        ' Example: e=0, f=π/2 and a point at offset (1,1) give al=π/2 − Atan(1)=π/4 with f staying
        ' π/2. Since 0 ≤ π/4 ≤ π/2, the result is −1.
        Return 0
LABEL_01:
        Return -1

    End Function
#Region "Drawの計算後の距離算出"

    ''' <summary>
    ''' 直線から点の距離
    ''' </summary>
    ''' <param name="Lx1">座標(x)</param>
    ''' <param name="Ly1">座標(y)</param>
    ''' <param name="Lx2">座標(x)</param>
    ''' <param name="Ly2">座標(y)</param>
    ''' <param name="Px">座標(x)</param>
    ''' <param name="Py">座標(y)</param>
    ''' <returns>距離</returns>
    ''' <remarks></remarks>
    Public Shared Function LinePointDist(ByVal Lx1 As Double,
                          ByVal Ly1 As Double,
                          ByVal Lx2 As Double,
                          ByVal Ly2 As Double,
                          ByVal Px As Double,
                          ByVal Py As Double) As Double

        ' Signed perpendicular distance from P to the line L1→L2, positive for points to the left
        ' of that direction; take Abs when a plain length is needed. Example: line (0,0)-(1,0)
        ' gives +1 for P=(0,1) and −1 for P=(0,−1).
        Dim a As Double
        Dim b As Double

        a = -(Ly2 - Ly1)
        b = Lx2 - Lx1
        '非常時
        If (Math.Abs(a) <= nc And Math.Abs(b) <= nc) Then
            ' When L1 and L2 are within nc in both axes, the plain distance to L1 is returned
            ' instead, which is never negative.
            LinePointDist = Math.Sqrt((Px - Lx1) * (Px - Lx1) + (Py - Ly1) * (Py - Ly1))
        Else
            LinePointDist = (a * Px + b * Py + (Lx1 * (Ly2 - Ly1) - Ly1 * (Lx2 - Lx1))) / Math.Sqrt(a * a + b * b)
        End If

        Return LinePointDist

    End Function

    ''' <summary>
    ''' 線分の下方手前の点の距離
    ''' </summary>
    ''' <param name="Lx1">座標(x)</param>
    ''' <param name="Ly1">座標(y)</param>
    ''' <param name="Lx2">座標(x)</param>
    ''' <param name="Ly2">座標(y)</param>
    ''' <param name="Px">座標(x)</param>
    ''' <param name="Py">座標(y)</param>
    ''' <returns>距離</returns>
    ''' <remarks></remarks>
    Public Shared Function LinePointDistArea(ByVal Lx1 As Double,
                          ByVal Ly1 As Double,
                          ByVal Lx2 As Double,
                          ByVal Ly2 As Double,
                          ByVal Px As Double,
                          ByVal Py As Double) As Double
        ' Returns the LinePointDist value only when P projects onto the segment itself; otherwise
        ' it returns Double.MaxValue as a marker.
        Dim a As Double
        Dim b As Double
        Dim c As Double
        Dim d As Double
        Dim x As Double
        Dim y As Double
        Dim t1 As Double
        Dim t2 As Double

        a = Lx1
        b = Ly1
        c = Lx2
        d = Ly2
        x = Px
        y = Py

        LinePointDistArea = Double.MaxValue
        ' t1 and t2 are the dot products of P−L1 with L2−L1 and of P−L2 with L1−L2. Both
        ' non-negative, with nc of slack, means the foot of the perpendicular lies between the
        ' ends. Example: segment (0,0)-(4,0) and P=(5,1) give t1=20 and t2=−4, so the result is
        ' MaxValue.
        t1 = (x - a) * (c - a) + (y - b) * (d - b)
        t2 = (x - c) * (a - c) + (y - d) * (b - d)

        If (-nc <= t1 And -nc <= t2) Then
            LinePointDistArea = LinePointDist(a, b, c, d, x, y)
        End If

        Return LinePointDistArea

    End Function

    ''' <summary>
    ''' 測定点の補正
    ''' </summary>
    ''' <param name="x">座標(x)</param>
    ''' <param name="y">座標(y)</param>
    ''' <param name="z">座標(z)</param>
    ''' <param name="Qmat">ビュー変換行列</param>
    ''' <param name="Tx">座標(x)</param>
    ''' <param name="Ty">座標(y)</param>
    ''' <param name="Tz">座標(z)</param>
    ''' <remarks></remarks>
    Public Shared Sub Observation(ByVal x As Double,
               ByVal y As Double,
               ByVal z As Double,
               ByVal Qmat(,) As Double,
               ByRef Tx As Double,
               ByRef Ty As Double,
               ByRef Tz As Double)


        ' Applies rows 1..3 of a CalcUVNMatrix-style matrix to (x,y,z), with column 4 as the
        ' translation; index 0 and row 4 are never read.
        Tx = x * Qmat(1, 1) + y * Qmat(1, 2) + z * Qmat(1, 3) + Qmat(1, 4)
        Ty = x * Qmat(2, 1) + y * Qmat(2, 2) + z * Qmat(2, 3) + Qmat(2, 4)
        Tz = x * Qmat(3, 1) + y * Qmat(3, 2) + z * Qmat(3, 3) + Qmat(3, 4)

    End Sub

    ''' <summary>
    ''' 平面の方程式と点の距離算出
    ''' </summary>
    ''' <param name="Ka">平面方程式のA係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kb">平面方程式のB係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kc">平面方程式のC係数。(a(X-x0)+b(Y-y0)+c(Z-z0))</param>
    ''' <param name="Kd">平面方程式のD係数。(aX+bY+cZ+d)</param>
    ''' <param name="Px">座標(x)</param>
    ''' <param name="Py">座標(y)</param>
    ''' <param name="Pz">座標(z)</param>
    ''' <returns>距離</returns>
    Public Shared Function PlanePointDist(ByVal Ka As Double,
                      ByVal Kb As Double,
                      ByVal Kc As Double,
                      ByVal Kd As Double,
                      ByVal Px As Double,
                      ByVal Py As Double,
                      ByVal Pz As Double) As Double

        ' Signed distance from P to the plane Ka·x + Kb·y + Kc·z + Kd = 0, positive on the side
        ' the normal points to. The coefficients need not be normalised, and a zero normal yields
        ' 0.
        Dim p As Double

        '姿勢ベクトル
        p = System.Math.Sqrt(Ka * Ka + Kb * Kb + Kc * Kc)

        If (p <> 0.0#) Then
            PlanePointDist = (Ka * Px + Kb * Py + Kc * Pz + Kd) / p
        Else
            PlanePointDist = 0.0#
        End If
        Return PlanePointDist

    End Function

    ''' <summary>
    ''' オリジンから座標に対する角度
    ''' </summary>
    ''' <param name="Ox">座標(x)</param>
    ''' <param name="Oy">座標(y)</param>
    ''' <param name="Px">座標(x)</param>
    ''' <param name="Py">座標(y)</param>
    ''' <returns>角度</returns>
    ''' <remarks></remarks>
    Public Shared Function PointPointDegree(ByVal Ox As Double,
                         ByVal Oy As Double,
                         ByVal Px As Double,
                         ByVal Py As Double) As Double

        ' Angle in degrees of the line from O to P, ignoring its sense, with results in (−90, 90].
        ' So (1,1) and (−1,−1) both give 45, and (−1,1) gives −45.
        Dim a As Double
        Dim e As Double
        Dim n As Double

        a = Math.Atan(1.0#) * 4.0#
        e = Px - Ox
        n = Py - Oy
        ' A horizontal offset, including coincident points, returns 0 before any division, and a
        ' vertical offset returns 90.
        If n = 0.0 Then
            PointPointDegree = 0.0#
            GoTo LABEL_0
        End If

        If e = 0.0 Then
            PointPointDegree = 90.0#
            GoTo LABEL_0
        End If

        ' Atan is applied to the smaller-over-larger ratio. For steep lines, 90 − Atan(e/n) is
        ' used and wrapped back into (−90, 90]. Example: offset (−1,2) gives 90 − (−26.57) =
        ' 116.57, which wraps to −63.43.
        If Math.Abs(e) >= Math.Abs(n) Then
            PointPointDegree = Math.Atan(n / e) * 180.0# / a
        Else
            PointPointDegree = 90.0# - Math.Atan(e / n) * 180.0# / a
            If PointPointDegree < -90.0# Then
                PointPointDegree = PointPointDegree + 180.0#
            ElseIf PointPointDegree > 90.0# Then
                PointPointDegree = PointPointDegree - 180.0#
            End If
        End If

LABEL_0:
        Return PointPointDegree

    End Function
    ''' <summary>
    ''' ２座標から角度(360度)
    ''' </summary>
    ''' <param name="X1">座標(x)1</param>
    ''' <param name="Y1">座標(y)1</param>
    ''' <param name="X2">座標(x)2</param>
    ''' <param name="Y2">座標(y)2</param>
    ''' <returns>角度</returns>
    ''' <remarks></remarks>
    Public Shared Function PointPointDegree360(ByVal X1 As Double,
                         ByVal Y1 As Double,
                         ByVal X2 As Double,
                         ByVal Y2 As Double) As Double
        ' Direction from point 1 to point 2 in degrees, in [0, 360), counterclockwise from +x. The
        ' local nc (1e-4) hides the class constant: offsets within it snap to 0, 90, 180 or 270,
        ' and coincident points give 270.
        Dim nc As Double


        nc = 0.0001
        PointPointDegree360 = 0.0#
        If Math.Abs(X1 - X2) < nc Then
            If Y1 < Y2 Then
                PointPointDegree360 = 90.0
            Else
                PointPointDegree360 = 270.0
            End If
        ElseIf Math.Abs(Y1 - Y2) < nc Then
            If X1 < X2 Then
                PointPointDegree360 = 0.0
            Else
                PointPointDegree360 = 180.0
            End If
        Else
            PointPointDegree360 = PointPointDegree(X1, Y1, X2, Y2)
            ' PointPointDegree only gives (−90, 90], so 180 is added when point 2 lies to the
            ' left, and 360 when the result is still negative. Example: (0,0)→(−1,−1) gives 45 +
            ' 180 = 225, and (0,0)→(1,−1) gives −45 + 360 = 315.
            If X2 < X1 Then
                PointPointDegree360 = PointPointDegree360 + 180.0
            End If
            If PointPointDegree360 < 0.0 Then
                PointPointDegree360 = PointPointDegree360 + 360.0
            End If
        End If

        Return PointPointDegree360

    End Function
    ''' <summary>
    ''' 座標間の距離
    ''' </summary>
    ''' <param name="Ox">座標(x)</param>
    ''' <param name="Oy">座標(y)</param>
    ''' <param name="Px">座標(x)</param>
    ''' <param name="Py">座標(y)</param>
    ''' <returns>距離</returns>
    ''' <remarks></remarks>
    Public Shared Function PointPointDist(ByVal Ox As Double,
                        ByVal Oy As Double,
                        ByVal Px As Double,
                        ByVal Py As Double) As Double

        PointPointDist = System.Math.Sqrt((Px - Ox) * (Px - Ox) + (Py - Oy) * (Py - Oy))

        Return PointPointDist

    End Function

    ''' <summary>
    ''' ３次元座標点の距離
    ''' </summary>
    ''' <param name="Ox">座標(x)</param>
    ''' <param name="Oy">座標(y)</param>
    ''' <param name="Oz">座標(z)</param>
    ''' <param name="Px">座標(x)</param>
    ''' <param name="Py">座標(y)</param>
    ''' <param name="Pz">座標(z)</param>
    ''' <returns>距離</returns>
    ''' <remarks></remarks>
    Public Shared Function PointPointDist3D(ByVal Ox As Double,
                        ByVal Oy As Double,
                        ByVal Oz As Double,
                        ByVal Px As Double,
                        ByVal Py As Double,
                        ByVal Pz As Double) As Double

        PointPointDist3D = System.Math.Sqrt((Px - Ox) * (Px - Ox) + (Py - Oy) * (Py - Oy) + (Pz - Oz) * (Pz - Oz))

        Return PointPointDist3D

    End Function

    ''' <summary>
    ''' 移動した点から回転後の座標の算定
    ''' </summary>
    ''' <param name="CX">中心座標(x)</param>
    ''' <param name="CY">中心座標(y)</param>
    ''' <param name="Deg">回転角度[deg]</param>
    ''' <param name="Rx">回転後座標(x)</param>
    ''' <param name="Ry">回転後座標(y)</param>
    ''' <remarks></remarks>
    Public Shared Sub Rotate(ByVal CX As Double,
                             ByVal CY As Double,
                             ByVal Deg As Double,
                             ByRef Rx As Double,
                             ByRef Ry As Double)

        ' Rotates (Rx,Ry) counterclockwise about (CX,CY) by Deg degrees, replacing the ByRef
        ' inputs. Example: centre (0,0), point (1,0) and Deg=90 give (0,1) up to rounding.
        Dim ox As Double
        Dim oy As Double
        Dim ax As Double
        Dim ay As Double
        Dim sx As Double
        Dim sy As Double
        Dim a As Double
        Dim s As Double
        Dim c As Double

        ox = CX
        oy = CY
        ax = Rx
        ay = Ry

        a = Math.Atan(1.0#) * 4.0# / 180.0#
        s = Math.Sin(Deg * a)
        c = Math.Cos(Deg * a)

        ' The original point is held in ax and ay, so both new coordinates are computed from the
        ' unrotated values.
        sx = ox + (ax - ox) * c - (ay - oy) * s
        sy = oy + (ax - ox) * s + (ay - oy) * c

        Rx = sx
        Ry = sy

    End Sub

    ''' <summary>
    ''' 単位ベクトル
    ''' </summary>
    ''' <param name="Vx">座標(x)</param>
    ''' <param name="Vy">座標(y)</param>
    ''' <param name="Vz">座標(z)</param>
    ''' <remarks></remarks>
    Public Shared Sub TransUnit(ByRef Vx As Double,
                                ByRef Vy As Double,
                                ByRef Vz As Double)

        Dim p As Double

        ' Scales the vector to length 1 in place; a zero vector stays zero instead of being
        ' divided.
        p = Math.Sqrt(Vx ^ 2 + Vy ^ 2 + Vz ^ 2)
        If (p = 0.0#) Then
            Vx = 0.0#
            Vy = 0.0#
            Vz = 0.0#
        Else
            Vx = Vx / p
            Vy = Vy / p
            Vz = Vz / p
        End If

    End Sub

#End Region ' Drawの計算後の距離算出

    ''' <summary>
    ''' Returns True for a loop of exactly four curves in which no two sides cross strictly inside
    ''' both of them; sides that only touch at shared corners pass. Side lengths and corner angles
    ''' are not compared. Each curve is cast to Line, so a loop containing an arc makes the cast
    ''' throw.
    ''' </summary>
    Public Function IsCurveLoopRectangle(curveLoop As Autodesk.Revit.DB.CurveLoop) As Boolean
        If curveLoop.Count = 4 Then
            For i As Integer = 0 To 2
                For j As Integer = i + 1 To 3
                    Dim line1 As Autodesk.Revit.DB.Line = CType(curveLoop.ElementAt(i), Autodesk.Revit.DB.Line)
                    Dim line2 As Autodesk.Revit.DB.Line = CType(curveLoop.ElementAt(j), Autodesk.Revit.DB.Line)

                    If AreLinesIntersecting(line1, line2) Then
                        Return False ' Lines are intersecting, not a rectangle
                    End If
                Next
            Next

            Dim line01 As Autodesk.Revit.DB.Line = CType(curveLoop.ElementAt(3), Autodesk.Revit.DB.Line)
            Dim line02 As Autodesk.Revit.DB.Line = CType(curveLoop.ElementAt(0), Autodesk.Revit.DB.Line)

            If AreLinesIntersecting(line01, line02) Then
                Return False ' Lines are intersecting, not a rectangle
            End If

            Return True
        End If

        Return False ' The curve loop does not correspond to a rectangle
    End Function
    ''' <summary>
    ''' Tests whether two segments cross at an interior point of both, using the crossing's
    ''' parameter along each segment (0 at the start, 1 at the end). Parallel or collinear segments
    ''' return False even when they overlap.
    ''' </summary>
    Public Function AreLinesIntersecting(line1 As Autodesk.Revit.DB.Line, line2 As Autodesk.Revit.DB.Line) As Boolean
        ' Create vectors representing the two lines
        Dim vector1 As Autodesk.Revit.DB.XYZ = line1.GetEndPoint(0)
        Dim vector2 As Autodesk.Revit.DB.XYZ = line1.GetEndPoint(1)
        Dim vector3 As Autodesk.Revit.DB.XYZ = line2.GetEndPoint(0)
        Dim vector4 As Autodesk.Revit.DB.XYZ = line2.GetEndPoint(1)

        ' Check if the lines are parallel
        Dim direction1 As Autodesk.Revit.DB.XYZ = vector2 - vector1
        Dim direction2 As Autodesk.Revit.DB.XYZ = vector4 - vector3
        Dim crossProduct As Autodesk.Revit.DB.XYZ = direction1.CrossProduct(direction2)

        If crossProduct.IsZeroLength() Then
            Return False ' Lines are parallel, no intersection
        End If

        ' Calculate the intersection parameters along each line
        Dim differenceVector As Autodesk.Revit.DB.XYZ = vector3 - vector1
        Dim crossSquared As Double = crossProduct.DotProduct(crossProduct)
        ' The first parameter is ((P3−P1)×d2)·(d1×d2)/|d1×d2|², and the second is the same with
        ' d1. Example: (0,0,0)-(2,0,0) and (1,−1,0)-(1,1,0) give d1×d2=(0,0,4), crossSquared=16
        ' and both numerators 8. Both parameters are then 0.5, so the result is True.
        Dim intersectionParameter As Double = differenceVector.CrossProduct(direction2).DotProduct(crossProduct) / crossSquared
        Dim otherParameter As Double = differenceVector.CrossProduct(direction1).DotProduct(crossProduct) / crossSquared

        ' Check if the intersection is inside both line segments; lines that only meet at an end,
        ' as adjacent sides of a loop do at their corner, do not count
        Return intersectionParameter > nd AndAlso intersectionParameter < 1 - nd AndAlso otherParameter > nd AndAlso otherParameter < 1 - nd
    End Function
    ''' <summary>
    ''' Get the start point of a family instance
    ''' </summary>
    ''' <param name="instance">The family instance</param>
    ''' <returns>The start point (XYZ)</returns>
    Public Shared Function GetFamilyInstanceStartPoint(instance As Autodesk.Revit.DB.FamilyInstance) As Autodesk.Revit.DB.XYZ
        ' Expects a point-placed instance: a location of any other kind makes the cast fail. The
        ' location point is returned as it is.
        Dim loc As Autodesk.Revit.DB.Location = instance.Location
        Dim locc = CType(loc, Autodesk.Revit.DB.LocationPoint)
        Dim startPoint As Autodesk.Revit.DB.XYZ = locc.Point
        Return startPoint
    End Function

    ''' <summary>
    ''' Get the end point of a family instance
    ''' </summary>
    ''' <param name="instance">The family instance</param>
    ''' <returns>The end point (XYZ)</returns>
    Public Shared Function GetFamilyInstanceEndPoint(instance As Autodesk.Revit.DB.FamilyInstance) As Autodesk.Revit.DB.XYZ
        Dim loc As Autodesk.Revit.DB.Location = instance.Location
        Dim endPoint As Autodesk.Revit.DB.XYZ

        ' Point-placed instances return their single point. Any other location is cast to
        ' LocationCurve, and the curve's end at index 1 is returned.
        If TypeOf loc Is Autodesk.Revit.DB.LocationPoint Then
            endPoint = (CType(loc, Autodesk.Revit.DB.LocationPoint)).Point
        Else
            Dim curve As Autodesk.Revit.DB.Curve = (CType(loc, Autodesk.Revit.DB.LocationCurve)).Curve
            endPoint = curve.GetEndPoint(1)
        End If

        Return endPoint
    End Function

    ''' <summary>
    ''' Get the coordinate (Z) of a family instance
    ''' </summary>
    ''' <param name="instance">The family instance</param>
    ''' <returns>The Z coordinate (Double)</returns>
    Public Shared Function GetFamilyInstanceZCoordinate(instance As Autodesk.Revit.DB.FamilyInstance) As Double
        Dim loc As Autodesk.Revit.DB.Location = instance.Location
        ' Point-placed instances give their Z; all others give −1.0, a marker that a genuine Z of
        ' −1.0 also matches.
        If TypeOf loc Is Autodesk.Revit.DB.LocationPoint Then
            Dim location_ As Autodesk.Revit.DB.LocationPoint = CType(loc, Autodesk.Revit.DB.LocationPoint)
            Dim zCoordinate As Double = location_.Point.Z
            Return zCoordinate
        Else
            Return -1.0
        End If
    End Function

    ''' <summary>
    ''' Get the coordinate (Z) of a family instance
    ''' </summary>
    ''' <param name="instance">The family instance</param>
    ''' <returns>The Z coordinate (Double)</returns>
    Public Shared Function GetFamilyInstanceZCoordinate2(instance As Autodesk.Revit.DB.FamilyInstance, i_sw As Integer) As Double
        Dim loc As Autodesk.Revit.DB.Location = instance.Location
        ' Curve-based counterpart: i_sw picks the curve end passed to GetEndPoint, 0 for the start
        ' and 1 for the end. Non-curve locations give −1.0.
        If TypeOf loc Is Autodesk.Revit.DB.LocationCurve Then
            Dim lc As Autodesk.Revit.DB.LocationCurve = CType(loc, Autodesk.Revit.DB.LocationCurve)
            Dim c As Autodesk.Revit.DB.Curve = lc.Curve
            Dim zCoordinate As Double = c.GetEndPoint(i_sw).Z
            Return zCoordinate
        Else
            Return -1.0
        End If
    End Function

    ''' <summary>
    ''' Get the start point of a family instance
    ''' </summary>
    ''' <param name="instance">The family instance</param>
    ''' <returns>The start point (XYZ)</returns>
    Public Shared Function GetFamilyInstanceCoordinates(instance As Autodesk.Revit.DB.FamilyInstance, i_sw As Integer) As Autodesk.Revit.DB.XYZ
        ' (−1,−1,−1) is returned for locations that are not curves. For curves, i_sw selects the
        ' end as in GetFamilyInstanceZCoordinate2.
        Dim ret As New Autodesk.Revit.DB.XYZ(-1.0, -1.0, -1.0)
        Dim loc As Autodesk.Revit.DB.Location = instance.Location
        If TypeOf loc Is Autodesk.Revit.DB.LocationCurve Then
            Dim startPoint As Autodesk.Revit.DB.XYZ
            Dim c As Autodesk.Revit.DB.Curve = CType(loc, Autodesk.Revit.DB.LocationCurve).Curve
            startPoint = c.GetEndPoint(i_sw)
            Return startPoint
        Else
            Return ret
        End If
    End Function

    ''' <summary>
    ''' Returns True when every tessellation point of every curve in loop 1 lies inside loop 2 by
    ''' the even-odd test in PointInPolygon. Only X and Y are compared, and an empty loop 1 gives
    ''' True.
    ''' </summary>
    Public Function IsCurveLoopInsideOtherCurveLoop(curveLoop1 As Autodesk.Revit.DB.CurveLoop, curveLoop2 As Autodesk.Revit.DB.CurveLoop) As Boolean
        For Each curve1 As Autodesk.Revit.DB.Curve In curveLoop1
            For Each point1 As Autodesk.Revit.DB.XYZ In curve1.Tessellate()
                If Not IsPointInsideCurveLoop(point1, curveLoop2) Then
                    Return False ' At least one point of curveLoop1 is outside curveLoop2
                End If
            Next
        Next

        Return True ' All points of curveLoop1 are inside curveLoop2
    End Function

    Public Function IsPointInsideCurveLoop(point As Autodesk.Revit.DB.XYZ, curveLoop As Autodesk.Revit.DB.CurveLoop) As Boolean
        ' The polygon is the concatenated tessellation of each curve in loop order. Neighbouring
        ' curves share an end, so vertices repeat. The zero-length edges this creates have equal Y
        ' at both ends and never pass the crossing test. The polygon is rebuilt on every call.
        Dim polygonVertices As List(Of Autodesk.Revit.DB.XYZ) = (CType(curveLoop, System.Collections.Generic.IEnumerable(Of Autodesk.Revit.DB.Curve))).SelectMany(Function(curve1) curve1.Tessellate()).ToList()
        Return PointInPolygon(point, polygonVertices)
    End Function

    ''' <summary>
    ''' Even-odd ray casting in the XY plane: a ray from the point towards +x toggles isInside at
    ''' each edge it crosses. Z is ignored, and points exactly on an edge may go either way.
    ''' </summary>
    Public Function PointInPolygon(point As Autodesk.Revit.DB.XYZ, polygonVertices As List(Of Autodesk.Revit.DB.XYZ)) As Boolean
        Dim isInside As Boolean = False

        ' j trails i by one and starts at the last vertex, so the first edge examined is the
        ' closing edge from the last vertex back to the first.
        Dim j As Integer = polygonVertices.Count - 1
        For i As Integer = 0 To polygonVertices.Count - 1
            If (polygonVertices(i).Y > point.Y) <> (polygonVertices(j).Y > point.Y) Then
                ' This is the edge's x at the point's height. The division is reached only when
                ' the two Y values lie on opposite sides of point.Y, so they differ. Example:
                ' square (0,0),(2,0),(2,2),(0,2) and point (1,1): only the edge at x=2 lies to the
                ' right, giving one crossing and True.
                If point.X < (polygonVertices(j).X - polygonVertices(i).X) * (point.Y - polygonVertices(i).Y) / (polygonVertices(j).Y - polygonVertices(i).Y) + polygonVertices(i).X Then
                    isInside = Not isInside
                End If
            End If
            j = i
        Next

        Return isInside
    End Function

End Class
