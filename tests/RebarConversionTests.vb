Imports System.IO
Imports System.Text
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

''' <summary>
''' The rebar pass of the conversion (MakeTekinForm, after the member pass) on the hand-made job of
''' ConversionTests: one RC column with its rebar detail record.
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
            ConversionTests.WriteText(w, "C1") : ConversionTests.WriteText(w, "") : ConversionTests.WriteText(w, "")
            w.Write(0S)                                 ' Maru: rectangular
            w.Write(1S) : w.Write(500.0R) : w.Write(500.0R)
            For Each v As Short In {40S, 40S, 40S, 40S}  ' covers
                w.Write(v)
            Next
            w.Write(1S)                                 ' hoop blocks
            w.Write(8S) : WriteSquare(w, 250, 100, False) : WriteSquare(w, 250, 1000, False)
            ConversionTests.WriteText(w, "D") : ConversionTests.WriteText(w, "10") : ConversionTests.WriteText(w, "3")
            For Each v As Short In {0S, 1S, 100S, 10S}   ' SpFlag Typ Pit HoopNum
                w.Write(v)
            Next
            For k As Integer = 1 To 10
                WriteSquare(w, 205, 100 * k)
            Next
            w.Write(1S)                                 ' main bars
            ConversionTests.WriteText(w, "D") : ConversionTests.WriteText(w, "22") : ConversionTests.WriteText(w, "3")
            w.Write(2S) : w.Write(0.0R) : w.Write(0S) : ReadersAndLinkTests.WritePoint(w, 180, 180, 0) : ReadersAndLinkTests.WritePoint(w, 180, 180, 3500)
            ReadersAndLinkTests.WritePoint(w, 0, 0, 1) : ReadersAndLinkTests.WritePoint(w, 0, 0, 0)  ' Vec, OrgData
            For Each v As Short In {0S, 0S, 0S, 0S}      ' TeiBlockNum1 TeiBlockNum2 PlateFlg1 PlateFlg2
                w.Write(v)
            Next
            w.Write(0S) : w.Write(0S)                   ' side bars of the hoop block, sets 1 and 2
            w.Write(0S)                                 ' panel blocks
        End Using
    End Sub

    ''' <summary>
    ''' The machine that Revit is installed on: the rebar families come from Revit's own library, at a
    ''' drive path the add-in names (Commons.CheckRevitFamilies, MakeTekinForm), which under Linux is
    ''' taken from the current folder. The Revit stand-in's library (Libraries beside it) is laid out
    ''' there in a new folder, made the current one.
    ''' </summary>
    Private Shared Function InstallRevitLibrary() As String
        Dim machine As String = Path.Combine(Path.GetTempPath(), "RebarConversionTests_" & Guid.NewGuid().ToString("N"))
        Dim standIn As String = Path.GetDirectoryName(GetType(Document).Assembly.Location)
        For Each f As String In Directory.GetFiles(Path.Combine(standIn, "Libraries"), "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(machine, EncodedStringTable.DecodeText181() & 2023) & f.Substring(standIn.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        Environment.CurrentDirectory = machine
        Return machine
    End Function

    ''' <summary>Ends of a curve in mm, rounded.</summary>
    Private Shared Function Ends(ByVal c As Curve) As Double()
        Return {c.GetEndPoint(0), c.GetEndPoint(1)}.SelectMany(Function(p) {p.X, p.Y, p.Z}).Select(Function(v) Math.Round(v * 304.8, 6)).ToArray()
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
        Dim folder As String = Environment.CurrentDirectory
        Dim machine As String = InstallRevitLibrary()
        Try
            Using job As New ConversionTests()
                Dim doc As Document = ConversionTests.NewDocument()
                ' Record of grid point X1/Y1 at storey 1 (ScadTool.IndToriz): (3 x 3) x 1 + 1.
                job.ReadJob({12, 33, 37, 38, 39, 40, 41, 42, 44, 45, 50}, Sub()
                                                                       MemberConversionTests.WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19552Len16()), 10)
                                                                       MemberConversionTests.WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.RcPointKey0()), DataIO.ReadIn(EncodedStringTable.RcStaKey0()))
                                                                       WriteColumnDetailFile(DataIO.ReadIn(ScadDataPath.DetailCol))
                                                                       File.WriteAllLines(DataIO.ReadIn(ScadDataPath.Deatil3DTiku), {"16", "29", "3", "4", "5", "80"})
                                                                   End Sub, MemberConversionTests.ColumnPolygon(10, 0, 0))

                Assert.True(ConvertSR.Convert_new())

                Assert.Empty(job.errors)
                Assert.Single(job.messages)     ' the closing log question only
                Dim column As FamilyInstance = Assert.Single(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList())
                Dim bars As List(Of Rebar) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).Cast(Of Rebar)().ToList()
                Assert.Equal({"D22_1", "D10_1"}, bars.Select(Function(b) b.Name))
                Assert.Equal({25.0, 11}, bars.Select(Function(b) Math.Round(doc.GetElement(b.GetTypeId()).Parameter(BuiltInParameter.REBAR_BAR_DIAMETER).AsDouble() * 304.8, 6)))
                Assert.All(bars, Sub(b) Assert.Equal(column.Id, b.GetHostId()))

                Dim main As Curve = Assert.Single(bars(0).GetCenterlineCurves(False, True, True, MultiplanarOption.IncludeOnlyPlanarCurves, 0))
                Assert.Equal({-5820.0, -4820, 0, -5820, -4820, 3500}, Ends(main))
                Assert.Equal(1, bars(0).NumberOfBarPositions)

                Assert.Equal({10.0, 100}, {bars(1).NumberOfBarPositions, Math.Round(bars(1).MaxSpacing * 304.8, 6)})
                For Each hoop As Integer In {0, 9}
                    Dim z As Double = 100 + 100 * hoop
                    Assert.Equal({-6205.0, -5205, z, -5795, -5205, z, -5795, -5205, z, -5795, -4795, z, -5795, -4795, z, -6205, -4795, z, -6205, -4795, z, -6205, -5205, z},
                                 bars(1).GetCenterlineCurves(False, True, True, MultiplanarOption.IncludeOnlyPlanarCurves, hoop).SelectMany(AddressOf Ends))
                Next
            End Using
        Finally
            Environment.CurrentDirectory = folder
            Directory.Delete(machine, True)
        End Try
    End Sub

End Class
