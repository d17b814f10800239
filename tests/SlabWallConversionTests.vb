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
    ''' The slab (LineID 2502): the floor member file code and record 57
    ''' (grid node X1/Y1 on level 2, ScadTool.IndNode), the slab section file code and record 1,
    ''' mark S1, one solid of eight points: the corners X1/Y1, X2/Y1, X2/Y2, X1/Y2 (6000 x 5000)
    ''' at Z 3350, then the same at Z 3500 (2FL).
    ''' </summary>
    Private Shared Function SlabPolygon() As Action(Of BinaryWriter)
        Dim corners As New List(Of Double())
        For Each z As Double In {3350, 3500}
            corners.AddRange({New Double() {0, 0, z}, New Double() {6000, 0, z}, New Double() {6000, 5000, z}, New Double() {0, 5000, z}})
        Next
        Return FloorPolygon(2502S, 57, EncodedStringTable.SlabStaFileKey(), "S1", {0, 2500, 3500}, {6000, 2500, 3500}, corners)
    End Function

    ''' <summary>
    ''' The wall (LineID 2403): the floor member file code and record 37 (grid
    ''' node X1/Y2 on level 1), the wall section file code and record 1, mark W1, 200 thick along
    ''' grid line Y2 from X1 to X2, Z 0 to 3500. CreateWallElements takes the midpoints of corners
    ''' 1-2 and 5-6 (the base, start to end) and 8-7 and 4-3 (the top, end to start).
    ''' </summary>
    Private Shared Function WallPolygon() As Action(Of BinaryWriter)
        Dim corners As New List(Of Double())
        For Each z As Double In {0, 3500}
            corners.AddRange({New Double() {0, 4900, z}, New Double() {0, 5100, z}})
        Next
        For Each z As Double In {0, 3500}
            corners.AddRange({New Double() {6000, 4900, z}, New Double() {6000, 5100, z}})
        Next
        ' Corners 3-4 and 7-8 are the tops.
        Return FloorPolygon(2403S, 37, EncodedStringTable.DecodeText309(), "W1", {0, 5000, 0}, {6000, 5000, 0}, corners)
    End Function

    ''' <summary>A polygon on the floor member file, section record 1, one solid of eight points.</summary>
    Private Shared Function FloorPolygon(ByVal lineId As Short, ByVal haiRec As Integer, ByVal staFile As String, ByVal mark As String, ByVal from As Double(), ByVal [to] As Double(), ByVal corners As List(Of Double())) As Action(Of BinaryWriter)
        Return ConversionTests.Polygon(lineId, EncodedStringTable.DecodeText308(), haiRec, staFile, 1, mark, from, [to], corners)
    End Function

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
        ConversionTests.WritePointFile(DataIO.ReadIn(EncodedStringTable.SlbPointKey()), "S1", "1")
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
        ConversionTests.WritePointFile(DataIO.ReadIn(EncodedStringTable.WwPointKey()), "W1", "1")
        Dim data(127) As Byte
        ConversionTests.Field("W1", 7).CopyTo(data, 0)                      ' FUGO
        BitConverter.GetBytes(200.0F).CopyTo(data, 7)       ' ATU
        File.WriteAllBytes(DataIO.ReadIn(EncodedStringTable.WwStaKey()), data)
    End Sub

    ''' <summary>The job with the slab option (line 20) and the slab of the given thickness.</summary>
    Private Shared Sub ReadSlabJob(ByVal job As ConversionTests, ByVal thickness As Single)
        job.ReadJob({20}, Sub()
                              WriteFloorMemberFile(57, "S1", 1, 1, 2, 2)
                              WriteSlabSectionFiles(thickness)
                          End Sub, SlabPolygon())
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
            job.ReadJob({23}, Sub()
                                  WriteFloorMemberFile(37, "W1", 1, 2, 2, 2)
                                  WriteWallSectionFiles()
                              End Sub, WallPolygon())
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
            Assert.Equal({-6000.0, 0, 0, 0, 0, 0}, ConversionTests.Ends(curve))
            Assert.Equal("1FL", DirectCast(doc.GetElement(wall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()), Level).Name)
            Assert.Equal("2FL", DirectCast(doc.GetElement(wall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId()), Level).Name)
            Assert.Equal(0.0, Math.Round(wall.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble() * 304.8, 6))
        End Using
    End Sub

    ''' <summary>
    ''' With Fc 24 in the concrete table for the wall's polygon, the wall type's layer takes the
    ''' document's concrete whose name holds " Fc24" (matched without regard to case).
    ''' </summary>
    <Fact>
    Public Sub ConvertNewGivesTheRCWallTheConcreteOfItsGrade()
        Using job As New ConversionTests()
            job.ReadJob({23}, Sub()
                                  WriteFloorMemberFile(37, "W1", 1, 2, 2, 2)
                                  WriteWallSectionFiles()
                                  MaterialConversionTests.WriteConcreteFile(DataIO.ReadIn(ScadDataPath.Material_Conc), 24)
                              End Sub, WallPolygon())
            Dim doc As Document = ConversionTests.NewDocument()
            Dim t As New Transaction(doc)
            t.Start("existing concrete")
            Dim concreteId As ElementId = Material.Create(doc, EncodedStringTable.DecodeConcretePrefix() & " Fc24")
            t.Commit()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Dim wall As Wall = Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().ToList())
            Assert.Equal(concreteId, wall.WallType.GetCompoundStructure().GetMaterialId(0))
        End Using
    End Sub

End Class
