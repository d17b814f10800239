Imports System.IO
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

''' <summary>
''' The footing and pile rebar of the rebar pass (MakeTekinForm after the second member pass) on the
''' footing and pile job of FoundationConversionTests, with one footing and one pile detail record.
''' </summary>
<Collection("AddinSharedState")>
Public Class FoundationRebarTests

    ''' <summary>
    ''' A footing or pile detail file (layout in SIRCADReadHAI.ReadKisoKuiDetails): 32 header bytes,
    ''' the count (1), then mark F1 at grid point X2/Y2, storey 1 (Hx, Hy, Hz) with one bar of the
    ''' given size made of one block: its points and radius.
    ''' </summary>
    Private Shared Sub WriteDetailFile(ByVal fileName As String, ByVal size As String, ByVal radius As Single, ByVal ParamArray points As Double()())
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(New Byte(31) {})
            w.Write(1)
            ConversionTests.WriteText(w, "F1")
            For Each v As Short In {2S, 2S, 1S}     ' Hx Hy Hz
                w.Write(v)
            Next
            ReadersAndLinkTests.WritePoint(w, 0, 0, 0) : ReadersAndLinkTests.WritePoint(w, 0, 0, 0)     ' StPos, EdPos
            ConversionTests.WriteText(w, "") : ConversionTests.WriteText(w, "") : ConversionTests.WriteText(w, "")  ' STA1 to STA3
            w.Write(0S) : w.Write(1)                ' Typ, TekNum
            w.Write(1S) : ConversionTests.WriteText(w, size) : w.Write(1S)     ' ID, Tkei, BlockN
            w.Write(0S) : w.Write(0S) : w.Write(CShort(points.Length))         ' Bui, KEIJYO, PosN
            For Each p As Double() In points
                ReadersAndLinkTests.WritePoint(w, p(0), p(1), p(2))
            Next
            w.Write(radius) : w.Write(0.0F)         ' R, Deg
        End Using
    End Sub

    ''' <summary>
    ''' With the footing and pile options (9, 10), rebar (33), rebar area X2-X2, Y2-Y2, storey 1-1
    ''' (37 to 42) and the footing and pile rebar lines (56, 57), the pass hosts a straight
    ''' D13 on the footing and a round D10 hoop on the pile, each of a bar type duplicated from
    ''' the project's, with the next standard size as diameter. The hoop is made from the
    ''' project's rebar shape (Revit's library shape the add-in names, here with the three shape
    ''' parameters it sets): radius and diameter to the outside of the bar, (400 + 11 / 2) x 2 = 811.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewPlacesTheBarsOfAFootingAndItsPile()
        Using New RebarConversionTests.RevitMachine()
            Using job As New ConversionTests()
                Dim doc As Document = ConversionTests.NewDocument()
                ' The project holds the shape the round pile bars take, loaded from its family in the
                ' library (as a template brings it), with its shape and the shape parameters the add-in
                ' sets added (names as the add-in reads them, lengths 500, 1000, 100).
                Dim shapeFile As String = EncodedStringTable.DecodeText181() & 2023 & EncodedStringTable.DecodeText195() & EncodedStringTable.DecodeText186() & EncodedStringTable.DecodeText159()
                File.AppendAllText(shapeFile, String.Join(vbTab, {"TYPE", EncodedStringTable.DecodeText186(), EncodedStringTable.DecodeText189() & ":Length=500",
                                                                  EncodedStringTable.DecodeText190() & ":Length=1000", EncodedStringTable.Ц() & ":Length=100"}) & vbLf)
                Dim t As New Transaction(doc)
                t.Start("Template")
                Assert.True(doc.LoadFamily(shapeFile))
                t.Commit()
                For Each v As Integer() In {({37, 2}), ({38, 2}), ({39, 1}), ({40, 2}), ({41, 2}), ({42, 1})}
                    job.optionValues(v(0)) = v(1)
                Next
                FoundationConversionTests.ReadJob(job, {9, 10, 33, 56, 57}, True,
                                                  Sub()
                                                      ' Job (5100 to 6900, 5000, -1400): across the footing; the hoop's centre 500 into the pile.
                                                      WriteDetailFile(DataIO.ReadIn(ScadDataPath.DetailKis), "D13", 0, {5100, 5000, -1400}, {6900, 5000, -1400})
                                                      WriteDetailFile(DataIO.ReadIn(ScadDataPath.DetailKui), "D10", 400, {6000, 5000, -2000})
                                                      File.WriteAllLines(DataIO.ReadIn(ScadDataPath.Deatil3DTiku), {"16", "29", "3", "4", "5", "80"})
                                                  End Sub)

                Assert.True(ConvertSR.Convert_new())

                Assert.Empty(job.errors)
                Assert.Single(job.messages)     ' the closing log question only
                Dim placed As List(Of FamilyInstance) = FoundationConversionTests.Foundations(doc)     ' pile, footing
                Dim bars As List(Of Rebar) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).Cast(Of Rebar)().ToList()
                Assert.Equal({"13_1", "10_1"}, bars.Select(Function(b) b.Name))
                Assert.Equal({14.0, 11}, bars.Select(Function(b) Math.Round(doc.GetElement(b.GetTypeId()).Parameter(BuiltInParameter.REBAR_BAR_DIAMETER).AsDouble() * 304.8, 6)))
                Assert.Equal({placed(1).Id, placed(0).Id}, bars.Select(Function(b) b.GetHostId()))

                ' The document origin is X2/Y2, the job's (6000, 5000).
                Dim bar As Curve = Assert.Single(bars(0).GetCenterlineCurves(False, True, True, MultiplanarOption.IncludeOnlyPlanarCurves, 0))
                Assert.Equal({-900.0, 0, -1400, 900, 0, -1400}, ConversionTests.Ends(bar))
                Assert.Equal(1, bars(0).NumberOfBarPositions)

                Assert.Equal({405.5, 811}, {EncodedStringTable.DecodeText189(), EncodedStringTable.DecodeText190()}.Select(Function(p) Math.Round(bars(1).LookupParameter(p).AsDouble() * 304.8, 6)))
            End Using
        End Using
    End Sub

End Class
