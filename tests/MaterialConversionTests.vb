Imports System.IO
Imports System.Text
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The materials step of the conversion (GetMaterialsForm: GetAllMaterialMap reads the job's
''' concrete and steel tables, CreateMissingMaterials makes the materials the document lacks) on the
''' hand-made job of ConversionTests.
''' </summary>
<Collection("AddinSharedState")>
Public Class MaterialConversionTests

    ''' <summary>
    ''' The concrete table ZSETU (layout in SIRCADReadHAI.ReadMateFile_Conc): the record count, then
    ''' per record the polygon record (Int32), the concrete type (2 bytes) and Fc (Single).
    ''' </summary>
    Friend Shared Sub WriteConcreteFile(ByVal fileName As String, ByVal ParamArray fcs As Single())
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(fcs.Length)
            For i As Integer = 0 To fcs.Length - 1
                w.Write(i + 1)
                w.Write(Encoding.ASCII.GetBytes("  "))
                w.Write(fcs(i))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The steel table ZSTEEL (layout in SIRCADReadHAI.ReadMateFile_Steel): the record count, then per
    ''' record the polygon record (Int32) and four 1-byte material codes (MM 1 to 4, spaces for none);
    ''' the job's part-name map (Commons.LoadPartNameMap: "code,name" lines) names the code.
    ''' </summary>
    Private Shared Sub WriteSteelFiles(ByVal fileName As String, ByVal mapFile As String, ByVal code As String, ByVal name As String)
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(1)
            w.Write(1)
            w.Write(Encoding.ASCII.GetBytes(code & "   "))
        End Using
        File.WriteAllText(mapFile, code & "," & name & vbCrLf)
    End Sub

    ''' <summary>
    ''' Fc 24 and 40 get a material named with the concrete prefix and Fc, its unit weight, compression,
    ''' Poisson's ratio and Young's modulus from Fc (unit weight band 24 up to Fc 36, 24.5 up to 48),
    ''' and the concrete class set after the structural asset of the document's first concrete is copied.
    ''' Fc 30 is not made: the document's concrete of that grade holds "30" in its name. The steel code
    ''' gives a new material (the document has no steel) named with the steel prefix and the mapped name.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesTheMissingConcreteAndSteelMaterialsOfTheJob()
        Dim savedPartNames As Dictionary(Of String, String) = Commons.PartNameMap   ' the step reloads it from the job
        Using job As New ConversionTests()
            Try
                job.ReadJob({}, Sub()
                                    WriteConcreteFile(DataIO.ReadIn(ScadDataPath.Material_Conc), 24, 30, 40, 24)
                                    WriteSteelFiles(DataIO.ReadIn(ConstantEntity.COLLECTION_MATERIAL_STEEL), BasicTool.DataPath() & EncodedStringTable.DecodeMapFileName() & BasicTool.JobExtension(BasicTool.JobName()), "A", "SN490B")
                                End Sub)
                Dim doc As Document = ConversionTests.NewDocument()
                Dim prefix As String = EncodedStringTable.DecodeConcretePrefix()
                Dim t As New Transaction(doc)
                t.Start("existing concrete")
                Material.Create(doc, prefix & "30")     ' a concrete by its name (RevitUtils.GetAllMaterial)
                t.Commit()

                Assert.True(ConvertSR.Convert_new())

                Assert.Empty(job.errors)
                Assert.Single(job.messages)     ' the closing log question only
                Dim materials As List(Of Material) = New FilteredElementCollector(doc).OfClass(GetType(Material)).Cast(Of Material)().ToList()
                Assert.Equal({prefix & "30", prefix & "24", prefix & "40", EncodedStringTable.DecodeSteelPrefix() & "SN490B"}, materials.Select(Function(m) m.Name))
                For Each m As Material In materials.Skip(1).Take(2)
                    Dim fc As Single = CSng(m.Name.Substring(prefix.Length))
                    Dim fcam As Single = If(fc <= 36, 24.0F, 24.5F)
                    Dim value As Func(Of BuiltInParameter, Double) = Function(p) m.Parameter(p).AsDouble()
                    Assert.Equal(fcam / 0.010764, value(BuiltInParameter.PHY_MATERIAL_PARAM_UNIT_WEIGHT), 6)
                    Assert.Equal(fc * 304615.384, value(BuiltInParameter.PHY_MATERIAL_PARAM_CONCRETE_COMPRESSION), 6)
                    Assert.Equal(0.2, value(BuiltInParameter.PHY_MATERIAL_PARAM_POISSON_MOD1), 6)
                    Assert.Equal(CSng(33500.0 * ((fcam - 1) / 24) * 2 * (fc / 60) * (1 / 3)), value(BuiltInParameter.PHY_MATERIAL_PARAM_YOUNG_MOD1), 6)
                    Assert.Equal({EncodedStringTable.DecodeConcreteClass(), EncodedStringTable.DecodeConcreteClass()}, {m.MaterialClass, m.MaterialCategory})
                Next
                Assert.Equal({EncodedStringTable.DecodeSteelClass(), EncodedStringTable.DecodeSteelClass()}, {materials(3).MaterialClass, materials(3).MaterialCategory})
            Finally
                Commons.PartNameMap = savedPartNames
            End Try
        End Using
    End Sub

End Class
