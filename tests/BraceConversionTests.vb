Imports System.IO
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The member pass of the conversion (MakeBuzaiForm, pass 1) on the hand-made job of
''' ConversionTests with one steel brace, vertical or horizontal: its polygon record, its member
''' file record and its point/section records, and the brace option on.
''' </summary>
<Collection("AddinSharedState")>
Public Class BraceConversionTests

#Region "Job files"
    ''' <summary>
    ''' A brace (LineID 3303; no section file name, only the record number is read): member file
    ''' code haiFile (vertical or horizontal brace file), record haiRec, section record 1, the mark,
    ''' from and to, which MakeBuzaiForm.ApplyFloorParams (vertical) and ComputeSolidCentroid
    ''' (horizontal) take from points 1 and 2 of solid 1 for the shape of the section record.
    ''' </summary>
    Private Shared Function BracePolygon(ByVal haiFile As String, ByVal haiRec As Integer, ByVal mark As String, ByVal from As Double(), ByVal [to] As Double()) As Action(Of BinaryWriter)
        Dim corners As List(Of Double()) = Enumerable.Range(0, 8).Select(Function(k) If(k Mod 2 = 0, from, [to])).ToList()
        Return ConversionTests.Polygon(3303S, haiFile, haiRec, "", 1, mark, from, [to], corners)
    End Function

    ''' <summary>
    ''' A member record in the data of a member file: the mark (32 bytes) at the record start,
    ''' then 2-byte grid point numbers at the given places of the record.
    ''' </summary>
    Private Shared Sub PutMemberRecord(ByVal data As Byte(), ByVal at As Integer, ByVal mark As String, ByVal places As Integer(), ByVal points As Short())
        ConversionTests.Field(mark, 32).CopyTo(data, at)
        For k As Integer = 0 To places.Length - 1
            BitConverter.GetBytes(points(k)).CopyTo(data, at + places(k))
        Next
    End Sub

    ''' <summary>
    ''' The brace member file (layout in SIRCADReadHAI.Access3VBRAhai): 96-byte records numbered
    ''' by ScadTool.GhiRec (24 a storey, storeys 0 to 2), all blank but the brace's: mark V1,
    ''' from grid point X1/Y1 to X2/Y1 (STX, STY, ENX, ENY after the mark).
    ''' </summary>
    Private Shared Sub WriteBraceMemberFile(ByVal fileName As String, ByVal haiRec As Integer)
        Dim data(3 * 24 * 96 - 1) As Byte
        PutMemberRecord(data, (haiRec - 1) * 96, "V1", {32, 34, 36, 38}, {1S, 1S, 2S, 1S})
        File.WriteAllBytes(fileName, data)
    End Sub

    ''' <summary>
    ''' The horizontal brace member file (layout in SIRCADReadHAI.Access3HBRAhai): per level 0 to 3
    ''' a 6-byte head (record count, first record), then 96-byte records after 612 bytes. Level 2
    ''' (2FL) holds record 1: mark H1, from grid point X1/Y1 to X2/Y2 (STX, STY after the mark and
    ''' Lvl; ENX, ENY after Slvl, Sdx, Sdy and SPIN). The head of level 3 is blank (spaces).
    ''' </summary>
    Private Shared Sub WriteHorizontalBraceMemberFile(ByVal fileName As String)
        Dim data(612 + 96 - 1) As Byte
        ConversionTests.Field("", 6).CopyTo(data, 3 * 6)
        BitConverter.GetBytes(1S).CopyTo(data, 2 * 6)          ' RecNum of level 2
        BitConverter.GetBytes(1).CopyTo(data, 2 * 6 + 2)       ' HeadRec of level 2
        PutMemberRecord(data, 612, "H1", {33, 35, 50, 52}, {1S, 1S, 2S, 2S})
        File.WriteAllBytes(fileName, data)
    End Sub

    ''' <summary>
    ''' A brace point file (count, marks, one section record per mark and storey) and section file
    ''' of one 64-byte record: the mark (FUGO, 7 bytes), the pattern DecodeAt96Len2 (one member with
    ''' two end points) as Pat and again just before the five sizes at sizesAt. The vertical brace
    ''' record (SIRCADReadSTA.Access3VBRAsta) has its shape code KEI there, after LL1 and LL2 (sizes
    ''' PP1 to PP5 at 19); the horizontal brace record (Access3BRACsta) has its sizes Sunpo(1) to
    ''' (5) right after Pat (at 9).
    ''' </summary>
    Private Shared Sub WriteBraceSectionFiles(ByVal pointFile As String, ByVal sectionFile As String, ByVal mark As String, ByVal sizesAt As Integer, ByVal sizes As Single())
        ConversionTests.WritePointFile(pointFile, mark, "1,1")
        Dim data(63) As Byte
        ConversionTests.Field(mark, 7).CopyTo(data, 0)
        ConversionTests.Field(EncodedStringTable.DecodeAt96Len2(), 2).CopyTo(data, 7)
        ConversionTests.Field(EncodedStringTable.DecodeAt96Len2(), 2).CopyTo(data, sizesAt - 2)
        For k As Integer = 0 To 4
            BitConverter.GetBytes(sizes(k)).CopyTo(data, sizesAt + 4 * k)
        Next
        File.WriteAllBytes(sectionFile, data)
    End Sub
#End Region

    ''' <summary>
    ''' With the vertical brace option (line 21 of the options; line 22 is the horizontal brace)
    ''' the member pass makes one structural brace of the brace family of its shape in the bay
    ''' X1-X2 on grid line Y1, from 1FL to 2FL: its type named after the storey and the mark, its
    ''' sizes from the section record (P5 0 becomes 0.5), its shape code and mark on the type.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesABraceInItsBay()
        Using job As New ConversionTests()
            ' Record of the X-direction member from grid point X1/Y1 in storey 1 (ScadTool.GhiRec): 24 x 1 + 1 + 1.
            job.ReadJob({21}, Sub()
                                   WriteBraceMemberFile(DataIO.ReadIn(EncodedStringTable.VbraFileKey()), 26)
                                   WriteBraceSectionFiles(DataIO.ReadIn(EncodedStringTable.VbraPointKey()), DataIO.ReadIn(EncodedStringTable.VbraStaKey()), "V1", 19, {200, 100, 5.5, 8, 0})
                               End Sub, BracePolygon(EncodedStringTable.bxw(), 26, "V1", {0, 0, 0}, {6000, 0, 3500}))
            Assert.True(ConvertSIRCADSettingData.VBhaiFlag)
            Assert.Equal({"V1", "1", "1", "2", "1"}, {SIRCADdata.VBRAhai(1, 1, 1, 0).FUGO, CStr(SIRCADdata.VBRAhai(1, 1, 1, 0).STX), CStr(SIRCADdata.VBRAhai(1, 1, 1, 0).STY), CStr(SIRCADdata.VBRAhai(1, 1, 1, 0).ENX), CStr(SIRCADdata.VBRAhai(1, 1, 1, 0).ENY)})
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only: the member pass ended without its error message
            Dim brace As FamilyInstance = Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList())
            Assert.Equal([Structure].StructuralType.Brace, brace.StructuralType)
            Assert.Equal("鉄骨ブレース_断面形_M", brace.Symbol.Family.Name)
            ' The type: the level name less the strip text of the member settings ("1FL" gives "1"), then the mark.
            Assert.Equal("1V1", brace.Symbol.Name)
            Dim curve As Curve = DirectCast(brace.Location, LocationCurve).Curve
            Assert.Equal({-6000.0, -5000, 0, 0, -5000, 3500}, ConversionTests.Ends(curve))
            Assert.Equal({"1FL", "1FL", "2FL"}, {BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM, BuiltInParameter.SCHEDULE_TOP_LEVEL_PARAM}.Select(Function(p) DirectCast(doc.GetElement(brace.Parameter(p).AsElementId()), Level).Name))
            Dim sizes As String() = {EncodedStringTable.Decode15608_4(), EncodedStringTable.Decode4336_4(), EncodedStringTable.Decode14438_4(), EncodedStringTable.Decode7980_4(), EncodedStringTable.Decode21606_4()}
            Assert.Equal({200.0, 100, 5.5, 8, 0.5}, sizes.Select(Function(n) Math.Round(brace.Symbol.LookupParameter(n).AsDouble() * 304.8, 6)))
            Assert.Equal({EncodedStringTable.DecodeAt96Len2(), "V1"}, {EncodedStringTable.Decode26084_16(), EncodedStringTable.DecodeAt996Len4()}.Select(Function(n) brace.Symbol.LookupParameter(n).AsString()))
        End Using
    End Sub

    ''' <summary>
    ''' With the horizontal brace option (line 22) a brace of the horizontal brace file (polygon
    ''' member file code Ξ) goes through MakeBuzaiForm.PlaceBuzaiSymbol: one member of the brace
    ''' family of its pattern, made as a beam on its level (the slope threshold, option line 58, is
    ''' 0: no member is checked as a vertical brace), in the bay X1-X2 / Y1-Y2 on 2FL; its type named
    ''' after the storey and the mark with the suffix FindOrCreateSymbol adds, its sizes from the
    ''' section record (P5 0 becomes 0.5).
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesAHorizontalBraceInItsBay()
        Using job As New ConversionTests()
            job.ReadJob({22}, Sub()
                                   WriteHorizontalBraceMemberFile(DataIO.ReadIn(EncodedStringTable.HbraFileKey()))
                                   WriteBraceSectionFiles(DataIO.ReadIn(EncodedStringTable.BracPointKey()), DataIO.ReadIn(EncodedStringTable.BracStaKey()), "H1", 9, {22, 0, 0, 0, 0})
                               End Sub, BracePolygon(EncodedStringTable.Ξ(), 1, "H1", {0, 0, 3500}, {6000, 5000, 3500}))
            Assert.True(ConvertSIRCADSettingData.BchaiFlag)
            Assert.Equal({"H1", "1", "1", "2", "2"}, {SIRCADdata.HBRAhai(2, 1).Fugo, CStr(SIRCADdata.HBRAhai(2, 1).STX), CStr(SIRCADdata.HBRAhai(2, 1).STY), CStr(SIRCADdata.HBRAhai(2, 1).ENX), CStr(SIRCADdata.HBRAhai(2, 1).ENY)})
            ' The blank head (count 8224) is written back as count 0 to its own level, leaving level 2's.
            Dim head As Byte() = File.ReadAllBytes(DataIO.ReadIn(EncodedStringTable.HbraFileKey()))
            Assert.Equal({1S, 0S}, {BitConverter.ToInt16(head, 2 * 6), BitConverter.ToInt16(head, 3 * 6)})
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only
            Dim brace As FamilyInstance = Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList())
            Assert.Equal([Structure].StructuralType.Beam, brace.StructuralType)     ' RevitUtilsCommand.PlaceBeam
            Assert.Equal("鉄骨ブレース_断面形_M", brace.Symbol.Family.Name)
            ' The type: "2FL" less the strip text gives "2", then the mark and the suffix.
            Assert.Equal("2H1" & EncodedStringTable.DecodeAt94Len2(), brace.Symbol.Name)
            ' X1/Y1 to X2/Y2 less the origin X2/Y2, at the elevation of 2FL (its offsets 3500 - 3500 are 0).
            Dim curve As Curve = DirectCast(brace.Location, LocationCurve).Curve
            Assert.Equal({-6000.0, -5000, 3500, 0, 0, 3500}, ConversionTests.Ends(curve))
            Assert.Equal("2FL", DirectCast(doc.GetElement(brace.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId()), Level).Name)
            Dim sizes As String() = {EncodedStringTable.Decode15608_4(), EncodedStringTable.Decode4336_4(), EncodedStringTable.Decode14438_4(), EncodedStringTable.Decode7980_4(), EncodedStringTable.Decode21606_4()}
            Assert.Equal({22.0, 0, 0, 0, 0.5}, sizes.Select(Function(n) Math.Round(brace.Symbol.LookupParameter(n).AsDouble() * 304.8, 6)))
            Assert.Equal({EncodedStringTable.DecodeAt96Len2(), "H1" & EncodedStringTable.DecodeAt94Len2()}, {EncodedStringTable.Decode26084_16(), EncodedStringTable.DecodeAt996Len4()}.Select(Function(n) brace.Symbol.LookupParameter(n).AsString()))
        End Using
    End Sub

End Class
