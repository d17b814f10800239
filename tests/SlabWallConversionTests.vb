Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' A slab and a wall in the conversion on the hand-made job of ConversionTests, with the slab
''' option (line 20 of the options) or the wall option (line 23) on: the thickness check
''' (MakeBuzaiForm.ValidateConvertAreas) that Convert_new runs before it touches the document,
''' and the floor and the wall the member pass makes. Both members sit on the floor member file
''' (SIRCADReadHAI.Access3YUKAhai), whose grid node gives their level.
''' </summary>
<Collection("AddinSharedState")>
Public Class SlabWallConversionTests

#Region "Job files"
    ''' <summary>
    ''' The polygon file with one slab (LineID 2502): the floor member file code and record 57
    ''' (grid node X1/Y1 on level 2, ScadTool.IndNode), the slab section file code and record 1,
    ''' mark S1, one solid of eight points: the corners X1/Y1, X2/Y1, X2/Y2, X1/Y2 (6000 x 5000)
    ''' at Z 3350, then the same at Z 3500 (2FL).
    ''' </summary>
    Private Shared Sub WriteSlabPolygonFile(ByVal fileName As String)
        Dim corners As New List(Of Double())
        For Each z As Double In {3350, 3500}
            corners.AddRange({New Double() {0, 0, z}, New Double() {6000, 0, z}, New Double() {6000, 5000, z}, New Double() {0, 5000, z}})
        Next
        WritePolygonFile(fileName, 2502S, 57, EncodedStringTable.SlabStaFileKey(), "S1", {0, 2500, 3500, 6000, 2500, 3500}, corners)
    End Sub

    ''' <summary>
    ''' The polygon file with one wall (LineID 2403): the floor member file code and record 37 (grid
    ''' node X1/Y2 on level 1), the wall section file code and record 1, mark W1, 200 thick along
    ''' grid line Y2 from X1 to X2, Z 0 to 3500. CreateWallElements takes the midpoints of corners
    ''' 1-2 and 5-6 (the base, start to end) and 8-7 and 4-3 (the top, end to start).
    ''' </summary>
    Private Shared Sub WriteWallPolygonFile(ByVal fileName As String)
        Dim corners As New List(Of Double())
        For Each z As Double In {0, 3500}
            corners.AddRange({New Double() {0, 4900, z}, New Double() {0, 5100, z}})
        Next
        For Each z As Double In {0, 3500}
            corners.AddRange({New Double() {6000, 4900, z}, New Double() {6000, 5100, z}})
        Next
        ' Corners 3-4 and 7-8 are the tops.
        WritePolygonFile(fileName, 2403S, 37, EncodedStringTable.DecodeText309(), "W1", {0, 5000, 0, 6000, 5000, 0}, corners)
    End Sub

    ''' <summary>
    ''' The polygon file (layout in SIRCADReadHAI.ReadPolygonArrayNew): 32 header bytes, the count,
    ''' then one polygon on the floor member file with one solid of eight points.
    ''' </summary>
    Private Shared Sub WritePolygonFile(ByVal fileName As String, ByVal lineId As Short, ByVal haiRec As Integer, ByVal staFile As String, ByVal mark As String, ByVal centre As Double(), ByVal corners As List(Of Double()))
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(New Byte(31) {})
            w.Write(1)
            w.Write(lineId)                         ' LineID
            w.Write(1S)                             ' SolidNum
            w.Write(0)                              ' SakuzuFlag
            w.Write(ConversionTests.Field(EncodedStringTable.DecodeText308(), 10))
            w.Write(haiRec)
            w.Write(0)                              ' Det3DRec
            w.Write(ConversionTests.Field(staFile, 10))
            w.Write(1)                              ' StaRec
            w.Write(0.0)                            ' Buzai1
            w.Write(0S)                             ' FgoID
            w.Write(ConversionTests.Field(mark, 20))                ' FgoName
            w.Write(0.0)                            ' Buzai2
            For Each v As Double In centre
                w.Write(v)                          ' SinS, SinE
            Next
            w.Write(0S) : w.Write(0.0) : w.Write(0S)    ' solid 0: no points
            w.Write(8S) : w.Write(0.0) : w.Write(0S)    ' solid 1: points 0 to 8
            w.Write(New Byte(23) {})                    ' point 0 (not used)
            For Each c As Double() In corners
                w.Write(c(0)) : w.Write(c(1)) : w.Write(c(2))
            Next
            For k As Integer = 1 To 5
                w.Write(40)                         ' kabU, kabD, kabL, kabR, kabM
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The floor member file (layout in SIRCADReadHAI.Access3YUKAhai): one 64-byte record per grid
    ''' node (5 x 5 nodes, levels 0 to 3, ScadTool.IndNode), all blank but the given record: the
    ''' mark, from grid point (stx, sty) to (enx, eny).
    ''' </summary>
    Private Shared Sub WriteFloorMemberFile(ByVal record As Integer, ByVal mark As String, ByVal stx As Short, ByVal sty As Short, ByVal enx As Short, ByVal eny As Short)
        Dim data(5 * 5 * 4 * 64 - 1) As Byte
        Dim at As Integer = (record - 1) * 64
        ConversionTests.Field(mark, 32).CopyTo(data, at)
        For Each v As Short In {stx, sty, enx, eny}
            BitConverter.GetBytes(v).CopyTo(data, at + 32)
            at += 2
        Next
        File.WriteAllBytes(DataIO.ReadIn(EncodedStringTable.YukaFileKey()), data)
    End Sub

    ''' <summary>
    ''' The slab point file (count, marks, one section record per mark) and the slab section file
    ''' (layout in SIRCADReadSTA.Access3SLsta): record 1, S1, the given thickness.
    ''' </summary>
    Private Shared Sub WriteSlabSectionFiles(ByVal thickness As Single)
        File.WriteAllText(DataIO.ReadIn(EncodedStringTable.SlbPointKey()), "1" & vbCrLf & """S1""" & vbCrLf & "1" & vbCrLf)
        Dim data(255) As Byte
        ConversionTests.Field("S1", 7).CopyTo(data, 0)                      ' FUGO1, FUGO2, FUGO3
        BitConverter.GetBytes(thickness).CopyTo(data, 7)    ' ATU
        File.WriteAllBytes(DataIO.ReadIn(EncodedStringTable.SlbStaKey()), data)
    End Sub

    ''' <summary>
    ''' The wall point file and the wall section file (layout in SIRCADReadSTA.Access3WWsta,
    ''' 128-byte records): record 1, W1, 200 thick.
    ''' </summary>
    Private Shared Sub WriteWallSectionFiles()
        File.WriteAllText(DataIO.ReadIn(EncodedStringTable.WwPointKey()), "1" & vbCrLf & """W1""" & vbCrLf & "1" & vbCrLf)
        Dim data(127) As Byte
        ConversionTests.Field("W1", 7).CopyTo(data, 0)                      ' FUGO
        BitConverter.GetBytes(200.0F).CopyTo(data, 7)       ' ATU
        File.WriteAllBytes(DataIO.ReadIn(EncodedStringTable.WwStaKey()), data)
    End Sub

    ''' <summary>
    ''' The job as DoSIRCAD.Convert_SircadData reads it: the options (the accept line and the given
    ''' member line set to 1) through the link helper, the grid file, the files written by
    ''' <paramref name="writeFiles"/>, then ReadDataForm.
    ''' </summary>
    Private Shared Sub ReadJob(ByVal job As ConversionTests, ByVal optionLine As Integer, ByVal writeFiles As Action)
        job.NewJob()
        Dim values(57) As Double
        values(0) = 1
        values(optionLine - 1) = 1
        File.WriteAllText(DoSIRCAD.tempFolder & "answers.txt", "options=" & String.Join(",", values))
        Assert.True(DoSIRCAD.Do_ConvSetting(SIRCADdata.JobDataPath))
        ConversionTests.WriteGridFile(DataIO.ReadIn(EncodedStringTable.KeiSpanKey()))
        writeFiles()
        SIRCADdata.Init()
        Using form As New ReadDataForm()
            Assert.Equal(DialogResult.OK, form.ShowDialog())
        End Using
        Assert.Equal(1, SIRCADdata.Polygon3DArrayNewNum)
    End Sub

    ''' <summary>The job with the slab option (line 20) and the slab of the given thickness.</summary>
    Private Shared Sub ReadSlabJob(ByVal job As ConversionTests, ByVal thickness As Single)
        ReadJob(job, 20, Sub()
                             WriteSlabPolygonFile(DataIO.ReadIn(ConstantEntity.COLLECTION_POLY))
                             WriteFloorMemberFile(57, "S1", 1, 1, 2, 2)
                             WriteSlabSectionFiles(thickness)
                         End Sub)
        Assert.True(ConvertSIRCADSettingData.SLhaiFlag)
        Dim node As ScadHAIStructure.YUKAxHAITI = SIRCADdata.YUKAhai(1, 1, 2)
        Assert.Equal({"S1", "1", "1", "2", "2"}, {node.FUGO, CStr(node.STX), CStr(node.STY), CStr(node.ENX), CStr(node.ENY)})
        Assert.Equal(CDbl(thickness), SIRCADdata.SLBsta(1).ATU)
    End Sub
#End Region

    ''' <summary>
    ''' A slab whose section gives the undefined thickness 9999 (at or above 9998.99999) fails the
    ''' check: Convert_new shows the check's log (LogForm, closed here with its close button once
    ''' activated) and returns False before it starts its transaction group, so the document keeps
    ''' its template level only.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewStopsWithTheLogOnAnUndefinedSlabThickness()
        Using job As New ConversionTests()
            ReadSlabJob(job, 9999.0F)
            Dim doc As Document = ConversionTests.NewDocument()

            Dim logText As String = Nothing
            Using closer As New Timer With {.Interval = 200}
                AddHandler closer.Tick, Sub()
                                            For Each log As LogForm In Application.OpenForms.OfType(Of LogForm)().ToList()
                                                ' Its close button works once the form has been activated (Tag cleared).
                                                If log.Visible AndAlso log.Tag IsNot Nothing AndAlso log.Tag.ToString() = "" Then
                                                    logText = log.Tbox.Text
                                                    log.Button3.PerformClick()
                                                End If
                                            Next
                                        End Sub
                closer.Start()
                Assert.False(ConvertSR.Convert_new())
            End Using

            Assert.Empty(job.errors)
            Assert.Empty(job.messages)
            Assert.Equal(2, Convertlog.Log.LogItem.Count)   ' the heading, then the slab
            Assert.Contains("S1", Convertlog.Log.LogItem(1))
            Assert.Contains("9999", Convertlog.Log.LogItem(1))
            Assert.NotNull(logText)
            Assert.Contains(Convertlog.Log.LogItem(1), logText)
            Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElements())
            Assert.Empty(New FilteredElementCollector(doc).OfClass(GetType(Grid)).ToElements())
        End Using
    End Sub

    ''' <summary>
    ''' A 150 thick slab passes the check, and the member pass makes one floor on 2FL over the
    ''' span X1-X2 / Y1-Y2 (the document's origin at X2/Y2), its top at the level, of a floor type
    ''' named after the storey and the mark with one 150 layer.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesAFloorOnItsLevel()
        Using job As New ConversionTests()
            ReadSlabJob(job, 150.0F)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only
            Dim floor As Floor = Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().ToList())
            Assert.Equal("2S1", floor.FloorType.Name)
            Assert.Equal(150.0, Math.Round(floor.FloorType.GetCompoundStructure().GetLayerWidth(0) * 304.8, 6))
            Assert.Equal("2FL", DirectCast(doc.GetElement(floor.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId()), Level).Name)
            Assert.Equal(0.0, Math.Round(floor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble() * 304.8, 6))
        End Using
    End Sub

    ''' <summary>
    ''' With the wall option (line 23) the member pass makes one wall along grid line Y2 from X1 to
    ''' X2 (the document's origin at X2/Y2), from 1FL to 2FL, of a wall type named after the storey
    ''' and the mark, 200 thick.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesAnRCWallBetweenItsLevels()
        Using job As New ConversionTests()
            ReadJob(job, 23, Sub()
                                 WriteWallPolygonFile(DataIO.ReadIn(ConstantEntity.COLLECTION_POLY))
                                 WriteFloorMemberFile(37, "W1", 1, 2, 2, 2)
                                 WriteWallSectionFiles()
                             End Sub)
            Assert.True(ConvertSIRCADSettingData.WWhaiFlag)
            Assert.Equal(200.0, SIRCADdata.WWWsta(1).ATU)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only
            Dim wall As Wall = Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().ToList())
            Assert.Equal("1W1", wall.WallType.Name)
            Assert.Equal(200.0, Math.Round(wall.WallType.GetCompoundStructure().GetLayerWidth(0) * 304.8, 6))
            Dim curve As Curve = DirectCast(wall.Location, LocationCurve).Curve
            Assert.Equal({-6000.0, 0, 0, 0, 0, 0}, {curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, curve.GetEndPoint(0).Z, curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, curve.GetEndPoint(1).Z}.Select(Function(v) Math.Round(v * 304.8, 6)))
            Assert.Equal("1FL", DirectCast(doc.GetElement(wall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()), Level).Name)
            Assert.Equal("2FL", DirectCast(doc.GetElement(wall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId()), Level).Name)
            Assert.Equal(0.0, Math.Round(wall.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble() * 304.8, 6))
        End Using
    End Sub

End Class
