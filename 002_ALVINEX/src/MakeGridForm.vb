' A progress form that, once shown, either aligns the Revit document's existing grids to the
' BasicGrid positions or creates a new set of grids from them. MakeGrids reads BasicGrid, Tnam,
' Nspx/Nspy and the origin settings, sets RevitData's origin, and writes to the log and the
' progress bar as it goes. The form's Tag holds the run state. Load sets it, Activated runs
' MakeGrids once while it holds that value, and FormClosing refuses to close while it is
' non-empty. The outcome reaches the caller as DialogResult: OK on success, Abort otherwise.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Math

Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports App.Resources
Public Class MakeGridForm
    '
    ' 通芯作成クラス
    '
    Friend Shared CreatedGrids As ArrayList = New ArrayList
    Friend Shared IsBusy As Boolean = False

    ''' <summary>
    ''' Set only in the Difference branch: each existing grid paired with inch2mm of its start
    ''' point's X (or Y), in ascending order. Every call to MakeGrids replaces both lists with empty
    ''' ones first.
    ''' </summary>
    Friend Shared XGridPositions As List(Of Tuple(Of Autodesk.Revit.DB.Grid, Double)) = New List(Of Tuple(Of Autodesk.Revit.DB.Grid, Double))()
    Friend Shared YGridPositions As List(Of Tuple(Of Autodesk.Revit.DB.Grid, Double)) = New List(Of Tuple(Of Autodesk.Revit.DB.Grid, Double))()
    '
    ' 通芯を作成する
    '
    Private Function MakeGrids(ByVal commandData As ExternalCommandData) As Boolean
        Dim uiApp As UIApplication = commandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        Dim xIndex As Integer = 0
        Dim yIndex As Integer = 0
        Dim startPoint As XYZ = New XYZ(0.0, 0.0, 0.0)
        Dim endPoint As XYZ = New XYZ(0.0, 0.0, 0.0)
        Dim gridLine As Line = Nothing
        Dim newGrid As Autodesk.Revit.DB.Grid = Nothing
        Dim waitStart As Date = Now
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 1
        Guage.Style = ProgressBarStyle.Blocks

        GuageLbl.Text = EncodedStringTable.DecodeText261()
        GuageLbl.Refresh()
        ' Busy-waits one second while pumping messages, so the label and progress bar repaint
        ' before the Revit work ties up the UI thread.
        waitStart = Now
        Do
            Application.DoEvents()
        Loop While Now <= DateAdd(DateInterval.Second, 1.0, waitStart)
        ' The origin starts at zero and is recomputed in both branches below.
        RevitData.RevitOriginX = 0.0
        RevitData.RevitOriginY = 0.0
        RevitData.RevitOriginZ = 0.0
        Dim idx As Integer
        Dim x1, y1, z1, x2, y2, z2 As Double
        Dim levels As ElementSet
        Dim topElevation As Double
        Dim lvl As Level

        ' The offset is added in place from index 1 onward and index 0 is left alone, matching the
        ' 1-based Xpos(1)..Xpos(Nspx+1) reads below. Because the array itself changes, all later
        ' readers see shifted values, and each call adds the offset again.
        If SIRCADdata.BasicGrid.Xpos IsNot Nothing Then
            For idx = 1 To SIRCADdata.BasicGrid.Xpos.Count - 1
                SIRCADdata.BasicGrid.Xpos(idx) += SIRCADdata.sirOffset_X
            Next idx
        End If

        Dim grlist As List(Of Grid)
        Dim xlist As List(Of Grid)
        Dim ylist As List(Of Grid)

        If SIRCADdata.BasicGrid.Ypos IsNot Nothing Then
            For idx = 1 To SIRCADdata.BasicGrid.Ypos.Count - 1
                SIRCADdata.BasicGrid.Ypos(idx) += SIRCADdata.sirOffset_Y
            Next idx
        End If

        '拡張寸法の場合
        XGridPositions = New List(Of Tuple(Of Grid, Double))
        YGridPositions = New List(Of Tuple(Of Grid, Double))
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            ' 拡張寸法の場合通芯を修正する
            RevitData.RevitCenterPointX = 0.0
            RevitData.RevitCenterPointY = 0.0
            RevitData.RevitCenterPointZ = 0.0

            Dim gridCollector As FilteredElementCollector
            Dim gridFilter As ElementCategoryFilter
            gridCollector = New FilteredElementCollector(doc)
            gridFilter = New ElementCategoryFilter(BuiltInCategory.OST_Grids)
            ' 通芯の長さが微妙にL字形の場合、配置ができない場合の対処
            grlist = gridCollector.WherePasses(gridFilter).WhereElementIsNotElementType.ToElements.OfType(Of Grid).ToList()
            xlist = New List(Of Grid)
            ylist = New List(Of Grid)
            ' Sorts the document's grids into xlist (running along Y) and ylist (running along X)
            ' by insertion, each kept in ascending order of start-point X or Y. Grids in any other
            ' direction go into neither list.
            For Each eg As Grid In grlist
                Dim gs As XYZ = eg.Curve.GetEndPoint(0)
                Dim ge As XYZ = eg.Curve.GetEndPoint(1)
                Dim gv As XYZ = (ge - gs).Normalize

                ' A cross product of near-zero length means the direction is parallel to BasisY in
                ' either sense, so grids drawn in both directions count as X grids.
                If (gv.CrossProduct(XYZ.BasisY).GetLength() < 0.001) Then
                    ' Y軸に平行な通り芯（X通り）
                    Dim ins As Boolean = True
                    For i As Integer = 0 To xlist.Count - 1
                        Dim ps = xlist(i).Curve.GetEndPoint(0)
                        Dim pv = (ps - gs).Normalize

                        ' The dot product is positive only when the listed grid starts at a larger
                        ' X than eg, so eg goes in front of the first such grid. Example: starts
                        ' at X 0 and 10, new grid at 5: i=0 gives a negative result, i=1 a
                        ' positive one, so it is inserted at 1.
                        If (pv.DotProduct(XYZ.BasisX) > 0) Then
                            ins = False
                            xlist.Insert(i, eg)
                            Exit For
                        End If
                    Next

                    If (ins) Then
                        xlist.Add(eg)
                    End If
                ElseIf (gv.CrossProduct(XYZ.BasisX).GetLength() < 0.001) Then
                    ' X軸に平行な通り芯（Y通り）
                    Dim ins As Boolean = True
                    For i As Integer = 0 To ylist.Count - 1
                        Dim ps = ylist(i).Curve.GetEndPoint(0)
                        Dim pv = (ps - gs).Normalize

                        If (pv.DotProduct(XYZ.BasisY) > 0) Then
                            ins = False
                            ylist.Insert(i, eg)
                            Exit For
                        End If
                    Next

                    If (ins) Then
                        ylist.Add(eg)
                    End If
                End If
            Next

            ' 通芯の位置をTupleに保持する
            XGridPositions = xlist.Select(Function(g) Tuple.Create(g, inch2mm(g.Curve.GetEndPoint(0).X))).ToList()
            YGridPositions = ylist.Select(Function(g) Tuple.Create(g, inch2mm(g.Curve.GetEndPoint(0).Y))).ToList()

            ' Set RevitOrigin 
            RevitData.RevitCenterPointX = 0.0
            RevitData.RevitCenterPointY = 0.0
            RevitData.RevitCenterPointZ = 0.0
            ' The origin is either the set point, zero when QuavoniaFlag is 1, or minus half the
            ' basic area so the area is centred on zero. Example: BasicAreaX 12000 gives
            ' mm2inch(12000) / 2 below zero.
            If SIRCADdata.OriSetFlg Then
                RevitData.RevitOriginX = RevitData.RevitCenterPointX + mm2inch(SIRCADdata.SetOriX)
                RevitData.RevitOriginY = RevitData.RevitCenterPointY + mm2inch(SIRCADdata.SetOriY)
            Else
                If SCNPCheck.QuavoniaFlag = 1 Then
                    RevitData.RevitOriginX = 0.0
                    RevitData.RevitOriginY = 0.0
                Else
                    RevitData.RevitOriginX = RevitData.RevitCenterPointX - mm2inch(SIRCADdata.BasicAreaX) / 2.0
                    RevitData.RevitOriginY = RevitData.RevitCenterPointY - mm2inch(SIRCADdata.BasicAreaY) / 2.0
                End If
            End If

            ' The sorted lists must pair one to one with BasicGrid's Nspx+1 X and Nspy+1 Y
            ' positions. On a mismatch the user may continue only when
            ' MakeBuzaiForm.AreAllChecksOff is True; otherwise an error is shown and the method
            ' fails.
            If xlist.Count <> SIRCADdata.Nspx + 1 OrElse
                    ylist.Count <> SIRCADdata.Nspy + 1 Then
                If MakeBuzaiForm.AreAllChecksOff() Then
                    Dim result As Windows.Forms.DialogResult = MessageBox.Show(EncodedStringTable.DecodeText262(), EncodedStringTable.DecodeText245(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.No Then
                        Return False
                    End If
                Else
                    MessageBox.Show(EncodedStringTable.DecodeText263(), EncodedStringTable.DecodeText246(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If

            ' When this flag is off, the origin and position lists are still set, but no grid is
            ' moved.
            If Not MakeBuzaiForm.ConvertFlags(1) Then
                Return True         '通芯は移動しない常にTrue
            End If

            Convertlog.Log.wm(EncodedStringTable.DecodeText264())
            ' 変換Log出力
            Convertlog.Log.wm(String.Format(EncodedStringTable.DecodeText265(), inch2mm(RevitData.RevitOriginX), inch2mm(RevitData.RevitOriginY)))
            Try
                If xlist.Count > 0 Then
                    ' The i-th grid in ascending order is matched to Xpos(i+1) and moved along X
                    ' only. Grids already within 0.001 internal units of their target are not
                    ' moved.
                    For i As Integer = xlist.Count - 1 To 0 Step -1
                        Dim gridX = xlist(i).Curve.GetEndPoint(0).X
                        Dim siX = RevitData.RevitOriginX + mm2inch(SIRCADdata.BasicGrid.Xpos(i + 1))
                        ' Example: a grid at X 3.0 with target 3.5 gives Move(0.5, 0, 0). If the
                        ' difference is 0.0005, the grid stays put.
                        If Math.Abs(gridX - siX) > 0.001 Then
                            xlist(i).Location.Move(New XYZ(siX - gridX, 0.0, 0.0))
                        End If
                    Next
                End If
                If ylist.Count > 0 Then
                    For i As Integer = ylist.Count - 1 To 0 Step -1
                        Dim gridY = ylist(i).Curve.GetEndPoint(0).Y
                        Dim siY = RevitData.RevitOriginY + mm2inch(SIRCADdata.BasicGrid.Ypos(i + 1))
                        If Math.Abs(gridY - siY) > 0.001 Then
                            ylist(i).Location.Move(New XYZ(0.0, siY - gridY, 0.0))
                        End If
                    Next
                End If
                ' Regenerates so the moved grid curves are current for anything that reads them
                ' next.
                doc.Regenerate()
            Catch ex As System.Exception
                MessageBox.Show(EncodedStringTable.DecodeText266(), EncodedStringTable.DecodeText246(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

            Return True

        Else
            ' Set RevitOrigin 
            RevitData.RevitCenterPointX = 0.0
            RevitData.RevitCenterPointY = 0.0
            RevitData.RevitCenterPointZ = 0.0
            If SIRCADdata.OriSetFlg Then
                RevitData.RevitOriginX = RevitData.RevitCenterPointX + mm2inch(SIRCADdata.SetOriX)
                RevitData.RevitOriginY = RevitData.RevitCenterPointY + mm2inch(SIRCADdata.SetOriY)
            Else
                If SCNPCheck.QuavoniaFlag = 1 Then
                    RevitData.RevitOriginX = 0.0
                    RevitData.RevitOriginY = 0.0
                Else
                    RevitData.RevitOriginX = RevitData.RevitCenterPointX - mm2inch(SIRCADdata.BasicAreaX) / 2.0
                    RevitData.RevitOriginY = RevitData.RevitCenterPointY - mm2inch(SIRCADdata.BasicAreaY) / 2.0
                End If
            End If
            RevitData.RevitOriginZ = 0.0
            '　変換Log出力
            Convertlog.Log.wm(EncodedStringTable.DecodeText264())
            Convertlog.Log.wm(String.Format(EncodedStringTable.DecodeText265(), inch2mm(RevitData.RevitOriginX), inch2mm(RevitData.RevitOriginY)))
            '
            '
            Guage.Value = Guage.Maximum
            Guage.Style = ProgressBarStyle.Blocks

            waitStart = Now
            Do
                Application.DoEvents()
            Loop While Now <= DateAdd(DateInterval.Second, 1.0, waitStart)
            Guage.Minimum = 0
            Guage.Value = 0
            ' One step per grid to be created. Example: Nspx 3 and Nspy 2 give 4 + 3 = 7 steps.
            Guage.Maximum = SIRCADdata.Nspx + 1 + (SIRCADdata.Nspy + 1)
            Guage.Style = ProgressBarStyle.Blocks

            GuageLbl.Text = EncodedStringTable.DecodeText267()
            GuageLbl.Refresh()

            waitStart = Now
            Do
                Application.DoEvents()
            Loop While Now <= DateAdd(DateInterval.Second, 1.0, waitStart)
            ' 変換Log出力
            Convertlog.Log.wm(EncodedStringTable.DecodeText268())
            ' 通芯に対する階と高さを取得する

            Dim progress As Integer = 0
            levels = RevitUtils.GetAllLevels(RevitData.RevitCommandData.Application)
            ' Starting at 0.0 means topElevation never goes below zero. Example: levels at -3 and
            ' 10 give 10, and levels all below zero give 0.
            topElevation = 0.0
            ' 通芯が出る階はどこか考える
            For Each lvl In levels
                If lvl.Elevation >= topElevation Then
                    topElevation = lvl.Elevation
                End If
            Next

            startPoint = New XYZ(0.0, 0.0, 0.0)
            endPoint = New XYZ(0.0, 0.0, 0.0)

            ' 作成済み通芯リストをクリアする
            CreatedGrids.Clear()
            '++++++++++++++++++++++++++++++++++++++++++
            'X通り成形
            '++++++++++++++++++++++++++++++++++++++++++
            For xIndex = 1 To SIRCADdata.Nspx + 1
                progress = progress + 1
                Guage.Value = progress
                Guage.Refresh()
                waitStart = Now
                Do
                    Application.DoEvents()
                Loop While Now <= DateAdd(DateInterval.Second, 0.1, waitStart)
                gridLine = Nothing
                newGrid = Nothing
                ' An X grid sits at Xpos(xIndex) and runs from 2000 mm before the first Y position
                ' to 2000 mm past the last. Example: Ypos 0..6000 gives a line from -2000 to 8000
                ' mm, shifted by the origin.
                x1 = RevitData.RevitOriginX + mm2inch(SIRCADdata.BasicGrid.Xpos(xIndex))
                y1 = RevitData.RevitOriginY + mm2inch(SIRCADdata.BasicGrid.Ypos(1) - 2000.0) '2m延長する
                z1 = RevitData.RevitOriginZ
                x2 = RevitData.RevitOriginX + mm2inch(SIRCADdata.BasicGrid.Xpos(xIndex))
                y2 = RevitData.RevitOriginY + mm2inch(SIRCADdata.BasicGrid.Ypos(SIRCADdata.Nspy + 1) + 2000.0) '2m延長する
                z2 = RevitData.RevitOriginZ
                startPoint = New XYZ(x1, y1, z1)
                endPoint = New XYZ(x2, y2, z2)

                ' When QuavoniaFlag is 1 the line is built end to start, so the grid's start and
                ' end swap.
                If SCNPCheck.QuavoniaFlag = 1 Then
                    gridLine = Line.CreateBound(endPoint, startPoint)
                Else
                    gridLine = Line.CreateBound(startPoint, endPoint)
                End If
                newGrid = Grid.Create(doc, gridLine)
                ' Vertical extent runs 2000 mm below MakeLevelForm.ReferenceElevation to 2000 mm
                ' above the highest level.
                newGrid.SetVerticalExtents(MakeLevelForm.ReferenceElevation - mm2inch(2000.0), topElevation + mm2inch(2000.0))
                ' If the plain Tnam name throws, the name is retried with the index wrapped in the
                ' separator strings. If that also throws, the grid keeps the name Revit gave it,
                ' and the log line below records both names.
                Try
                    newGrid.Name = SIRCADdata.Tnam.X(xIndex)
                Catch ex1 As Exception
                    Try
                        ' 同じ名前の通芯が存在した場合、通華の記号に通し番号を加算する
                        newGrid.Name = SIRCADdata.Tnam.X(xIndex) & EncodedStringTable.Ж() & xIndex & EncodedStringTable.З()

                    Catch ex As System.Exception
                        newGrid.Name = newGrid.Name

                    End Try
                End Try
                ' 変換Log出力
                Convertlog.Log.wm(EncodedStringTable.DecodeText257() + SIRCADdata.Tnam.X(xIndex) + EncodedStringTable.Ь() + newGrid.Name.ToString)
                '線の種類設定
                Dim nam As Parameter = Nothing
                ' Each parameter of the grid's type whose name matches the decoded text is set to
                ' 3. Since it is a type parameter, this applies to every grid of that GridType; it
                ' is done only in the X loop, once per X grid.
                Dim ft As GridType = CType(doc.GetElement(newGrid.GetTypeId), GridType)
                For Each nam In ft.Parameters
                    Dim str As String = nam.Definition.Name
                    If str = EncodedStringTable.DecodeText269() Then
                        nam.Set(3)
                    End If
                Next


                ' X grids are added to CreatedGrids before any Y grid, which fixes the list's
                ' order.
                CreatedGrids.Add(newGrid)
            Next xIndex
            '++++++++++++++++++++++++++++++++++++++++++
            'Y通り成形
            '++++++++++++++++++++++++++++++++++++++++++
            startPoint = New XYZ(0.0, 0.0, 0.0)
            endPoint = New XYZ(0.0, 0.0, 0.0)
            '
            For yIndex = 1 To SIRCADdata.Nspy + 1
                progress = progress + 1
                Guage.Value = progress
                Guage.Refresh()
                waitStart = Now
                Do
                    Application.DoEvents()
                Loop While Now <= DateAdd(DateInterval.Second, 0.1, waitStart)
                gridLine = Nothing
                newGrid = Nothing
                ' A Y grid mirrors the X case: it sits at Ypos(yIndex) and spans from Xpos(1)
                ' minus 2000 mm to Xpos(Nspx+1) plus 2000 mm.
                x1 = RevitData.RevitOriginX + mm2inch(SIRCADdata.BasicGrid.Xpos(1) - 2000.0) '2m延長する
                y1 = RevitData.RevitOriginY + mm2inch(SIRCADdata.BasicGrid.Ypos(yIndex))
                z1 = RevitData.RevitOriginZ
                x2 = RevitData.RevitOriginX + mm2inch(SIRCADdata.BasicGrid.Xpos(SIRCADdata.Nspx + 1) + 2000.0) '2m延長する
                y2 = RevitData.RevitOriginY + mm2inch(SIRCADdata.BasicGrid.Ypos(yIndex))
                z2 = RevitData.RevitOriginZ
                startPoint = New XYZ(x1, y1, z1)
                endPoint = New XYZ(x2, y2, z2)

                ' When QuavoniaFlag is 1, the start and end are swapped here as well.
                If SCNPCheck.QuavoniaFlag = 1 Then
                    gridLine = Line.CreateBound(endPoint, startPoint)
                Else
                    gridLine = Line.CreateBound(startPoint, endPoint)
                End If
                newGrid = Grid.Create(doc, gridLine)
                newGrid.SetVerticalExtents(MakeLevelForm.ReferenceElevation - mm2inch(2000.0), topElevation + mm2inch(2000.0))
                Try
                    newGrid.Name = SIRCADdata.Tnam.Y(yIndex)
                Catch ex1 As Exception
                    Try
                        ' 同じ名前の通芯が存在した場合、通華の記号に通し番号を加算する
                        newGrid.Name = SIRCADdata.Tnam.Y(yIndex) & EncodedStringTable.И() & yIndex & EncodedStringTable.З()
                    Catch ex As System.Exception
                        newGrid.Name = newGrid.Name
                    End Try
                End Try
                ' 変換Log出力
                Convertlog.Log.wm(EncodedStringTable.DecodeText257() + SIRCADdata.Tnam.Y(yIndex) + EncodedStringTable.Ь() + newGrid.Name.ToString)
                ' The Y loop sets no type parameter. Y grids rely on whatever the X loop already
                ' set on their type.
                CreatedGrids.Add(newGrid)
            Next yIndex
            '
            '++++++++++++++++++++++++++++++++++++++++++
            'Do Events
            '++++++++++++++++++++++++++++++++++++++++++
            Guage.Value = Guage.Maximum
            Guage.Style = ProgressBarStyle.Blocks

            waitStart = Now
            Do
                Application.DoEvents()
            Loop While Now <= DateAdd(DateInterval.Second, 1.0, waitStart)

            Return True
        End If

        '
    End Function

    ''' <summary>
    ''' Runs only while Tag holds the value set in Load. Tag is replaced first, so later
    ''' activations, including ones triggered while MakeGrids pumps messages, skip the work.
    ''' </summary>
    Private Sub MakeGridForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Tag must be non-null here; Load always sets it before the form is activated.
        If Me.Tag.ToString = EncodedStringTable.DecodeText008() Then
            Me.BringToFront()
            Me.Refresh()
            Me.Tag = EncodedStringTable.DecodeText009()

            Guage.Minimum = 0
            Guage.Value = 0
            Guage.Maximum = 0
            GuageLbl.Text = ""
            Dim result As DialogResult = DialogResult.OK
            '
            '通芯を作る
            '
            If Not MakeGrids(RevitData.RevitCommandData) Then
                result = DialogResult.Abort
            End If
            GuageLbl.Text = ""
            ' Tag must be cleared before DialogResult is set. Otherwise FormClosing would cancel
            ' the close that setting DialogResult starts.
            Me.Tag = ""
            Me.DialogResult = result
        End If
    End Sub

    ''' <summary>
    ''' Closing is cancelled whenever Tag is non-empty, which covers the time from Load until
    ''' Activated has finished MakeGrids.
    ''' </summary>
    Private Sub MakeGridForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' プログラムを実行中に消されないように処理
        ' Prevent being deleted while running programs
        If Me.Tag.ToString <> "" Then
            e.Cancel = True
        End If
    End Sub

    Private Sub Load_Form(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Marks the form as not yet run; Activated looks for this exact value.
        Me.Tag = EncodedStringTable.DecodeText008()
        Text = Commons.YearFolderName
        '
        GuageLbl.Text = ""

        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = ProgressBarStyle.Blocks
        '
        ' 何もしないで消された場合 Abort
        ' If a form is deleted without operation, Aborts this program
        Me.DialogResult = DialogResult.Abort
    End Sub

End Class
