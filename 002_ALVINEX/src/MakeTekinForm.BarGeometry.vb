' Turns block positions of one structure record into chains of bound Revit lines, rewrites two
' points of a hoop record, and provides two lookup tables: a bend depth chosen from diameter and
' mode, and a size-to-size map. CollectBlockCurves walks the blocks of one
' Detail3D_KisoKuiStructureSub in a fixed order and places each segment into one of five
' caller-owned lists. Each segment starts where the previous one ended. Each point is converted
' with ConvertTool.mm2inch and shifted by the form's RevitOriginX/Y/Z fields; heights also get the
' converted Z1level. ComputeHoopPoints edits the form's Detail3DArrayNew_Gir array in place, and
' SelectMageDepth reads the LaFlg and TALTANORMage fields, so those must be set before either is
' called.
Imports Autodesk.Revit.DB
Imports ALVINEX.CalcFigure
Imports ALVINEX.RevitData
Imports ALVINEX.SIRCADdata
Imports ALVINEX.DoSIRCAD

Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Chooses a fixed chain layout from k.BlockN (1, 5 or 9) and builds one Line per consecutive
    ''' pair of points. UP_MainLine takes the upper chain; the other four lists receive only
    ''' segments routed by the Deg = 180 tests in the nine-block, three-point case. SXYZ and EXYZ
    ''' are outputs and end up holding the ends of the last segment built. For any other BlockN no
    ''' line is added and SXYZ/EXYZ keep the caller's values.
    ''' </summary>
    Private Sub CollectBlockCurves(ByRef UP_MainLine As IList(Of Curve), ByRef UP_RMainLine As IList(Of Curve), ByRef DOWN_Line As IList(Of Curve), ByRef DOWN_RLine As IList(Of Curve), ByRef DOWN_Main2Line As IList(Of Curve), k As ScadPolyStructure.Detail3D_KisoKuiStructureSub, ByRef SXYZ As XYZ, ByRef EXYZ As XYZ)

        ' UP_MainLine is not cleared here, so its earlier contents stay and new segments are
        ' appended after them; the other four lists always start empty.
        UP_RMainLine.Clear()
        DOWN_Line.Clear()
        DOWN_RLine.Clear()
        DOWN_Main2Line.Clear()

        ' Once a segment is built, x2/y2/z2 already hold converted coordinates and are copied into
        ' x1/y1/z1 as the next segment's start, so they must not be converted a second time.
        Dim x1 As Double
        Dim y1 As Double
        Dim z1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim z2 As Double
        Dim LineBase As Line


        ' A single block yields exactly one line, from Pos(1) to Pos(2), and the method returns at
        ' once.
        If k.BlockN = 1 Then
            x1 = ConvertTool.mm2inch(k.Block(1).Pos(1).X) + RevitOriginX
            y1 = ConvertTool.mm2inch(k.Block(1).Pos(1).Y) + RevitOriginY
            ' Heights get the converted Z1level in addition to the origin, so every Z in this
            ' method is lifted by the same level offset. X and Y are not.
            z1 = ConvertTool.mm2inch(k.Block(1).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
            x2 = ConvertTool.mm2inch(k.Block(1).Pos(2).X) + RevitOriginX
            y2 = ConvertTool.mm2inch(k.Block(1).Pos(2).Y) + RevitOriginY
            z2 = ConvertTool.mm2inch(k.Block(1).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
            SXYZ = New XYZ(x1, y1, z1)
            EXYZ = New XYZ(x2, y2, z2)

            ' Line.CreateBound rejects endpoints closer together than Revit's short-curve
            ' tolerance. Two coincident consecutive positions therefore raise an exception here
            ' rather than producing an empty segment.
            LineBase = Line.CreateBound(SXYZ, EXYZ)
            UP_MainLine.Add(LineBase)
            Exit Sub
        Else
            ' Nine blocks have two layouts. Only when both block 2 and block 6 carry exactly three
            ' positions does the chain use the Deg tests and the CalcMove3D points. Otherwise a
            ' plain ten-point chain is used.
            If k.BlockN = 9 Then
                If k.Block(2).PosN = 3 And k.Block(6).PosN = 3 Then

                    ' The chain begins at block 9's second position and runs back to its first, so
                    ' block 9 is traversed in reverse.
                    x1 = ConvertTool.mm2inch(k.Block(9).Pos(2).X) + RevitOriginX
                    y1 = ConvertTool.mm2inch(k.Block(9).Pos(2).Y) + RevitOriginY
                    z1 = ConvertTool.mm2inch(k.Block(9).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    x2 = ConvertTool.mm2inch(k.Block(9).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(9).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(9).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)

                    ' When block 8 is turned 180 degrees, this first segment goes to UP_RMainLine
                    ' instead of UP_MainLine, and the segments that follow, up to block 7, are
                    ' routed to DOWN_Line.
                    If k.Block(8).Deg = 180 Then
                        UP_RMainLine.Add(LineBase)
                    Else
                        UP_MainLine.Add(LineBase)
                    End If

                    If k.Block(8).Deg = 180 Then
                        x1 = x2 : y1 = y2 : z1 = z2
                        ' CalcMove3D receives raw block coordinates (block 8's first position,
                        ' block 9's two endpoints and block 8's R) and writes its result into
                        ' x2/y2/z2. That result is still unconverted, so the next three lines
                        ' apply mm2inch and the origin offsets.
                        CalcMove3D(k.Block(8).Pos(1).X, k.Block(8).Pos(1).Y, k.Block(8).Pos(1).Z, k.Block(9).Pos(2).X, k.Block(9).Pos(2).Y, k.Block(9).Pos(2).Z, k.Block(9).Pos(1).X, k.Block(9).Pos(1).Y, k.Block(9).Pos(1).Z, k.Block(8).R, x2, y2, z2)
                        x2 = ConvertTool.mm2inch(x2) + RevitOriginX
                        y2 = ConvertTool.mm2inch(y2) + RevitOriginY
                        z2 = ConvertTool.mm2inch(z2) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                        SXYZ = New XYZ(x1, y1, z1)
                        EXYZ = New XYZ(x2, y2, z2)
                        LineBase = Line.CreateBound(SXYZ, EXYZ)
                        DOWN_Line.Add(LineBase)
                    Else
                    End If

                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    ' Without the Deg = 180 detour, this segment starts directly at block 9's
                    ' first position; with it, it starts at the computed point.
                    x2 = ConvertTool.mm2inch(k.Block(7).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(7).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(7).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    ' The same Deg test as above decides the list: a turned block 8 puts this
                    ' segment in DOWN_Line, otherwise it stays in the main chain.
                    If k.Block(8).Deg = 180 Then
                        DOWN_Line.Add(LineBase)
                    Else
                        UP_MainLine.Add(LineBase)
                    End If
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(7).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(7).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(7).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    ' From here through block 3 every segment goes to UP_MainLine whatever the Deg
                    ' values: block 7 end to block 1, across block 1, then to block 3.
                    x2 = ConvertTool.mm2inch(k.Block(1).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(1).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(1).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(1).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(1).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(1).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    ' The chain jumps from block 1's first position to block 3's first position,
                    ' then runs along block 3 from Pos(1) to Pos(2).
                    x2 = ConvertTool.mm2inch(k.Block(3).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(3).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(3).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(3).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(3).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(3).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    If k.Block(4).Deg = 180 Then
                        x1 = x2 : y1 = y2 : z1 = z2
                        ' As with block 8, the output coordinates are unconverted until the three
                        ' lines below convert them. The resulting segment goes to DOWN_RLine.
                        CalcMove3D(k.Block(4).Pos(1).X, k.Block(4).Pos(1).Y, k.Block(4).Pos(1).Z, k.Block(5).Pos(2).X, k.Block(5).Pos(2).Y, k.Block(5).Pos(2).Z, k.Block(5).Pos(1).X, k.Block(5).Pos(1).Y, k.Block(5).Pos(1).Z, k.Block(4).R, x2, y2, z2)
                        x2 = ConvertTool.mm2inch(x2) + RevitOriginX
                        y2 = ConvertTool.mm2inch(y2) + RevitOriginY
                        z2 = ConvertTool.mm2inch(z2) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                        SXYZ = New XYZ(x1, y1, z1)
                        EXYZ = New XYZ(x2, y2, z2)
                        LineBase = Line.CreateBound(SXYZ, EXYZ)
                        DOWN_RLine.Add(LineBase)
                    Else
                    End If

                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    ' With a turned block 4, this segment into block 5 goes to DOWN_RLine, like
                    ' the computed one before it; otherwise it stays in UP_MainLine.
                    x2 = ConvertTool.mm2inch(k.Block(5).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(5).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(5).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    If k.Block(4).Deg = 180 Then
                        DOWN_RLine.Add(LineBase)
                    Else
                        UP_MainLine.Add(LineBase)
                    End If
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(5).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(5).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(5).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    ' The final segment along block 5 goes to its own list, DOWN_Main2Line, when
                    ' block 4 is turned. Its end is also what the caller receives in EXYZ.
                    If k.Block(4).Deg = 180 Then
                        DOWN_Main2Line.Add(LineBase)
                    Else
                        UP_MainLine.Add(LineBase)
                    End If

                Else

                    ' In this layout no Deg value is consulted and no CalcMove3D point is made.
                    ' All nine segments, running block 9, 7, 3, 1, 2, 4, 6, go to UP_MainLine.
                    x1 = ConvertTool.mm2inch(k.Block(9).Pos(2).X) + RevitOriginX
                    y1 = ConvertTool.mm2inch(k.Block(9).Pos(2).Y) + RevitOriginY
                    z1 = ConvertTool.mm2inch(k.Block(9).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    x2 = ConvertTool.mm2inch(k.Block(9).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(9).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(9).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)

                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(7).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(7).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(7).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(7).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(7).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(7).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    ' Unlike the three-point layout, this chain reaches block 3's first position
                    ' before block 1, and it uses only block 1's first position.
                    x2 = ConvertTool.mm2inch(k.Block(3).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(3).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(3).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(1).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(1).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(1).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    ' Blocks 2, 4 and 6 are joined only here, each through a single position,
                    ' until block 6 is traversed from Pos(1) to Pos(2) at the end.
                    x2 = ConvertTool.mm2inch(k.Block(2).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(2).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(2).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(4).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(4).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(4).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(6).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(6).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(6).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    ' Block 6's second position ends the chain, so EXYZ returns it.
                    x2 = ConvertTool.mm2inch(k.Block(6).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(6).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(6).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                End If

            Else
                ' Five blocks form a five-segment chain, all in UP_MainLine: reversed block 5,
                ' then block 1 from Pos(2) to Pos(1), then block 3 from Pos(1) to Pos(2).
                If k.BlockN = 5 Then
                    x1 = ConvertTool.mm2inch(k.Block(5).Pos(2).X) + RevitOriginX
                    y1 = ConvertTool.mm2inch(k.Block(5).Pos(2).Y) + RevitOriginY
                    z1 = ConvertTool.mm2inch(k.Block(5).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    x2 = ConvertTool.mm2inch(k.Block(5).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(5).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(5).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(1).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(1).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(1).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(1).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(1).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(1).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(3).Pos(1).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(3).Pos(1).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(3).Pos(1).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                    x1 = x2 : y1 = y2 : z1 = z2
                    x2 = ConvertTool.mm2inch(k.Block(3).Pos(2).X) + RevitOriginX
                    y2 = ConvertTool.mm2inch(k.Block(3).Pos(2).Y) + RevitOriginY
                    z2 = ConvertTool.mm2inch(k.Block(3).Pos(2).Z) + RevitOriginZ + ConvertTool.mm2inch(Z1level)
                    SXYZ = New XYZ(x1, y1, z1)
                    EXYZ = New XYZ(x2, y2, z2)
                    LineBase = Line.CreateBound(SXYZ, EXYZ)
                    UP_MainLine.Add(LineBase)
                    '-----------
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Recomputes corner points 3 and 4 of one hoop entry, selected by girIndex, i and DKDNS,
    ''' writing them straight back into Detail3DArrayNew_Gir. px1..pz2 are two reference points
    ''' passed unchanged to both CalcMove3D calls, so the two new points share the same reference
    ''' points and distance.
    ''' </summary>
    Private Sub ComputeHoopPoints(ByVal girIndex As Long, ByVal i As Integer, ByVal DKDNS As Integer, ByVal px1 As Integer, ByVal py1 As Integer, ByVal pz1 As Integer, ByVal px2 As Integer, ByVal py2 As Integer, ByVal pz2 As Integer)

        ' R is the current distance between points 2 and 3. It must be read before the second call
        ' below overwrites point 3.
        Dim R As Double = PointPointDist3D(Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(2).X, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(2).Y, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(2).Z, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(3).X, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(3).Y, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(3).Z)
        ' Point 4 is rebuilt from point 1, the reference points and R, and the result is written
        ' into point 4's own fields.
        CalcMove3D(Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(1).X, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(1).Y, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(1).Z, px1, py1, pz1, px2, py2, pz2, R, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(4).X, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(4).Y, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(4).Z)
        ' Point 3 is rebuilt the same way from point 2. Both calls use the R measured before
        ' either point changed.
        CalcMove3D(Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(2).X, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(2).Y, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(2).Z, px1, py1, pz1, px2, py2, pz2, R, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(3).X, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(3).Y, Detail3DArrayNew_Gir(girIndex).ObiAbara(i).HoopData(DKDNS).XYZ(3).Z)

    End Sub

    ''' <summary>
    ''' Returns a bend depth factor from the bar diameter and a mode. Mode 0 and the mode 1/2 case
    ''' with LaFlg other than 1 use fixed diameter bands; mode 1/2 with LaFlg = 1 uses the
    ''' TALTANORMage table.
    ''' </summary>
    Private Function SelectMageDepth(ByVal diameter As Double, ByVal mode As Integer) As Double

        Dim depth As Double

        ' A mode other than 0, 1 or 2 matches no case, so the function returns depth's default of
        ' 0.
        Select Case mode
            Case 0
                ' Bands are inclusive at the upper bound. For example, diameter 16 gives 3, 25
                ' gives 4 and 41 gives 5.
                If diameter <= 16 Then
                    depth = 3
                ElseIf diameter <= 38 Then
                    depth = 4
                Else
                    depth = 5
                End If

            Case 1, 2
                ' LaFlg = 1 makes modes 1 and 2 use the TALTANORMage thresholds and a minimum
                ' product; any other LaFlg uses the larger 5/6/7 bands.
                If LaFlg = 1 Then
                    If diameter <= 16 Then
                        depth = 3
                    ElseIf diameter <= 29 Then
                        depth = 4
                    Else
                        depth = 5
                    End If
                    ' Depth comes from the TALTANORMage thresholds, each inclusive at its upper
                    ' bound.
                    If diameter <= TALTANORMage.MageDKei1 Then
                        depth = TALTANORMage.MageD1
                    ElseIf diameter <= TALTANORMage.MageDKei2 Then
                        depth = TALTANORMage.MageD2
                    Else
                        depth = TALTANORMage.MageD3
                    End If
                    ' Raises depth one step at a time until depth times diameter reaches
                    ' MageLimit. For example, diameter 22 with depth 4 and MageLimit 100: 88 falls
                    ' short, so depth becomes 5 and 110 ends the loop. With diameter zero the
                    ' product stays zero, so the loop ends only if MageLimit is zero or below.
                    Do While depth * diameter < TALTANORMage.MageLimit
                        depth += 1
                    Loop

                Else

                    ' Same band edges as mode 0 (16 and 38), but each band is two steps higher: 16
                    ' gives 5, 25 gives 6 and 41 gives 7.
                    If diameter <= 16 Then
                        depth = 5
                    ElseIf diameter <= 38 Then
                        depth = 6
                    Else
                        depth = 7
                    End If

                End If

        End Select

        Return depth
    End Function

    ''' <summary>
    ''' Maps each listed size to the value the table pairs with it, such as 19 to 21 or 29 to 33.
    ''' Any size not listed is returned unchanged.
    ''' </summary>
    Private Function NextStandardSize(ByVal size As Double) As Double
        Dim kk = size
        ' Matches are exact on the Double value, so 22 maps to 25 while 22.5 is returned as is.
        ' Only one lookup is made, so 22 yields 25, not the 28 that 25 itself maps to.
        Select Case kk
            Case 10
                size = 11
            Case 13
                size = 14
            Case 16
                size = 18
            Case 19
                size = 21
            Case 22
                size = 25
            Case 25
                size = 28
            Case 29
                size = 33
            Case 32
                size = 36
            Case 35
                size = 40
            Case 38
                size = 43
            Case 41
                size = 46
        End Select
        ' For listed sizes, size now holds the mapped value; otherwise it still holds the input.
        Return size
    End Function

End Class
