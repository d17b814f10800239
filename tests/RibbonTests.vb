Imports Autodesk.Revit.UI

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The ribbon job: what OnStartup builds through the Revit stand-in, and the paths the buttons' commands use.</summary>
Public Class RibbonTests

    <Fact>
    Public Sub OnStartupBuildsButtonsThatStartTheCommands()
        Dim application As New UIControlledApplication()
        Assert.Equal(Result.Succeeded, New ALVINEX.TALTANOR_Revit().OnStartup(application))
        ' Single fails unless OnStartup added exactly one panel holding exactly one split button.
        Dim split As SplitButton = application.GetRibbonPanels().Single().GetItems().OfType(Of SplitButton)().Single()
        Dim classes As List(Of String) = split.GetItems().Select(Function(b) b.ClassName).ToList()
        ' The comparison is ordered, so the split button must list its commands in this order.
        Assert.Equal({"ALVINEX.TALTANOR", "ALVINEX.TableInfo", "ALVINEX.VersionInfo", "ALVINEX.Guide"}, classes)
        For Each name As String In classes
            ' An unknown class name gives Nothing from GetType, and IsAssignableFrom(Nothing) is
            ' False, so the failure message names the missing class.
            Assert.True(GetType(IExternalCommand).IsAssignableFrom(GetType(ALVINEX.TALTANOR).Assembly.GetType(name)), name)
        Next
    End Sub

    <Fact>
    Public Sub GetExePathFindsTheHelpersBesideTheAddin()
        ' GetExePath fills the shared fields VBLnkpath and newSCNPexepath from the add-in's
        ' location, so it must run before they are read.
        ALVINEX.DoSIRCAD.GetExePath(GetType(ALVINEX.TALTANOR).Assembly.Location)
        Assert.True(IO.File.Exists(ALVINEX.DoSIRCAD.VBLnkpath), ALVINEX.DoSIRCAD.VBLnkpath)
        Assert.True(IO.File.Exists(ALVINEX.DoSIRCAD.newSCNPexepath), ALVINEX.DoSIRCAD.newSCNPexepath)
    End Sub

End Class
