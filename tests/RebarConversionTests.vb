Imports System.IO
Imports System.Text
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

''' <summary>
''' The rebar pass of the conversion (MakeTekinForm, after the member pass) on the hand-made jobs of
''' ConversionTests: one RC column, and one RC girder between two columns, with their rebar detail
''' records.
''' </summary>
<Collection("AddinSharedState")>
Public Class RebarConversionTests

#Region "Job files"
    ''' <summary>A solid (PointNum, PointFlag, PointNot, the points): the square around the axis at height z.</summary>
    Private Shared Sub WriteSquare(ByVal w As BinaryWriter, ByVal half As Double, ByVal z As Double, Optional ByVal withHead As Boolean = True)
        If withHead Then w.Write(4S) : w.Write(0.0R) : w.Write(0S)
        ReadersAndLinkTests.WritePoint(w, -half, -half, z) : ReadersAndLinkTests.WritePoint(w, half, -half, z) : ReadersAndLinkTests.WritePoint(w, half, half, z) : ReadersAndLinkTests.WritePoint(w, -half, half, z)
    End Sub

    ''' <summary>
    ''' The column detail file (layout in SIRCADReadHAI.DetailRead): C1 at grid point X1/Y1 (job
    ''' position 0, 0) from level 1 to 2, 500 x 500, covers 40; one hoop block of D10 (kind 3, deformed
    ''' bar), pitch 100, ten hoops 205 off the axis at Z 100 to 1000, its zone (OrgData, eight corners)
    ''' from Z 100 to 1000; one main bar D22 at (180, 180) from Z 0 to 3500; no side or panel bars.
    ''' </summary>
    Private Shared Sub WriteColumnDetailFile(ByVal fileName As String)
        Using w As New BinaryWriter(File.Create(fileName))
            ReadersAndLinkTests.WriteColumnDetailHead(w)
            ReadersAndLinkTests.WritePoint(w, 0, 0, 3500) : ReadersAndLinkTests.WritePoint(w, 1, 0, 0) : ReadersAndLinkTests.WritePoint(w, 0, 1, 0)
            WriteRectangularSection(w, "C1", 500, 500)
            w.Write(1S)                                 ' hoop blocks
            w.Write(8S) : WriteSquare(w, 250, 100, False) : WriteSquare(w, 250, 1000, False)
            WriteHoopBlockHead(w, 100, 10)
            For k As Integer = 1 To 10
                WriteSquare(w, 205, 100 * k)
            Next
            w.Write(1S)                                 ' main bars
            WriteMainBar(w, "22", {180, 180, 0}, {180, 180, 3500})
            w.Write(0S) : w.Write(0S)                   ' side bars of the hoop block, sets 1 and 2
            w.Write(0S)                                 ' panel blocks
        End Using
    End Sub

    ''' <summary>STA1 (the mark), STA2, STA3, Maru 0 (rectangular), one section b x d, the covers 40.</summary>
    Private Shared Sub WriteRectangularSection(ByVal w As BinaryWriter, ByVal mark As String, ByVal b As Double, ByVal d As Double)
        ConversionTests.WriteText(w, mark) : ConversionTests.WriteText(w, "") : ConversionTests.WriteText(w, "")
        w.Write(0S) : w.Write(1S) : w.Write(b) : w.Write(d)
        For Each v As Short In {40S, 40S, 40S, 40S}
            w.Write(v)
        Next
    End Sub

    ''' <summary>The head of a hoop block after its OrgData: HoopMark D, Hoop 10, Mate 3 (deformed bar), SpFlag 0, Typ 1, Pit, HoopNum.</summary>
    Private Shared Sub WriteHoopBlockHead(ByVal w As BinaryWriter, ByVal pitch As Short, ByVal count As Short)
        ConversionTests.WriteText(w, "D") : ConversionTests.WriteText(w, "10") : ConversionTests.WriteText(w, "3")
        For Each v As Short In {0S, 1S, pitch, count}
            w.Write(v)
        Next
    End Sub

    ''' <summary>
    ''' A main bar block (Shukin): mark D, the diameter, Mate 3 (deformed bar), the bar along the
    ''' points (Main), its direction first to last point (Vec), OrgData 0; no anchorage pieces or plates.
    ''' </summary>
    Private Shared Sub WriteMainBar(ByVal w As BinaryWriter, ByVal diameter As String, ByVal ParamArray points As Double()())
        ConversionTests.WriteText(w, "D") : ConversionTests.WriteText(w, diameter) : ConversionTests.WriteText(w, "3")
        w.Write(CShort(points.Length)) : w.Write(0.0R) : w.Write(0S)
        For Each p As Double() In points
            ReadersAndLinkTests.WritePoint(w, p(0), p(1), p(2))
        Next
        Dim v As Double() = Enumerable.Range(0, 3).Select(Function(k) points(points.Length - 1)(k) - points(0)(k)).ToArray()
        Dim length As Double = Math.Sqrt(v.Sum(Function(c) c * c))
        ReadersAndLinkTests.WritePoint(w, v(0) / length, v(1) / length, v(2) / length) : ReadersAndLinkTests.WritePoint(w, 0, 0, 0)
        For Each n As Short In {0S, 0S, 0S, 0S}      ' TeiBlockNum1 TeiBlockNum2 PlateFlg1 PlateFlg2
            w.Write(n)
        Next
    End Sub

    ''' <summary>
    ''' The girder detail file (layout in SIRCADReadHAI.DetailRead): G1 from grid point X1/Y2 to
    ''' X2/Y2 on level 2 (job position (0, 5000) to (6000, 5000), its top at Z 3500), 300 x 700,
    ''' covers 40; one stirrup block of D10, pitch 200, 27 stirrups at X 400 to 5600 around Y 4900
    ''' to 5100 and Z 2850 to 3450; two main bars at Y 4925: the top one D25 at Z 3425 from X -150
    ''' to 6150, bent down to Z 3000 at both ends (into the columns), the bottom one D22 straight at
    ''' Z 2875; no side bars (one empty Fuku block per stirrup block), no panel blocks.
    ''' </summary>
    Private Shared Sub WriteGirderDetailFile(ByVal fileName As String)
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(New Byte(31) {}) : w.Write(1)
            ConversionTests.WriteText(w, "G1")
            For Each v As Short In {1S, 2S, 2S, 0S, 2S, 2S, 2S}  ' StX StY StZ StO EnX EnY EnZ
                w.Write(v)
            Next
            ReadersAndLinkTests.WritePoint(w, 0, 5000, 3500) : ReadersAndLinkTests.WritePoint(w, 6000, 5000, 3500)  ' StPos, EdPos
            ReadersAndLinkTests.WritePoint(w, 1, 0, 0) : ReadersAndLinkTests.WritePoint(w, 0, 1, 0)                ' XVec, YVec
            WriteRectangularSection(w, "G1", 300, 700)
            w.Write(1S)                                 ' hoop blocks
            w.Write(0S) : WriteHoopBlockHead(w, 200, 27) ' no OrgData
            For k As Integer = 0 To 26
                w.Write(4S) : w.Write(0.0R) : w.Write(0S)
                For Each yz As Double() In {New Double() {4900, 2850}, New Double() {5100, 2850}, New Double() {5100, 3450}, New Double() {4900, 3450}}
                    ReadersAndLinkTests.WritePoint(w, 400 + 200 * k, yz(0), yz(1))
                Next
            Next
            w.Write(2S)                                 ' main bars
            WriteMainBar(w, "25", {-150, 4925, 3000}, {-150, 4925, 3425}, {6150, 4925, 3425}, {6150, 4925, 3000})
            WriteMainBar(w, "22", {-150, 4925, 2875}, {6150, 4925, 2875})
            w.Write(0S) : w.Write(0S)                   ' side bars of the stirrup block, sets 1 and 2
            w.Write(0S)                                 ' panel blocks
        End Using
    End Sub

    ''' <summary>
    ''' The machine that Revit is installed on: the rebar families come from Revit's own library, at a
    ''' drive path the add-in names (Commons.CheckRevitFamilies, MakeTekinForm), which under Linux is
    ''' taken from the current folder. The Revit stand-in's library (Libraries beside it) is laid out
    ''' there in a new folder, made the current one until disposed (then the folder before is current
    ''' again and the machine is removed).
    ''' </summary>
    Friend NotInheritable Class RevitMachine
        Implements IDisposable
        Private ReadOnly folder As String = Environment.CurrentDirectory
        Private ReadOnly machine As String = Path.Combine(Path.GetTempPath(), "RebarConversionTests_" & Guid.NewGuid().ToString("N"))

        Public Sub New()
            Dim standIn As String = Path.GetDirectoryName(GetType(Document).Assembly.Location)
            For Each f As String In Directory.GetFiles(Path.Combine(standIn, "Libraries"), "*", SearchOption.AllDirectories)
                Dim target As String = Path.Combine(machine, EncodedStringTable.DecodeText181() & 2023) & f.Substring(standIn.Length)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                File.Copy(f, target)
            Next
            Environment.CurrentDirectory = machine
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.CurrentDirectory = folder
            Directory.Delete(machine, True)
        End Sub
    End Class

    ''' <summary>Ends of the curves of one bar of a set, in mm.</summary>
    Private Shared Function Centreline(ByVal bar As Rebar, ByVal index As Integer) As Double()
        Return bar.GetCenterlineCurves(False, True, True, MultiplanarOption.IncludeOnlyPlanarCurves, index).SelectMany(AddressOf ConversionTests.Ends).ToArray()
    End Function

    ''' <summary>
    ''' Converts a job on a machine with Revit's library: the option lines given set to 1, the rebar
    ''' area (lines 37 to 42: first X, Y, storey, then last X, Y, storey), the files written by
    ''' writeFiles with the bend settings of the rebar detail files, the polygons. The conversion
    ''' ends without error, the closing log question its only message. Gives the document.
    ''' </summary>
    Private Shared Function ConvertJob(ByVal optionLines As Integer(), ByVal area As Integer(), ByVal writeFiles As Action, ByVal ParamArray polygons As Action(Of BinaryWriter)()) As Document
        Using New RevitMachine()
            Using job As New ConversionTests()
                Dim doc As Document = ConversionTests.NewDocument()
                For k As Integer = 0 To 5
                    job.optionValues(37 + k) = area(k)
                Next
                job.ReadJob(optionLines, Sub()
                                             writeFiles()
                                             File.WriteAllLines(DataIO.ReadIn(ScadDataPath.Deatil3DTiku), {"16", "29", "3", "4", "5", "80"})
                                         End Sub, polygons)

                Assert.True(ConvertSR.Convert_new())

                Assert.Empty(job.errors)
                Assert.Single(job.messages)     ' the closing log question only
                Return doc
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The Rebar elements of the document, in the order made: all hosted on the one element of
    ''' the category, of the bar types named, with these bar diameters (mm).
    ''' </summary>
    Private Shared Function HostedBars(ByVal doc As Document, ByVal category As BuiltInCategory, ByVal names As String(), ByVal diameters As Double()) As List(Of Rebar)
        Dim host As Element = Assert.Single(New FilteredElementCollector(doc).OfCategory(category).OfClass(GetType(FamilyInstance)).ToElements())
        Dim bars As List(Of Rebar) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).Cast(Of Rebar)().ToList()
        Assert.Equal(names, bars.Select(Function(b) b.Name))
        Assert.Equal(diameters, bars.Select(Function(b) Math.Round(doc.GetElement(b.GetTypeId()).Parameter(BuiltInParameter.REBAR_BAR_DIAMETER).AsDouble() * 304.8, 6)))
        Assert.All(bars, Sub(b) Assert.Equal(host.Id, b.GetHostId()))
        Return bars
    End Function
#End Region

    ''' <summary>
    ''' With the RC column (line 12), rebar (33), rebar area X1-X1, Y1-Y1, storey 1-1 (37 to 42), column
    ''' main bars (44), hoops (45) and one set per hoop block (50), the rebar pass hosts on the column
    ''' one main bar and one hoop set, each of a bar type duplicated from the project's as mark,
    ''' diameter and number 1, with the next standard size as bar diameter. The document origin is
    ''' X2/Y2, so the job's (0, 0) is (-6000, -5000).
    ''' </summary>
    <Fact>
    Public Sub ConvertNewPlacesTheMainBarsAndHoopsOfAnRCColumn()
        ' Record of grid point X1/Y1 at storey 1 (ScadTool.IndToriz): (3 x 3) x 1 + 1.
        Dim doc As Document = ConvertJob({12, 33, 44, 45, 50}, {1, 1, 1, 1, 1, 1}, Sub()
                                                                                 MemberConversionTests.WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19552Len16()), 10)
                                                                                 MemberConversionTests.WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.RcPointKey0()), DataIO.ReadIn(EncodedStringTable.RcStaKey0()))
                                                                                 WriteColumnDetailFile(DataIO.ReadIn(ScadDataPath.DetailCol))
                                                                             End Sub, MemberConversionTests.ColumnPolygon(10, 0, 0))

        Dim bars As List(Of Rebar) = HostedBars(doc, BuiltInCategory.OST_StructuralColumns, {"D22_1", "D10_1"}, {25.0, 11})
        Assert.Equal({-5820.0, -4820, 0, -5820, -4820, 3500}, Centreline(bars(0), 0))
        Assert.Equal(1, bars(0).NumberOfBarPositions)

        Assert.Equal({10.0, 100}, {bars(1).NumberOfBarPositions, Math.Round(bars(1).MaxSpacing * 304.8, 6)})
        For Each hoop As Integer In {0, 9}
            Dim z As Double = 100 + 100 * hoop
            Assert.Equal({-6205.0, -5205, z, -5795, -5205, z, -5795, -5205, z, -5795, -4795, z, -5795, -4795, z, -6205, -4795, z, -6205, -4795, z, -6205, -5205, z}, Centreline(bars(1), hoop))
        Next
    End Sub

    ''' <summary>
    ''' The RC girder between two RC columns of MemberConversionTests (lines 12, 16) with rebar (33),
    ''' the rebar area X1-X2, Y2-Y2, level 2-2 (37 to 42), girder main bars (46), stirrups (47) and
    ''' one set per stirrup block (50): the rebar pass hosts on the girder its two main bars (step 1
    ''' of ConvertGirderAt) and one stirrup set (step 3: 27 bars, spaced as the first and last
    ''' stirrups over 26 gaps), of bar types D25_1, D22_1 and D10_1 with the next standard size as
    ''' bar diameter. The document origin is X2/Y2, so the job's (0, 5000) is (-6000, 0).
    ''' </summary>
    <Fact>
    Public Sub ConvertNewPlacesTheMainBarsAndStirrupsOfAnRCGirder()
        ' Records as in MemberConversionTests.ConvertNewCreatesAnRCGirderBetweenTwoColumns.
        Dim doc As Document = ConvertJob({12, 16, 33, 46, 47, 50}, {1, 2, 2, 2, 2, 2}, Sub()
                                                                                        MemberConversionTests.WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19552Len16()), 13, 14)
                                                                                        MemberConversionTests.WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.RcPointKey0()), DataIO.ReadIn(EncodedStringTable.RcStaKey0()))
                                                                                        MemberConversionTests.WriteGirderMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt18652Len16()), 54)
                                                                                        MemberConversionTests.WriteGirderSectionFiles(DataIO.ReadIn(EncodedStringTable.RgPointKey0()), DataIO.ReadIn(EncodedStringTable.RgStaKey0()))
                                                                                        WriteGirderDetailFile(DataIO.ReadIn(ScadDataPath.DetailGir))
                                                                                    End Sub, MemberConversionTests.ColumnPolygon(13, 0, 5000), MemberConversionTests.ColumnPolygon(14, 6000, 5000), MemberConversionTests.GirderPolygon(54))

        Dim bars As List(Of Rebar) = HostedBars(doc, BuiltInCategory.OST_StructuralFraming, {"D25_1", "D22_1", "D10_1"}, {28.0, 25, 11})
        Assert.Equal({-6150.0, -75, 3000, -6150, -75, 3425, -6150, -75, 3425, 150, -75, 3425, 150, -75, 3425, 150, -75, 3000}, Centreline(bars(0), 0))
        Assert.Equal({-6150.0, -75, 2875, 150, -75, 2875}, Centreline(bars(1), 0))

        Assert.Equal({27.0, 200}, {bars(2).NumberOfBarPositions, Math.Round(bars(2).MaxSpacing * 304.8, 6)})
        For Each stirrup As Integer In {0, 26}
            Dim x As Double = -5600 + 200 * stirrup
            Assert.Equal({x, -100, 2850, x, 100, 2850, x, 100, 2850, x, 100, 3450, x, 100, 3450, x, -100, 3450, x, -100, 3450, x, -100, 2850}, Centreline(bars(2), stirrup))
        Next
    End Sub

End Class
