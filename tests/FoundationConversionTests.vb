Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The foundation pass of the conversion (MakeBuzaiForm's second pass, ConvertBuzai) on the
''' hand-made job of ConversionTests, with a footing added: its polygon record, its section
''' records (point and STA files) and the footing option on.
''' </summary>
<Collection("AddinSharedState")>
Public Class FoundationConversionTests

    ''' <summary>
    ''' A polygon record of the given member kind and grid record, section record 1 and mark F1:
    ''' the centre line at the job position (<paramref name="x"/>, 5000) and solid 1 as eight corners around it,
    ''' half the width <paramref name="half"/> (0: all on the centre line), four at Z
    ''' <paramref name="bottom"/>, four at Z <paramref name="top"/>.
    ''' </summary>
    Private Shared Function FoundationPolygon(ByVal lineId As Short, ByVal haiRec As Integer, ByVal half As Double, ByVal bottom As Double, ByVal top As Double, Optional ByVal x As Double = 6000) As Action(Of BinaryWriter)
        Dim corners As New List(Of Double())
        For Each z As Double In {bottom, top}
            corners.AddRange({New Double() {x - half, 5000 - half, z}, New Double() {x + half, 5000 - half, z}, New Double() {x + half, 5000 + half, z}, New Double() {x - half, 5000 + half, z}})
        Next
        Return ConversionTests.Polygon(lineId, "", haiRec, "", 1, "F1", {x, 5000, bottom}, {x, 5000, top}, corners)
    End Function

    ''' <summary>
    ''' The footing point file (count, marks, one section record per mark) and the footing section
    ''' file (128-byte records, layout in SIRCADReadSTA.Access3FFsta): record 1, type 1 (the plain
    ''' isolated footing), 2000 x 2000, 1500 deep, its piles 1000 across and 10000 long.
    ''' </summary>
    Private Shared Sub WriteFootingSectionFiles(ByVal pointFile As String, ByVal sectionFile As String)
        ConversionTests.WritePointFile(pointFile, "F1", "1")
        Dim data(127) As Byte
        ConversionTests.Field("F1", 5).CopyTo(data, 0)                      ' Dummy
        BitConverter.GetBytes(1S).CopyTo(data, 5)           ' Type
        BitConverter.GetBytes(2000.0F).CopyTo(data, 19)     ' BB1
        BitConverter.GetBytes(2000.0F).CopyTo(data, 23)     ' BB2
        BitConverter.GetBytes(1500.0F).CopyTo(data, 27)     ' FH1
        BitConverter.GetBytes(1500.0F).CopyTo(data, 31)     ' FH2
        ConversionTests.Field("", 128 - 45).CopyTo(data, 45)                ' bar names, KSOU, DXY, KUIT, Space: blank
        For Each at As Integer In {43, 48, 53, 58, 63, 68}
            BitConverter.GetBytes(0S).CopyTo(data, at)      ' bar counts
        Next
        For Each at As Integer In {73, 77, 81, 85, 92, 98, 102, 106, 112}
            BitConverter.GetBytes(0.0F).CopyTo(data, at)    ' CX, CY, EX, EY, KLVL, KEI2, KEI3, KUIL, KUIDep
        Next
        BitConverter.GetBytes(0S).CopyTo(data, 110)         ' KUIM
        BitConverter.GetBytes(1000.0F).CopyTo(data, 7)      ' KEI: pile diameter
        BitConverter.GetBytes(10000.0F).CopyTo(data, 106)   ' KUIL: pile length
        File.WriteAllBytes(sectionFile, data)
    End Sub

    ''' <summary>
    ''' The job with the given options, the footing section files and the footing (LineID 2002) at
    ''' grid point X2/Y2, storey 1 (record (3 x 3) x 1 + 3 x 1 + 2 of ScadTool.AIndToriz), a
    ''' 2000 x 2000 box from Z -1500 to 0, and with <paramref name="pile"/> a pile (LineID 2005) of
    ''' the same grid record right after it, from Z -1500 down to -11500 (one at each X of
    ''' <paramref name="pileXs"/> if given); the files of <paramref name="moreFiles"/> besides.
    ''' </summary>
    Friend Shared Sub ReadJob(ByVal job As ConversionTests, ByVal optionLines As Integer(), ByVal pile As Boolean, Optional ByVal moreFiles As Action = Nothing, Optional ByVal pileXs As Double() = Nothing)
        Dim polygons As New List(Of Action(Of BinaryWriter)) From {FoundationPolygon(2002S, 14, 1000, -1500, 0)}
        If pile Then polygons.AddRange(If(pileXs, {6000.0}).Select(Function(x) FoundationPolygon(2005S, 14, 0, -1500, -11500, x)))
        job.ReadJob(optionLines, Sub()
                                     WriteFootingSectionFiles(DataIO.ReadIn(EncodedStringTable.FfPointKey()), DataIO.ReadIn(EncodedStringTable.FfStaKey()))
                                     moreFiles?.Invoke()
                                 End Sub, polygons.ToArray())
        Assert.Equal({1.0, 2000, 1500}, {SIRCADdata.FFsta(1).Type, SIRCADdata.FFsta(1).BB1, SIRCADdata.FFsta(1).FH1})
    End Sub

    ''' <summary>The structural foundation instances of the document (footings and piles).</summary>
    Friend Shared Function Foundations(ByVal doc As Document) As List(Of FamilyInstance)
        Return New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFoundation).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList()
    End Function

    ''' <summary>An instance's position in the document, in mm, rounded.</summary>
    Private Shared Function PositionMm(ByVal e As FamilyInstance) As Double()
        Dim at As XYZ = DirectCast(e.Location, LocationPoint).Point
        Return {at.X, at.Y, at.Z}.Select(Function(v) Math.Round(v * 304.8, 6)).ToArray()
    End Function

    ''' <summary>
    ''' With the footing option (line 9 of the options) the second member pass makes one
    ''' structural foundation of the isolated footing family at grid point X2/Y2 (the origin of
    ''' the document) on 1FL, its type named after the mark, 2000 wide.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesAFootingAtItsGridPoint()
        Using job As New ConversionTests()
            ReadJob(job, {9}, False)
            Assert.True(ConvertSIRCADSettingData.KisoFlag)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only
            Dim footing As FamilyInstance = Assert.Single(Foundations(doc))
            Assert.Equal("独立基礎", footing.Symbol.Family.Name)
            Assert.Equal("F1", footing.Symbol.Name)
            ' The centre of the four lower corners of solid 1, moved by the document origin.
            Assert.Equal({0.0, 0, -1500}, PositionMm(footing))
            Assert.Equal("1FL", DirectCast(doc.GetElement(footing.LevelId), Level).Name)
            Assert.Equal(2000.0, Math.Round(footing.Symbol.LookupParameter(EncodedStringTable.DecodeParamBeamWidth()).AsDouble() * 304.8, 6))
        End Using
    End Sub

    ''' <summary>
    ''' With the footing and pile options (lines 9 and 10) and a pile polygon right after the
    ''' footing's, the pass makes the pile of the cast-in-place pile family under the footing
    ''' (at the second corner of its solid), its type named after the footing's mark, then the footing.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesAPileUnderTheFooting()
        Using job As New ConversionTests()
            ReadJob(job, {9, 10}, True)
            Assert.True(ConvertSIRCADSettingData.KuiFlag)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only
            Dim placed As List(Of FamilyInstance) = Foundations(doc)
            Assert.Equal({"場所打ち杭", "独立基礎"}, placed.Select(Function(e) e.Symbol.Family.Name))
            Dim pile As FamilyInstance = placed(0)
            Assert.Equal("F1", pile.Symbol.Name)
            Assert.Equal({0.0, 0, -1500}, PositionMm(pile))
            Assert.Equal("1FL", DirectCast(doc.GetElement(pile.LevelId), Level).Name)
        End Using
    End Sub

    ''' <summary>
    ''' With the grouping option (line 11) too, the footing and every pile under it (here two, at
    ''' X 5500 and 6500) end in one group.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewGroupsTheFootingWithAllItsPiles()
        Using job As New ConversionTests()
            ReadJob(job, {9, 10, 11}, True, pileXs:={5500.0, 6500})
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Dim placed As List(Of FamilyInstance) = Foundations(doc)
            Assert.Equal({"場所打ち杭", "場所打ち杭", "独立基礎"}, placed.Select(Function(e) e.Symbol.Family.Name))
            Dim group As Group = Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(Group)).Cast(Of Group)().ToList())
            Assert.All(placed, Sub(e) Assert.Equal(group.Id, e.GroupId))
        End Using
    End Sub

End Class
