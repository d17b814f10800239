Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The member pass of the conversion (MakeBuzaiForm, pass 1) on the hand-made job of
''' ConversionTests, with RC members added: their polygon records, their member file records and
''' their point/section records, and the member options on.
''' </summary>
<Collection("AddinSharedState")>
Public Class MemberConversionTests

#Region "Job files"
    ''' <summary>
    ''' A column (of the given member kind and member file): section record 1, mark C1, a box
    ''' 2 halfX by 2 halfY around the job position (x, y), from Z 0 to <paramref name="top"/>.
    ''' </summary>
    Friend Shared Function ColumnPolygon(ByVal lineId As Short, ByVal haiFile As String, ByVal haiRec As Integer, ByVal x As Double, ByVal y As Double,
                                         ByVal halfX As Double, ByVal halfY As Double, Optional ByVal top As Double = 3500) As Action(Of BinaryWriter)
        Dim corners As New List(Of Double())
        For Each z As Double In {0, top}
            corners.AddRange({New Double() {x - halfX, y - halfY, z}, New Double() {x + halfX, y - halfY, z}, New Double() {x + halfX, y + halfY, z}, New Double() {x - halfX, y + halfY, z}})
        Next
        Return ConversionTests.Polygon(lineId, haiFile, haiRec, "", 1, "C1", {x, y, 0}, {x, y, top}, corners)
    End Function

    ''' <summary>
    ''' An RC column (LineID 2102, the RC member file): 500 x 500 around the job position (x, y),
    ''' from Z 0 to <paramref name="top"/> (storey 1FL-2FL).
    ''' </summary>
    Friend Shared Function ColumnPolygon(ByVal haiRec As Integer, ByVal x As Double, ByVal y As Double, Optional ByVal top As Double = 3500) As Action(Of BinaryWriter)
        Return ColumnPolygon(2102S, EncodedStringTable.buh(), haiRec, x, y, 250, 250, top)
    End Function

    ''' <summary>
    ''' A girder (of the given member kind, member file and section file): record 1, mark G1,
    ''' 2 halfWidth wide and <paramref name="depth"/> deep along X at Y 5000 from X 0 to 6000, its
    ''' top at Z 3500 (level 2FL).
    ''' </summary>
    Friend Shared Function GirderPolygon(ByVal lineId As Short, ByVal haiFile As String, ByVal haiRec As Integer, ByVal staFile As String, ByVal halfWidth As Double, ByVal depth As Double) As Action(Of BinaryWriter)
        Dim corners As New List(Of Double())
        For Each x As Double In {0, 6000}
            corners.AddRange({New Double() {x, 5000 - halfWidth, 3500 - depth}, New Double() {x, 5000 + halfWidth, 3500 - depth}, New Double() {x, 5000 + halfWidth, 3500}, New Double() {x, 5000 - halfWidth, 3500}})
        Next
        Return ConversionTests.Polygon(lineId, haiFile, haiRec, staFile, 1, "G1", {0, 5000, 3500}, {6000, 5000, 3500}, corners)
    End Function

    ''' <summary>An RC girder (LineID 2203, the girder member file, section file of the girders), 300 x 700.</summary>
    Friend Shared Function GirderPolygon(ByVal haiRec As Integer) As Action(Of BinaryWriter)
        Return GirderPolygon(2203S, EncodedStringTable.Decode18418_12(), haiRec, EncodedStringTable.Decode28504_12(), 150, 700)
    End Function

    ''' <summary>
    ''' The RC member file (layout in SIRCADReadHAI.Access3RChai): one 96-byte record per grid point
    ''' and storey, all blank but the columns', which hold the mark C1 (TKai 0: up to the next level).
    ''' </summary>
    Friend Shared Sub WriteColumnMemberFile(ByVal fileName As String, ByVal ParamArray haiRecs As Integer())
        Dim data(3 * 3 * 3 * 96 - 1) As Byte    ' grid points 3 x 3, storeys 0 to 2
        For Each haiRec As Integer In haiRecs
            ConversionTests.Field("C1", 32).CopyTo(data, (haiRec - 1) * 96)
        Next
        File.WriteAllBytes(fileName, data)
    End Sub

    ''' <summary>
    ''' The RC point file (text: count, marks, then one section record per mark and storey) and the
    ''' RC section file (layout in SIRCADReadSTA.Access3RCsta): record 1, C1, a 500 x 500 rectangle.
    ''' </summary>
    Friend Shared Sub WriteColumnSectionFiles(ByVal pointFile As String, ByVal sectionFile As String)
        ConversionTests.WritePointFile(pointFile, "C1", "1,1")
        Dim data(255) As Byte
        ConversionTests.Field("C1", 7).CopyTo(data, 0)          ' FUGO
        ConversionTests.Field("", 1).CopyTo(data, 7)            ' KEIJYO: not the circle
        BitConverter.GetBytes(500.0F).CopyTo(data, 8)   ' Dx
        BitConverter.GetBytes(500.0F).CopyTo(data, 12)  ' Dy
        File.WriteAllBytes(sectionFile, data)
    End Sub

    ''' <summary>
    ''' The girder member file (layout in SIRCADReadHAI.Access3RGhai, and Access3SGhai for steel,
    ''' whose mark field is followed by Osae: <paramref name="markLength"/> 33): 128-byte records,
    ''' four layers of 24 (ScadTool.GhiRec), all blank but the girder's: mark G1, from grid point
    ''' X1/Y2 to X2/Y2.
    ''' </summary>
    Friend Shared Sub WriteGirderMemberFile(ByVal fileName As String, ByVal haiRec As Integer, Optional ByVal markLength As Integer = 32)
        Dim data(4 * 24 * 128 - 1) As Byte
        Dim at As Integer = (haiRec - 1) * 128
        ConversionTests.Field("G1", markLength).CopyTo(data, at)    ' FUGO, then YORIT, YORIS, LSUIHEI, RSUIHEI, Level, STLCR
        BitConverter.GetBytes(1S).CopyTo(data, at + 50)     ' STX
        BitConverter.GetBytes(2S).CopyTo(data, at + 52)     ' STY (ENLCR between)
        BitConverter.GetBytes(2S).CopyTo(data, at + 55)     ' ENX
        BitConverter.GetBytes(2S).CopyTo(data, at + 57)     ' ENY
        File.WriteAllBytes(fileName, data)
    End Sub

    ''' <summary>
    ''' The girder point file (count, marks, one section record per mark and level 1 to 3) and the
    ''' girder section file (layout in SIRCADReadSTA.Access3RGsta): record 1, G1, 300 x 700 at
    ''' both ends and in the middle.
    ''' </summary>
    Friend Shared Sub WriteGirderSectionFiles(ByVal pointFile As String, ByVal sectionFile As String)
        ConversionTests.WritePointFile(pointFile, "G1", "1,1,1")
        Dim data(255) As Byte
        ConversionTests.Field("G1", 9).CopyTo(data, 0)          ' FUGO
        ConversionTests.Field("", 1).CopyTo(data, 9)            ' Type
        For k As Integer = 0 To 2               ' LBB LDD, CBB CDD, RBB RDD
            BitConverter.GetBytes(300.0F).CopyTo(data, 10 + 8 * k)
            BitConverter.GetBytes(700.0F).CopyTo(data, 14 + 8 * k)
        Next
        File.WriteAllBytes(sectionFile, data)
    End Sub

    ''' <summary>The level an element parameter points at.</summary>
    Friend Shared Function LevelName(ByVal doc As Document, ByVal e As Element, ByVal p As BuiltInParameter) As String
        Return DirectCast(doc.GetElement(e.Parameter(p).AsElementId()), Level).Name
    End Function
#End Region

    ''' <summary>
    ''' With the RC column option (line 12 of the options) the member pass makes one structural
    ''' column of the rectangular RC family at grid point X2/Y2 (the origin of the document), from
    ''' 1FL to 2FL, its type named after the storey and the mark, 500 x 500.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesAnRCColumnAtItsGridPoint()
        Using job As New ConversionTests()
            ' Record of grid point X2/Y2 at storey 1 (ScadTool.AIndToriz): (3 x 3) x 1 + 3 x 1 + 2.
            job.ReadJob({12}, Sub()
                                   WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19552Len16()), 14)
                                   WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.RcPointKey0()), DataIO.ReadIn(EncodedStringTable.RcStaKey0()))
                               End Sub, ColumnPolygon(14, 6000, 5000))
            Assert.True(ConvertSIRCADSettingData.RChaiFlag)
            Assert.Equal(500.0, SIRCADdata.RCsta(1).Dx)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only: the member pass ended without its error message
            Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).ToElements())
            Dim column As FamilyInstance = Assert.Single(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList())
            Assert.Equal("標準ファミリ_矩形", column.Symbol.Family.Name)
            ' The type: the level name less the strip text of the member settings ("1FL" gives "1"), then the mark.
            Assert.Equal("1C1", column.Symbol.Name)
            Dim at As XYZ = DirectCast(column.Location, LocationPoint).Point
            Assert.Equal({0.0, 0.0}, {Math.Round(at.X * 304.8, 6), Math.Round(at.Y * 304.8, 6)})
            Assert.Equal("1FL", LevelName(doc, column, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM))
            Assert.Equal("2FL", LevelName(doc, column, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM))
            Assert.Equal({500.0, 500}, {EncodedStringTable.DecodeAt94Len2(), EncodedStringTable.DecodeKeyD()}.Select(Function(n) Math.Round(column.Symbol.LookupParameter(n).AsDouble() * 304.8, 6)))
        End Using
    End Sub

    ''' <summary>
    ''' With the RC column and RC girder options (lines 12 and 16) the member pass makes the two
    ''' columns at X1/Y2 and X2/Y2 and the girder between them on 2FL.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesAnRCGirderBetweenTwoColumns()
        Using job As New ConversionTests()
            ' Girder record of span X1-X2 on grid line Y2, level 2 (ScadTool.GhiRec): 24 x 2 + 1 + 4 x 1 + 1.
            job.ReadJob({12, 16}, Sub()
                                       WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19552Len16()), 13, 14)
                                       WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.RcPointKey0()), DataIO.ReadIn(EncodedStringTable.RcStaKey0()))
                                       WriteGirderMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt18652Len16()), 54)
                                       WriteGirderSectionFiles(DataIO.ReadIn(EncodedStringTable.RgPointKey0()), DataIO.ReadIn(EncodedStringTable.RgStaKey0()))
                                   End Sub, ColumnPolygon(13, 0, 5000), ColumnPolygon(14, 6000, 5000), GirderPolygon(54))
            Assert.True(ConvertSIRCADSettingData.RGhaiFlag)
            Assert.Equal({"G1", "1", "2", "2", "2"}, {SIRCADdata.RGhai(1, 2, 2, 0).FUGO, CStr(SIRCADdata.RGhai(1, 2, 2, 0).STX), CStr(SIRCADdata.RGhai(1, 2, 2, 0).STY), CStr(SIRCADdata.RGhai(1, 2, 2, 0).ENX), CStr(SIRCADdata.RGhai(1, 2, 2, 0).ENY)})
            Assert.Equal(700.0, SIRCADdata.GGGsta(1).CDD)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only: the member pass ended without its error message
            Assert.Equal(2, New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).ToElements().Count)
            Dim girder As FamilyInstance = Assert.Single(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList())
            Assert.Equal("標準ファミリ一般梁", girder.Symbol.Family.Name)
            ' The type: storey "2" and the mark; the default axis name of a solid without shape code adds no suffix.
            Assert.Equal("2G1", girder.Symbol.Name)
            Dim curve As Curve = DirectCast(girder.Location, LocationCurve).Curve
            Assert.Equal({-6000.0, 0, 3500, 0, 0, 3500}, ConversionTests.Ends(curve))
            Assert.Equal({300.0, 700}, {EncodedStringTable.DecodeAt94Len2(), EncodedStringTable.DecodeDefaultMark()}.Select(Function(n) Math.Round(girder.Symbol.LookupParameter(n).AsDouble() * 304.8, 6)))
        End Using
    End Sub

End Class
