Imports System.IO
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The steel members of the member pass (MakeBuzaiForm, pass 1: ConvertPolygon for the steel
''' columns, PlaceBuzai for the steel girders) on the hand-made job of ConversionTests: their
''' polygon records, member files and point/section files, and the steel options on.
''' </summary>
<Collection("AddinSharedState")>
Public Class SteelConversionTests

    ''' <summary>
    ''' A steel column (LineID 3002, the steel column member file): the outline of an H 400 deep (X)
    ''' and 300 wide (Y) around the job position (x, y), as one solid (CalculateCentroid takes all
    ''' solids when there are fewer than the H's three). The steel girder (LineID 3103, the SGHAI
    ''' member file, section file of the steel girders) is an H 400 deep and 200 wide.
    ''' </summary>
    Private Shared Function SteelColumn(ByVal haiRec As Integer, ByVal x As Double, ByVal y As Double) As Action(Of BinaryWriter)
        Return MemberConversionTests.ColumnPolygon(3002S, EncodedStringTable.bxt(), haiRec, x, y, 200, 150)
    End Function

    ''' <summary>
    ''' The steel column point file (text: count, marks, one section record per mark and storey)
    ''' and section file (layout in SIRCADReadSTA.Access3SCsta): record 1 of two 128-byte blocks
    ''' Dan(0), Dan(1), both C1, the H pattern at head (T) and foot (B), H-400x300x10x16 in X and Y,
    ''' the steel codes of Dan(1)'s head and foot in X as given (blank: none).
    ''' </summary>
    Private Shared Sub WriteColumnSectionFiles(ByVal pointFile As String, ByVal sectionFile As String, Optional ByVal headSteel As String = "", Optional ByVal footSteel As String = "")
        ConversionTests.WritePointFile(pointFile, "C1", "1,1")
        Dim data(255) As Byte
        For Each dan As Integer In {0, 128}
            ConversionTests.Field("C1", 128).CopyTo(data, dan)                ' FUGO (7), Type, then blanks
            For Each at As Integer In {8, 48}                                   ' TPat, BPAT
                ConversionTests.Field(EncodedStringTable.DecodeAt124Len2(), 2).CopyTo(data, dan + at)
            Next
            For Each at As Integer In {10, 29, 50, 69}                          ' TXKEI, TYKEI, BXKEI, BYKEI, each followed by HH BB TW TF and MM
                ConversionTests.Field(EncodedStringTable.DecodeAt124Len2(), 2).CopyTo(data, dan + at)
                For k As Integer = 0 To 3
                    BitConverter.GetBytes({400.0F, 300.0F, 10.0F, 16.0F}(k)).CopyTo(data, dan + at + 2 + 4 * k)
                Next
            Next
            For at As Integer = 89 To 124                                       ' KTWX to KBFY, XRR, YRR
                data(dan + at) = 0
            Next
            BitConverter.GetBytes(0S).CopyTo(data, dan + 126)                   ' FileVersion
        Next
        ConversionTests.Field(headSteel, 1).CopyTo(data, 128 + 28)              ' Dan(1) TXMM
        ConversionTests.Field(footSteel, 1).CopyTo(data, 128 + 68)              ' Dan(1) BXMM
        File.WriteAllBytes(sectionFile, data)
    End Sub

    ''' <summary>
    ''' The steel girder point file (count, marks, one section record per mark and level 1 to 3)
    ''' and section file (layout in SIRCADReadSTA.Access3SGsta): record 1, G1, H-400x200x8x13 at
    ''' both ends and in the middle, no end lengths.
    ''' </summary>
    Private Shared Sub WriteGirderSectionFiles(ByVal pointFile As String, ByVal sectionFile As String)
        ConversionTests.WritePointFile(pointFile, "G1", "1,1,1")
        Dim data(127) As Byte
        ConversionTests.Field("G1", 128).CopyTo(data, 0)        ' FUGO (8), Type, then blanks
        For Each at As Integer In {9, 28, 47}                   ' LTP, CTP, RTP, each followed by HH BB TW TF and MM
            ConversionTests.Field(EncodedStringTable.DecodeAt124Len2(), 2).CopyTo(data, at)
            For k As Integer = 0 To 3
                BitConverter.GetBytes({400.0F, 200.0F, 8.0F, 13.0F}(k)).CopyTo(data, at + 2 + 4 * k)
            Next
        Next
        For at As Integer = 70 To 107                           ' LLL, RLL, LE1 to RE2, LRR, CRR, RRR
            data(at) = 0
        Next
        File.WriteAllBytes(sectionFile, data)
    End Sub

    ''' <summary>
    ''' The beam-list member file (layout in SIRCADReadHAI.Access3GGThai): header entry 2 (level 2)
    ''' holds one record from record 1, mark G1 on grid line Y2 from X1 to X2.
    ''' </summary>
    Private Shared Sub WriteBeamListFile(ByVal fileName As String)
        Dim data(612 + 160 - 1) As Byte
        BitConverter.GetBytes(1S).CopyTo(data, 2 * 6)           ' RecNum
        BitConverter.GetBytes(1).CopyTo(data, 2 * 6 + 2)        ' HeadRec
        ConversionTests.Field("G1", 32).CopyTo(data, 612)       ' Fugo
        BitConverter.GetBytes(1S).CopyTo(data, 612 + 32)        ' STX
        BitConverter.GetBytes(2S).CopyTo(data, 612 + 34)        ' STY (Sdx, Sdy after)
        BitConverter.GetBytes(2S).CopyTo(data, 612 + 44)        ' ENX
        BitConverter.GetBytes(2S).CopyTo(data, 612 + 46)        ' ENY
        File.WriteAllBytes(fileName, data)
    End Sub

    ''' <summary>
    ''' With the steel column and steel girder options (lines 14 and 18) the member pass makes two
    ''' H columns at X1/Y2 and X2/Y2 from 1FL to 2FL and the H girder between them on 2FL.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesSteelColumnsAndABeamBetweenThem()
        Using job As New ConversionTests()
            ' Column records of X1/Y2 and X2/Y2 at storey 1 (ScadTool.AIndToriz): 9 + 3 + 1 and 9 + 3 + 2.
            ' Girder record of span X1-X2 on grid line Y2, level 2 (ScadTool.GhiRec): 24 x 2 + 1 + 4 x 1 + 1.
            job.ReadJob({14, 18}, Sub()
                                       MemberConversionTests.WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19724Len16()), 13, 14)
                                       WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.ScPointKey0()), DataIO.ReadIn(EncodedStringTable.ScStaKey0()))
                                       MemberConversionTests.WriteGirderMemberFile(DataIO.ReadIn(FNAME.FA_SGHAI_DAT), 54, 33)
                                       WriteGirderSectionFiles(DataIO.ReadIn(EncodedStringTable.SgPointKey0()), DataIO.ReadIn(EncodedStringTable.SgStaKey0()))
                                   End Sub, SteelColumn(13, 0, 5000), SteelColumn(14, 6000, 5000),
                                         MemberConversionTests.GirderPolygon(3103S, FNAME.FA_SGHAI_DAT, 54, ScadGlobal.HIYSta, 100, 400))
            Assert.True(ConvertSIRCADSettingData.SChaiFlag)
            Assert.True(ConvertSIRCADSettingData.SGhaiFlag)
            Assert.Equal("C1", SIRCADdata.SChai(2, 2, 1).FUGO)
            Assert.Equal(400.0, SIRCADdata.SCsta(1).Dan(1).TXHH)
            Assert.Equal({"G1", "1", "2", "2", "2"}, {SIRCADdata.SGhai(1, 2, 2, 0).FUGO, CStr(SIRCADdata.SGhai(1, 2, 2, 0).STX), CStr(SIRCADdata.SGhai(1, 2, 2, 0).STY), CStr(SIRCADdata.SGhai(1, 2, 2, 0).ENX), CStr(SIRCADdata.SGhai(1, 2, 2, 0).ENY)})
            Assert.Equal(400.0, SIRCADdata.SGGsta(1).CHH)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Assert.Single(job.messages)     ' the closing log question only: the member pass ended without its error message
            Assert.Equal(3, New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).ToElements().Count)
            Dim columns As List(Of FamilyInstance) = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList()
            Assert.Equal(2, columns.Count)
            For Each column As FamilyInstance In columns
                ' The H family chosen by the head pattern and the X shape code; the type: storey "1", then the mark.
                Assert.Equal("鉄骨柱(H形)_H形断面_S", column.Symbol.Family.Name)
                Assert.Equal("1C1", column.Symbol.Name)
                Assert.Equal("1FL", MemberConversionTests.LevelName(doc, column, BuiltInParameter.FAMILY_BASE_LEVEL_PARAM))
                Assert.Equal("2FL", MemberConversionTests.LevelName(doc, column, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM))
            Next
            ' X1/Y2 and X2/Y2, less the origin X2/Y2.
            Assert.Equal({-6000.0, 0, 0, 0}, columns.SelectMany(Function(c) {DirectCast(c.Location, LocationPoint).Point.X, DirectCast(c.Location, LocationPoint).Point.Y}).Select(Function(v) Math.Round(v * 304.8, 6)))
            ' Head and foot sizes H, B, tw, tf from the section record (Dan(1) TX and BX).
            Dim sizes As Func(Of Element, String(), Double()) = Function(e, names) names.Select(Function(n) Math.Round(e.LookupParameter(n).AsDouble() * 304.8, 6)).ToArray()
            Assert.Equal({400.0, 300, 10, 16, 400, 300, 10, 16}, sizes(columns(0).Symbol, {"柱頭Hx", "柱頭Bx", "柱頭twx", "柱頭tfx", "柱脚Hx", "柱脚Bx", "柱脚twx", "柱脚tfx"}))

            Dim girder As FamilyInstance = Assert.Single(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList())
            Assert.Equal("標準ファミリ_H形", girder.Symbol.Family.Name)
            ' The type: storey "2" and the mark; a level girder's slope text adds no suffix.
            Assert.Equal("2G1", girder.Symbol.Name)
            Assert.Equal("2FL", MemberConversionTests.LevelName(doc, girder, BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM))
            Dim curve As Curve = DirectCast(girder.Location, LocationCurve).Curve
            Assert.Equal({-6000.0, 0, 3500, 0, 0, 3500}, ConversionTests.Ends(curve))
            Assert.Equal({400.0, 200, 8, 13}, sizes(girder.Symbol, {"H", "B", "tw", "tf"}))
        End Using
    End Sub

    ''' <summary>
    ''' A column whose head and foot steels differ (codes A and B, named by the job's part-name map)
    ''' gets the head's steel in the head parameters and the foot's in the foot ones.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewGivesTheSteelColumnItsHeadAndFootSteels()
        Dim savedPartNames As Dictionary(Of String, String) = Commons.PartNameMap   ' the materials step reloads it from the job
        Using job As New ConversionTests()
            Try
                job.ReadJob({14}, Sub()
                                      MemberConversionTests.WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19724Len16()), 13)
                                      WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.ScPointKey0()), DataIO.ReadIn(EncodedStringTable.ScStaKey0()), "A", "B")
                                      File.WriteAllText(BasicTool.DataPath() & EncodedStringTable.DecodeMapFileName() & BasicTool.JobExtension(BasicTool.JobName()), "A,SN490B" & vbCrLf & "B,SS400" & vbCrLf)
                                  End Sub, SteelColumn(13, 0, 5000))
                Dim doc As Document = ConversionTests.NewDocument()

                Assert.True(ConvertSR.Convert_new())

                Assert.Empty(job.errors)
                Dim column As FamilyInstance = Assert.Single(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList())
                Assert.Equal({"SN490B", "SN490B", "SS400", "SS400"}, {"柱頭鋼材材質X", "柱頭鋼材材質", "柱脚鋼材材質X", "柱脚鋼材材質"}.Select(Function(n) column.Symbol.LookupParameter(n).AsString()))
            Finally
                Commons.PartNameMap = savedPartNames
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A beam of the beam list placed after a sloped girder (record 54 with a DELNG of 100) starts
    ''' from a blank girder record: it is a level beam, its type the storey and the mark alone.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewKeepsNothingOfTheGirderBeforeABeamListBeam()
        Using job As New ConversionTests()
            job.ReadJob({18}, Sub()
                                  Dim memberFile As String = DataIO.ReadIn(FNAME.FA_SGHAI_DAT)
                                  MemberConversionTests.WriteGirderMemberFile(memberFile, 54, 33)
                                  Dim data As Byte() = File.ReadAllBytes(memberFile)
                                  BitConverter.GetBytes(100.0F).CopyTo(data, 53 * 128 + 59)    ' DELNG
                                  File.WriteAllBytes(memberFile, data)
                                  WriteGirderSectionFiles(DataIO.ReadIn(EncodedStringTable.SgPointKey0()), DataIO.ReadIn(EncodedStringTable.SgStaKey0()))
                                  WriteBeamListFile(DataIO.ReadIn(EncodedStringTable.DecodeAt18254Len16()))
                              End Sub, MemberConversionTests.GirderPolygon(3103S, FNAME.FA_SGHAI_DAT, 54, ScadGlobal.HIYSta, 100, 400),
                                       MemberConversionTests.GirderPolygon(3103S, EncodedStringTable.Ο(), 1, ScadGlobal.HIYSta, 100, 400))
            Assert.Equal("G1", SIRCADdata.GGThai(2, 1).Fugo)
            Dim doc As Document = ConversionTests.NewDocument()

            Assert.True(ConvertSR.Convert_new())

            Assert.Empty(job.errors)
            Dim girders As List(Of FamilyInstance) = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralFraming).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList()
            Assert.Equal(2, girders.Count)
            Assert.NotEqual("2G1", girders(0).Symbol.Name)
            Assert.Equal("2G1", girders(1).Symbol.Name)
        End Using
    End Sub

End Class
