' Host program for the stand-in of Autodesk Revit's API (not Revit): it does Revit's part for an add-in.
' Usage: RevitHost <add-in assembly> [button name, button text or command class] [document file]
' Loads the add-in, calls its IExternalApplication.OnStartup and prints the ribbon it built. With a button it
' opens the document file (or starts a new project), runs that button's command, prints the result and what
' the document holds, and saves the document back to the file when one was given.

Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Module RevitHost

    Function Main(args As String()) As Integer
        ' Revit is a native program: it runs an add-in where there is no managed entry assembly. So does this host,
        ' in a second application domain, so that the add-in's My.Application.Info is the add-in itself.
        Dim domain = AppDomain.CreateDomain("Revit")
        domain.SetData("args", args)
        domain.DoCallBack(AddressOf RunInDomain)
        Return CInt(domain.GetData("result"))
    End Function

    Private Sub RunInDomain()
        AppDomain.CurrentDomain.SetData("result", Run(DirectCast(AppDomain.CurrentDomain.GetData("args"), String())))
    End Sub

    Private Function Run(args As String()) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: RevitHost <add-in assembly> [button name, text or command class] [document file]")
            Return 2
        End If
        Dim addin = Assembly.LoadFrom(IO.Path.GetFullPath(args(0)))
        Dim types As Type()
        Try
            types = addin.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        Dim appType = types.FirstOrDefault(Function(t) GetType(IExternalApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
        If appType Is Nothing Then Console.WriteLine("no IExternalApplication in " & args(0)) : Return 3

        Dim uic As New UIControlledApplication()
        Dim extApp = DirectCast(Activator.CreateInstance(appType), IExternalApplication)
        Console.WriteLine(appType.FullName & ".OnStartup: " & extApp.OnStartup(uic).ToString())
        Dim buttons As New List(Of PushButton)
        For Each panel In uic.GetRibbonPanels()
            Console.WriteLine("Panel '" & panel.Name & "'")
            For Each item In panel.GetItems()
                Dim pulldown = TryCast(item, PulldownButton)
                If pulldown IsNot Nothing Then Console.WriteLine("  " & item.GetType().Name & " '" & item.ItemText & "'")
                For Each b In If(pulldown?.GetItems(), New List(Of PushButton) From {TryCast(item, PushButton)}).Where(Function(x) x IsNot Nothing)
                    Dim t = CommandType(b)
                    Console.WriteLine("    PushButton '" & b.ItemText & "' -> " & b.ClassName & If(t IsNot Nothing, " (IExternalCommand)", " (does not resolve to an IExternalCommand)"))
                    buttons.Add(b)
                Next
            Next
        Next
        If args.Length < 2 Then Return 0

        Dim key = args(1)
        Dim btn = buttons.FirstOrDefault(Function(b) b.Name = key OrElse b.ItemText = key OrElse b.ClassName = key OrElse b.ClassName.EndsWith("." & key))
        Dim cmdType = If(btn IsNot Nothing, CommandType(btn), types.FirstOrDefault(Function(t) (t.FullName = key OrElse t.Name = key) AndAlso GetType(IExternalCommand).IsAssignableFrom(t)))
        If cmdType Is Nothing Then Console.WriteLine("no command for '" & key & "'") : Return 3

        Dim app As New Application()
        Dim docFile = If(args.Length > 2, IO.Path.GetFullPath(args(2)), Nothing)
        Dim doc = If(docFile IsNot Nothing AndAlso IO.File.Exists(docFile), app.OpenDocumentFile(docFile), app.NewProjectDocument(Nothing))
        Dim uiapp As New UIApplication(app) With {.ActiveUIDocument = New UIDocument(doc)}
        Dim message As String = ""
        Dim cmd = DirectCast(Activator.CreateInstance(cmdType), IExternalCommand)
        Dim result As Result
        Try
            result = cmd.Execute(New ExternalCommandData(uiapp), message, New ElementSet())
            Console.WriteLine(cmdType.FullName & ".Execute: " & result.ToString() & If(String.IsNullOrEmpty(message), "", ", message: " & message))
        Catch ex As Exception
            ' As Revit does with a command that throws: the exception is reported and the command fails.
            result = Result.Failed
            Console.WriteLine(cmdType.FullName & ".Execute threw " & ex.ToString())
        End Try
        PrintDocument(doc)
        If docFile IsNot Nothing Then doc.SaveAs(docFile) : Console.WriteLine("saved " & docFile)
        extApp.OnShutdown(uic)
        Return If(result = Result.Succeeded, 0, 1)
    End Function

    ' The command class a button names, loaded from the button's assembly, if it implements IExternalCommand.
    Private Function CommandType(b As PushButton) As Type
        Dim t = Assembly.LoadFrom(b.AssemblyName).GetType(b.ClassName)
        Return If(t IsNot Nothing AndAlso GetType(IExternalCommand).IsAssignableFrom(t), t, Nothing)
    End Function

    ' Elements by category (or class): id, name, position and parameters.
    Private Sub PrintDocument(doc As Document)
        Console.WriteLine("Document:")
        For Each g In New FilteredElementCollector(doc).GroupBy(Function(e) If(e.Category?.Name, "(" & e.GetType().Name & ")")).OrderBy(Function(x) x.Key)
            Console.WriteLine("  " & g.Key)
            For Each e In g
                Dim pos = ""
                If TypeOf e.Location Is LocationPoint Then pos = " at " & DirectCast(e.Location, LocationPoint).Point.ToString()
                If TypeOf e.Location Is LocationCurve Then
                    Dim c = DirectCast(e.Location, LocationCurve).Curve
                    pos = " from " & c.GetEndPoint(0).ToString() & " to " & c.GetEndPoint(1).ToString()
                End If
                If TypeOf e Is Level Then pos = " elevation " & DirectCast(e, Level).Elevation
                Dim pars = e.Parameters.Cast(Of Parameter)().Select(Function(p) p.Definition.Name & "=" & p.AsValueString())
                Console.WriteLine("    " & e.Id.ToString() & " " & e.GetType().Name & " '" & e.Name & "'" & pos & If(pars.Any(), "  [" & String.Join(", ", pars) & "]", ""))
            Next
        Next
    End Sub

End Module
