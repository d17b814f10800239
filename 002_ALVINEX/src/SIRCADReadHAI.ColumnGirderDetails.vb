Option Strict Off
Option Explicit On

Partial Public Class SIRCADReadHAI

    ''' <summary>
    ''' Reads the column or girder rebar detail records into Detail3DArray and returns their count
    ''' in spzNum, in the style of ReadKisoKuiDetails: a 32-byte header, then an Int32 count and
    ''' the records. Integer fields are Int16, Long counts Int32, coordinates and sizes Double,
    ''' texts an Int32 character count and the characters. Every array is filled from index 1;
    ''' nested counts come just before their items. Exceptions pass to the caller. The result is
    ''' always True.
    ''' Record: Fgo; StX StY StZ StO EnX EnY EnZ; StPos EdPos XVec YVec (3 Doubles each);
    ''' STA1 STA2 STA3; Maru; Danmen count, then BB DD per entry; ObiAbaraKaburi Top BTM Lft Rgt;
    ''' ObiAbaraBlockN, then the hoop blocks; ShukinNum, then the main bar blocks; one Fuku block
    ''' per hoop block (ObiAbaraBlockN of them, no count of their own); PanelBlockN, then the panel
    ''' blocks (laid out as hoop blocks).
    ''' </summary>
    Private Shared Function DetailRead(ByVal fio As Integer, ByRef spzNum As Long, ByRef Detail3DArray() As ScadPolyStructure.srDetail3D2Structure) As Boolean
        Dim kposi As Long = 32 + 1

        spzNum = ScadTool.FileGetLong(fio, kposi)
        ReDim Detail3DArray(CInt(spzNum))

        For i As Long = 1 To spzNum
            With Detail3DArray(CInt(i))
                .Fgo = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                .StX = ScadTool.FileGetInteger(fio, kposi)
                .StY = ScadTool.FileGetInteger(fio, kposi)
                .StZ = ScadTool.FileGetInteger(fio, kposi)
                .StO = ScadTool.FileGetInteger(fio, kposi)
                .EnX = ScadTool.FileGetInteger(fio, kposi)
                .EnY = ScadTool.FileGetInteger(fio, kposi)
                .EnZ = ScadTool.FileGetInteger(fio, kposi)
                .StPos = ReadDetailPoint(fio, kposi)
                .EdPos = ReadDetailPoint(fio, kposi)
                .XVec = ReadDetailPoint(fio, kposi)
                .YVec = ReadDetailPoint(fio, kposi)
                .STA1 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                .STA2 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                .STA3 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                .Maru = ScadTool.FileGetInteger(fio, kposi)

                Dim danmenN As Integer = ScadTool.FileGetInteger(fio, kposi)
                ReDim .Danmen(danmenN)
                For j As Integer = 1 To danmenN
                    .Danmen(j).BB = ScadTool.FileGetDouble(fio, kposi)
                    .Danmen(j).DD = ScadTool.FileGetDouble(fio, kposi)
                Next

                .ObiAbaraKaburi.Top = ScadTool.FileGetInteger(fio, kposi)
                .ObiAbaraKaburi.BTM = ScadTool.FileGetInteger(fio, kposi)
                .ObiAbaraKaburi.Lft = ScadTool.FileGetInteger(fio, kposi)
                .ObiAbaraKaburi.Rgt = ScadTool.FileGetInteger(fio, kposi)

                .ObiAbaraBlockN = ScadTool.FileGetInteger(fio, kposi)
                ReDim .ObiAbara(.ObiAbaraBlockN)
                For j As Integer = 1 To .ObiAbaraBlockN
                    .ObiAbara(j) = ReadHoopBlock(fio, kposi)
                Next

                .ShukinNum = ScadTool.FileGetInteger(fio, kposi)
                ReDim .Shukin(.ShukinNum)
                For j As Integer = 1 To .ShukinNum
                    With .Shukin(j)
                        .TkeiMark = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                        .Tkei = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                        .Mate = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                        Dim mainSolid As ScadPolyStructure.srDetail3D2SolidStructure = ReadDetailSolid(fio, kposi)
                        .Main.PointNum = mainSolid.PointNum
                        .Main.PointFlag = mainSolid.PointFlag
                        .Main.PointNot = mainSolid.PointNot
                        .Main.XYZ = mainSolid.XYZ
                        .Main.Vec = ReadDetailPoint(fio, kposi)
                        .Main.OrgData = ReadDetailPoint(fio, kposi)
                        .TeiBlockNum1 = ScadTool.FileGetInteger(fio, kposi)
                        .TeiBlockNum2 = ScadTool.FileGetInteger(fio, kposi)
                        .PlateFlg1 = ScadTool.FileGetInteger(fio, kposi)
                        .PlateFlg2 = ScadTool.FileGetInteger(fio, kposi)
                        ReDim .TeiBlock1(.TeiBlockNum1)
                        For k As Integer = 1 To .TeiBlockNum1
                            .TeiBlock1(k) = ReadDetailSolid(fio, kposi)
                        Next
                        ReDim .TeiBlock2(.TeiBlockNum2)
                        For k As Integer = 1 To .TeiBlockNum2
                            .TeiBlock2(k) = ReadDetailSolid(fio, kposi)
                        Next
                    End With
                Next

                ' Side bars: set 1 then set 2, each a count and per bar its start, end and
                ' information point (Info Y is the bar diameter).
                ReDim .Fuku(.ObiAbaraBlockN)
                For j As Integer = 1 To .ObiAbaraBlockN
                    With .Fuku(j)
                        .Num1 = ScadTool.FileGetInteger(fio, kposi)
                        ReDim .ST_XYZ1(.Num1) : ReDim .ED_XYZ1(.Num1) : ReDim .Info_XYZ1(.Num1)
                        For k As Integer = 1 To .Num1
                            .ST_XYZ1(k) = ReadDetailPoint(fio, kposi)
                            .ED_XYZ1(k) = ReadDetailPoint(fio, kposi)
                            .Info_XYZ1(k) = ReadDetailPoint(fio, kposi)
                        Next
                        .Num2 = ScadTool.FileGetInteger(fio, kposi)
                        ReDim .ST_XYZ2(.Num2) : ReDim .ED_XYZ2(.Num2) : ReDim .Info_XYZ2(.Num2)
                        For k As Integer = 1 To .Num2
                            .ST_XYZ2(k) = ReadDetailPoint(fio, kposi)
                            .ED_XYZ2(k) = ReadDetailPoint(fio, kposi)
                            .Info_XYZ2(k) = ReadDetailPoint(fio, kposi)
                        Next
                    End With
                Next

                .PanelBlockN = ScadTool.FileGetInteger(fio, kposi)
                ReDim .Panel(.PanelBlockN)
                For j As Integer = 1 To .PanelBlockN
                    .Panel(j) = ReadHoopBlock(fio, kposi)
                Next
            End With
        Next

        Return True
    End Function

    ''' <summary>X, Y and Z as three Doubles.</summary>
    Private Shared Function ReadDetailPoint(ByVal fio As Integer, ByRef kposi As Long) As ScadPolyStructure.srDetail3D2PointStructure
        Dim pt As ScadPolyStructure.srDetail3D2PointStructure
        pt.X = ScadTool.FileGetDouble(fio, kposi)
        pt.Y = ScadTool.FileGetDouble(fio, kposi)
        pt.Z = ScadTool.FileGetDouble(fio, kposi)
        Return pt
    End Function

    ''' <summary>PointNum (Int16), PointFlag (Double), PointNot (Int16), then PointNum points.</summary>
    Private Shared Function ReadDetailSolid(ByVal fio As Integer, ByRef kposi As Long) As ScadPolyStructure.srDetail3D2SolidStructure
        Dim solid As ScadPolyStructure.srDetail3D2SolidStructure
        solid.PointNum = ScadTool.FileGetInteger(fio, kposi)
        solid.PointFlag = ScadTool.FileGetDouble(fio, kposi)
        solid.PointNot = ScadTool.FileGetInteger(fio, kposi)
        ReDim solid.XYZ(solid.PointNum)
        For k As Integer = 1 To solid.PointNum
            solid.XYZ(k) = ReadDetailPoint(fio, kposi)
        Next
        Return solid
    End Function

    ''' <summary>
    ''' One hoop (or panel) block: the OrgData count (Int16) and points, HoopMark, Hoop (bar
    ''' diameter as text), Mate, SpFlag, Typ, Pit (mm), HoopNum, then HoopNum hoops as solids
    ''' (closed outlines). With an OrgData count of 0 OrgData is left empty.
    ''' </summary>
    Private Shared Function ReadHoopBlock(ByVal fio As Integer, ByRef kposi As Long) As ScadPolyStructure.srDetail3DStructureSub_ObiAbara
        Dim block As ScadPolyStructure.srDetail3DStructureSub_ObiAbara
        Dim orgN As Integer = ScadTool.FileGetInteger(fio, kposi)
        ' MakeTekinForm reads OrgData(8) whenever OrgData has any element, so no point means an
        ' empty array, not a single unused slot 0.
        block.OrgData = New ScadPolyStructure.srDetail3D2PointStructure() {}
        If orgN > 0 Then
            ReDim block.OrgData(orgN)
            For k As Integer = 1 To orgN
                block.OrgData(k) = ReadDetailPoint(fio, kposi)
            Next
        End If
        block.HoopMark = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
        block.Hoop = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
        block.Mate = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
        block.SpFlag = ScadTool.FileGetInteger(fio, kposi)
        block.Typ = ScadTool.FileGetInteger(fio, kposi)
        block.Pit = ScadTool.FileGetInteger(fio, kposi)
        block.HoopNum = ScadTool.FileGetInteger(fio, kposi)
        ReDim block.HoopData(block.HoopNum)
        For k As Integer = 1 To block.HoopNum
            block.HoopData(k) = ReadDetailSolid(fio, kposi)
        Next
        Return block
    End Function

End Class
