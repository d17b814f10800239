Option Strict Off
Option Explicit On

Imports App.Resources

''' <summary>
''' Reads the job's grid and level (KEI) file into SIRCADdata.
''' </summary>
Public Class SIRCADReadKEI

    '===============================================
    '   <<<< 軸・階（KEI）ファイルの読込み >>>>
    '===============================================
    ''' <summary>
    ''' Reads the binary KEI file named by DataIO.ReadIn(KeiSpanKey) and sets the span counts,
    ''' grid positions, grid and level names and the level data derived from them. Returns False
    ''' when no name comes back, the file is missing, or a read fails; True after a full read.
    ''' Layout (byte positions 1-based, integers little-endian, Int16 unless noted):
    '''   KEI001 (34 bytes): Title 10 bytes text, Type, Xspan (= Nspx), Yspan (= Nspy),
    '''     Zkai1 (storeys above ground), Zkai2 (basement), Zkai3 (penthouse), KKAI (base floor),
    '''     GL (Int64, ground level in mm, same frame as Zpos), NearL.
    '''   KEI002: Xspan(0..Nspx), Yspan(0..Nspy), Zspan(0..Nspz) span name codes, with
    '''     Nspz = Zkai1 + Zkai2 + Zkai3.
    '''   Grid positions in mm (Double): Xpos(1..Nspx+1), Ypos(1..Nspy+1), Zpos(1..Nspz+1), the
    '''     levels from the lowest up.
    '''   Names, each an Int32 character count and the characters: X(1..Nspx+1), Y(1..Nspy+1),
    '''     Z(1..Nspz+1).
    ''' </summary>
    Public Shared Function ReadSpan() As Boolean
        ReadSpan = False

        Dim FileName As String = DataIO.ReadIn(EncodedStringTable.KeiSpanKey())
        If FileName = "" Then Return False
        If Dir(FileName) = "" Then
            DataIO.ReadOut(EncodedStringTable.KeiSpanKey())
            Return False
        End If

        Dim fio As Integer = 0
        Try
            fio = FreeFile()
            FileOpen(fio, FileName, OpenMode.Binary)
            Dim p As Long = 1
            Dim i As Integer

            '----------------<< KEI001 >>-------------------
            With SIRCADdata.KEI001
                .Initialize()
                .Title = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 10, p, True))
                .Type = ScadTool.FileGetInteger(fio, p)
                .Xspan = ScadTool.FileGetInteger(fio, p)
                .Yspan = ScadTool.FileGetInteger(fio, p)
                .Zkai1 = ScadTool.FileGetInteger(fio, p)
                .Zkai2 = ScadTool.FileGetInteger(fio, p)
                .Zkai3 = ScadTool.FileGetInteger(fio, p)
                .KKAI = ScadTool.FileGetInteger(fio, p)
                Dim gl As Long = 0
                FileGet(fio, gl, p)
                p += 8
                .GL = gl
                .NearL = ScadTool.FileGetInteger(fio, p)

                SIRCADdata.Nspx = .Xspan
                SIRCADdata.Nspy = .Yspan
                SIRCADdata.Nspz = .Zkai1 + .Zkai2 + .Zkai3
                SIRCADdata.KijyunKAI = .KKAI
                SIRCADdata.KijyunGL = .GL
                SIRCADdata.NearDist = .NearL
            End With

            ' The arrays below are sized from the counts just set.
            '----------------<< KEI002 >>-------------------
            SIRCADdata.KEI002.Initialize()
            For i = 0 To SIRCADdata.Nspx
                SIRCADdata.KEI002.Xspan(i) = ScadTool.FileGetInteger(fio, p)
            Next
            For i = 0 To SIRCADdata.Nspy
                SIRCADdata.KEI002.Yspan(i) = ScadTool.FileGetInteger(fio, p)
            Next
            For i = 0 To SIRCADdata.Nspz
                SIRCADdata.KEI002.Zspan(i) = ScadTool.FileGetInteger(fio, p)
            Next

            '----------------<< 通り芯・階の位置 >>-------------------
            SIRCADdata.BasicGrid.Initialize()
            For i = 1 To SIRCADdata.Nspx + 1
                SIRCADdata.BasicGrid.Xpos(i) = ScadTool.FileGetDouble(fio, p)
            Next
            For i = 1 To SIRCADdata.Nspy + 1
                SIRCADdata.BasicGrid.Ypos(i) = ScadTool.FileGetDouble(fio, p)
            Next
            For i = 1 To SIRCADdata.Nspz + 1
                SIRCADdata.BasicGrid.Zpos(i) = ScadTool.FileGetDouble(fio, p)
            Next

            '----------------<< 通り芯名・階名 >>-------------------
            SIRCADdata.Tnam.Initialize()
            For i = 1 To SIRCADdata.Nspx + 1
                SIRCADdata.Tnam.X(i) = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, p))
            Next
            For i = 1 To SIRCADdata.Nspy + 1
                SIRCADdata.Tnam.Y(i) = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, p))
            Next
            ' Index 0 is the ground level's name, set by MakeLevelForm when it makes that level.
            ' ZOrigin keeps the names as read; MakeLevelForm may rename entries of Z.
            SIRCADdata.Tnam.Z(0) = ""
            SIRCADdata.Tnam.ZOrigin(0) = ""
            For i = 1 To SIRCADdata.Nspz + 1
                SIRCADdata.Tnam.Z(i) = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, p))
                SIRCADdata.Tnam.ZOrigin(i) = SIRCADdata.Tnam.Z(i)
            Next

            '----------------<< 派生値 >>-------------------
            With SIRCADdata.BasicGrid
                SIRCADdata.BasicAreaX = .Xpos(SIRCADdata.Nspx + 1) - .Xpos(1)
                SIRCADdata.BasicAreaY = .Ypos(SIRCADdata.Nspy + 1) - .Ypos(1)
                SIRCADdata.BasicAreaZ = .Zpos(SIRCADdata.Nspz + 1) - .Zpos(1)
                ' The ground lies Z0level below the lowest level; 0 means no ground level of its own.
                SIRCADdata.GLpos = SIRCADdata.KEI001.GL
                SIRCADdata.Z0level = .Zpos(1) - SIRCADdata.KEI001.GL
            End With
            ' Positions and member coordinates share one frame, so nothing is shifted.
            SIRCADdata.Z1level = 0
            SIRCADdata.sirOffset_X = 0
            SIRCADdata.sirOffset_Y = 0
            SIRCADdata.sirOffset_Z = 0

            ' Grid nodes, and no node moves.
            ReDim SIRCADdata.Tjiku(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1)
            ReDim SIRCADdata.Tmove(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1)
            For ix As Integer = 1 To SIRCADdata.Nspx + 1
                For iy As Integer = 1 To SIRCADdata.Nspy + 1
                    For iz As Integer = 1 To SIRCADdata.Nspz + 1
                        SIRCADdata.Tjiku(ix, iy, iz).X = CSng(SIRCADdata.BasicGrid.Xpos(ix))
                        SIRCADdata.Tjiku(ix, iy, iz).Y = CSng(SIRCADdata.BasicGrid.Ypos(iy))
                        SIRCADdata.Tjiku(ix, iy, iz).Z = CSng(SIRCADdata.BasicGrid.Zpos(iz))
                    Next
                Next
            Next

            ReadSpan = True
        Catch
            ReadSpan = False
        Finally
            If fio > 0 Then FileClose(fio)
        End Try

        DataIO.ReadOut(EncodedStringTable.KeiSpanKey())
    End Function

End Class
