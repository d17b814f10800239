Imports System.IO
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The member pass of the conversion (MakeBuzaiForm, pass 1) on the hand-made job of
''' ConversionTests with one vertical steel brace: its polygon record, its member file record and
''' its point/section records, and the vertical brace option on.
''' </summary>
<Collection("AddinSharedState")>
Public Class BraceConversionTests

#Region "Job files"
    ''' <summary>
    ''' A vertical brace (LineID 3303, the brace member file; no section file name, only the record
    ''' number is read): record haiRec, section record 1, mark V1, from grid point X1/Y1 on 1FL
    ''' (0, 0, 0) to X2/Y1 on 2FL (6000, 0, 3500), which MakeBuzaiForm.ApplyFloorParams takes from
    ''' points 1 and 2 of solid 1 for the shape of the section record.
    ''' </summary>
    Private Shared Function BracePolygon(ByVal haiRec As Integer) As Action(Of BinaryWriter)
        Dim from As Double() = {0, 0, 0}, [to] As Double() = {6000, 0, 3500}
        Dim corners As List(Of Double()) = Enumerable.Range(0, 8).Select(Function(k) If(k Mod 2 = 0, from, [to])).ToList()
        Return ConversionTests.Polygon(3303S, EncodedStringTable.bxw(), haiRec, "", 1, "V1", from, [to], corners)
    End Function

    ''' <summary>
    ''' The brace member file (layout in SIRCADReadHAI.Access3VBRAhai): 96-byte records numbered
    ''' by ScadTool.GhiRec (24 a storey, storeys 0 to 2), all blank but the brace's: mark V1,
    ''' from grid point X1/Y1 to X2/Y1.
    ''' </summary>
    Private Shared Sub WriteBraceMemberFile(ByVal fileName As String, ByVal haiRec As Integer)
        Dim data(3 * 24 * 96 - 1) As Byte
        Dim at As Integer = (haiRec - 1) * 96
        ConversionTests.Field("V1", 32).CopyTo(data, at)        ' FUGO
        For Each v As Short In {1S, 1S, 2S, 1S}                 ' STX, STY, ENX, ENY
            BitConverter.GetBytes(v).CopyTo(data, at + 32)
            at += 2
        Next
        File.WriteAllBytes(fileName, data)
    End Sub

    ''' <summary>
    ''' The brace point file (count, marks, one section record per mark and storey) and the brace
    ''' section file (layout in SIRCADReadSTA.Access3VBRAsta, 64-byte records): record 1, V1,
    ''' pattern and shape code DecodeAt96Len2 (one member with two end points), sizes 200, 100,
    ''' 5.5, 8 and 0.
    ''' </summary>
    Private Shared Sub WriteBraceSectionFiles(ByVal pointFile As String, ByVal sectionFile As String)
        ConversionTests.WritePointFile(pointFile, "V1", "1,1")
        Dim data(63) As Byte
        ConversionTests.Field("V1", 7).CopyTo(data, 0)                                  ' FUGO
        ConversionTests.Field(EncodedStringTable.DecodeAt96Len2(), 2).CopyTo(data, 7)   ' Pat
        ConversionTests.Field(EncodedStringTable.DecodeAt96Len2(), 2).CopyTo(data, 17)  ' KEI, after LL1 and LL2
        Dim sizes As Single() = {200, 100, 5.5, 8, 0}                                  ' PP1 to PP5
        For k As Integer = 0 To 4
            BitConverter.GetBytes(sizes(k)).CopyTo(data, 19 + 4 * k)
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
                                   WriteBraceSectionFiles(DataIO.ReadIn(EncodedStringTable.VbraPointKey()), DataIO.ReadIn(EncodedStringTable.VbraStaKey()))
                               End Sub, BracePolygon(26))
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
            Assert.Equal({-6000.0, -5000, 0, 0, -5000, 3500}, {curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, curve.GetEndPoint(0).Z, curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, curve.GetEndPoint(1).Z}.Select(Function(v) Math.Round(v * 304.8, 6)))
            Assert.Equal({"1FL", "1FL", "2FL"}, {BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM, BuiltInParameter.SCHEDULE_TOP_LEVEL_PARAM}.Select(Function(p) DirectCast(doc.GetElement(brace.Parameter(p).AsElementId()), Level).Name))
            Dim sizes As String() = {EncodedStringTable.Decode15608_4(), EncodedStringTable.Decode4336_4(), EncodedStringTable.Decode14438_4(), EncodedStringTable.Decode7980_4(), EncodedStringTable.Decode21606_4()}
            Assert.Equal({200.0, 100, 5.5, 8, 0.5}, sizes.Select(Function(n) Math.Round(brace.Symbol.LookupParameter(n).AsDouble() * 304.8, 6)))
            Assert.Equal({EncodedStringTable.DecodeAt96Len2(), "V1"}, {EncodedStringTable.Decode26084_16(), EncodedStringTable.DecodeAt996Len4()}.Select(Function(n) brace.Symbol.LookupParameter(n).AsString()))
        End Using
    End Sub

End Class
