' Finds or creates the Revit rebar bar types and hook types a conversion needs, builds rebars from
' curves or shapes, loads a three-field text table with a built-in fallback, runs the conversion
' once when the form first activates, and places nut family instances between two points. A bar or
' hook type is first searched for by name and parameter values. When none fits, one is duplicated
' under a name ending in the next free suffix number. The form's Tag coordinates the run: Load
' sets a marker, Activated consumes it and runs ConvertRebar, and FormClosing refuses to close
' while Tag is not empty. Nut placement goes from PlaceNutsBetweenPoints through
' GetSizeTableValues and FindOrLoadFamilySymbol to PlaceNutInstance.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Math
Imports App.Resources

Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the active UI document from RevitData.RevitCommandData. It scans every RebarBarType
    ''' whose name contains rebarclass followed by the integer diameter with spaces removed, and
    ''' returns the first one whose bar diameter and bend diameters fit. If none fits, it duplicates
    ''' a template type, names it with the next suffix number, and writes the diameter, bend
    ''' diameters and material into it. Returns Nothing only when the document has no bar type at
    ''' all.
    ''' </summary>
    Private Function FindOrCreateBarType(ByVal pDoc As Autodesk.Revit.DB.Document, ByVal pid As Double, _
                                            ByVal rebarclass As String, ByVal iFrameStyle As Integer, ByVal Rebarmate As String, Optional ByVal OPAlwselect As Integer = 0) As Autodesk.Revit.DB.Structure.RebarBarType
        'Revit9
        Dim ret As Autodesk.Revit.DB.Structure.RebarBarType = Nothing
        Dim retB As Autodesk.Revit.DB.Structure.RebarBarType = Nothing
        Dim zanonum As Double = 0
        Dim zanoname As String = ""
        Dim zanopham As Double = 1000

        Dim app As UIApplication = RevitData.RevitCommandData.Application
        Dim rbIt As FilteredElementIterator
        rbIt = New FilteredElementCollector(app.ActiveUIDocument.Document).OfClass(GetType(RebarBarType)).GetElementIterator

        Dim zanobar As Autodesk.Revit.DB.Structure.RebarBarType = Nothing
        Dim MaxZanoNo As Integer = 0
        ' diam keeps the requested diameter for names and bend maths, while pid is replaced by the
        ' standard size; for example, diam 19 with pid becoming 22 means a bar of diameter 22
        ' whose bend uses 19.
        Dim diam As Double = pid
        pid = NextStandardSize(pid)
        Dim Material As String = Rebarmate
        ' Picks the first rebar_Materials entry whose upper-cased name contains Rebarmate, so
        ' Rebarmate must already be upper case to match. A result of -1 leaves the material
        ' parameter untouched.
        Dim matIdx As Integer = -1
        For i As Integer = 0 To UBound(RevitUtils.rebar_Materials)
            If InStr(StrConv(RevitUtils.rebar_Materials(i).MaterialName, vbUpperCase), Material) > 0 Then
                matIdx = i
                Exit For
            End If
        Next
        While rbIt.MoveNext
            Dim rb As Autodesk.Revit.DB.Element = rbIt.Current
            If TypeOf rb Is Autodesk.Revit.DB.Structure.RebarBarType Then
                If InStr(rb.Name, rebarclass + MyboxLib.NoSpc(Int(diam))) > 0 Then
                    retB = rb
                    ' The number after the suffix marker is read with Val, which stops at the
                    ' first non-numeric character. Names without the marker count as 0.
                    Dim zpos As Integer = InStr(rb.Name, EncodedStringTable.DecodeText178())
                    Dim zanpnum As Integer = 0
                    If zpos > 0 Then
                        zanpnum = Val(Mid(rb.Name, zpos + 1))
                        ' MaxZanoNo only covers types enumerated before the loop exits on a full
                        ' match. When nothing matches, every name-matched type has been seen, so
                        ' the next suffix is unique among them.
                        If MaxZanoNo < zanpnum Then
                            MaxZanoNo = zanpnum
                        End If
                    End If

                    ' The bend target is diam times the depth factor, minus the growth from diam
                    ' to pid. With diam 19, pid 22 and a factor of 3, that is 57 - 3 = 54 mm,
                    ' converted with ConvertTool.mm2inch.
                    Dim zanopman As Double = SelectMageDepth(diam, iFrameStyle)

                    Dim allok As Boolean = True
                    Dim paraeleme As Autodesk.Revit.DB.Parameter
                    paraeleme = retB.Parameter(BuiltInParameter.REBAR_BAR_DIAMETER)
                    If Not paraeleme Is Nothing Then
                        ' The diameter must equal the standard size pid within 0.00001 after
                        ' conversion. This check cannot be waived by OPAlwselect.
                        If Abs(paraeleme.AsDouble - ConvertTool.mm2inch(pid)) < 0.00001 Then
                        Else
                            allok = False
                        End If
                    End If
                    paraeleme = retB.Parameter(BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER)
                    If Not paraeleme Is Nothing Then
                        ' Style 0 checks only the standard bend diameter, and a style above 0
                        ' checks the hook and stirrup bend diameters instead. A negative style
                        ' checks no bend at all.
                        If iFrameStyle = 0 Then
                            If Abs(paraeleme.AsDouble - ConvertTool.mm2inch((diam * zanopman) - (pid - diam))) < 0.00001 Then

                            Else
                                ' A nonzero OPAlwselect tolerates a bend mismatch, so a type with
                                ' the right diameter is accepted whatever its bends.
                                If OPAlwselect = 0 Then
                                    allok = False
                                End If
                            End If
                        End If
                    End If
                    paraeleme = retB.Parameter(BuiltInParameter.REBAR_STANDARD_HOOK_BEND_DIAMETER)
                    If Not paraeleme Is Nothing Then
                        If iFrameStyle > 0 Then
                            If Abs(paraeleme.AsDouble - ConvertTool.mm2inch((diam * zanopman) - (pid - diam))) < 0.00001 Then
                            Else
                                If OPAlwselect = 0 Then
                                    allok = False
                                End If
                            End If
                        End If
                    End If
                    paraeleme = retB.Parameter(BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER)
                    If Not paraeleme Is Nothing Then
                        If iFrameStyle > 0 Then
                            If Abs(paraeleme.AsDouble - ConvertTool.mm2inch((diam * zanopman) - (pid - diam))) < 0.00001 Then
                            Else
                                If OPAlwselect = 0 Then
                                    allok = False
                                End If
                            End If
                        End If
                    End If


                    ' The material is written to every name-matched candidate before allok is
                    ' judged, so candidates that are then rejected are changed as well.
                    paraeleme = retB.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
                    If Not paraeleme Is Nothing Then
                        If matIdx >= 0 Then
                            Dim map As MaterialMap = RevitUtils.m_other(matIdx)
                            Dim id As ElementId = map.Material.Id
                            Dim label As String = map.MaterialName
                            paraeleme.Set(id)
                        End If
                    End If

                    ' The first fully matching type in collector order wins, and the scan stops
                    ' there.
                    If allok Then
                        zanobar = retB
                        Exit While
                    End If
                End If
            End If
        End While

        If zanobar Is Nothing Then
            ' When numbered variants exist, retB still holds the last name-matched type seen, and
            ' it becomes the template for the next number.
            If MaxZanoNo > 0 Then
            Else
                ' With no numbered variant, a looser search takes the first type whose name
                ' contains just the diameter digits.
                rbIt = New FilteredElementCollector(app.ActiveUIDocument.Document).OfClass(GetType(RebarBarType)).GetElementIterator
                While rbIt.MoveNext
                    Dim rb As Autodesk.Revit.DB.Element = rbIt.Current
                    If TypeOf rb Is Autodesk.Revit.DB.Structure.RebarBarType AndAlso (InStr(rb.Name, MyboxLib.NoSpc(Int(diam))) > 0) Then
                        retB = rb
                        Exit While
                    End If
                End While
                If retB Is Nothing Then


                    ' As a last resort, the first bar type of any name serves as the template.
                    rbIt = New FilteredElementCollector(app.ActiveUIDocument.Document).OfClass(GetType(RebarBarType)).GetElementIterator
                    While rbIt.MoveNext
                        Dim rb As Autodesk.Revit.DB.Element = rbIt.Current
                        If TypeOf rb Is Autodesk.Revit.DB.Structure.RebarBarType Then
                            retB = rb
                            Exit While
                        End If
                    End While
                End If
            End If

            If retB Is Nothing Then Return Nothing


            ' The new name is rebarclass + diameter + marker + next number. With MaxZanoNo 2 the
            ' suffix is 3, and with no numbered variant it is 1. Here the diameter text comes from
            ' diam.ToString, not Int(diam).
            zanobar = DirectCast(retB.Duplicate(rebarclass + MyboxLib.NoSpc(diam.ToString) + EncodedStringTable.DecodeText178() + MyboxLib.NoSpc((MaxZanoNo + 1))), Autodesk.Revit.DB.Structure.RebarBarType)

            Dim zanopman As Double
            zanopman = SelectMageDepth(diam, iFrameStyle)
            ' The body does not use the enumerated parameter. It sets the same built-in parameters
            ' on every pass, so the outcome equals a single pass, repeated once per parameter of
            ' the type.
            For Each para As Parameter In zanobar.Parameters
                Dim zzz0 As String = para.Definition.Name
                para = zanobar.Parameter(BuiltInParameter.REBAR_BAR_DIAMETER)
                If Not para Is Nothing Then
                    para.Set(ConvertTool.mm2inch(pid))
                End If

                para = zanobar.Parameter(BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER)
                If Not para Is Nothing Then
                    If iFrameStyle = 0 Then
                        Dim y2v1 As Double = 0
                        y2v1 = ConvertTool.mm2inch((diam * zanopman) - (pid - diam))
                        para.Set(y2v1)
                    End If
                End If
                para = zanobar.Parameter(BuiltInParameter.REBAR_STANDARD_HOOK_BEND_DIAMETER)
                If Not para Is Nothing Then
                    If iFrameStyle > 0 Then
                        Dim y2v1 As Double = 0
                        y2v1 = ConvertTool.mm2inch((diam * zanopman) - (pid - diam))
                        para.Set(y2v1)
                    End If
                End If
                para = zanobar.Parameter(BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER)
                If Not para Is Nothing Then
                    If iFrameStyle > 0 Then
                        Dim y2v1 As Double = 0
                        y2v1 = ConvertTool.mm2inch((diam * zanopman) - (pid - diam))
                        para.Set(y2v1)
                    End If
                End If

                para = zanobar.Parameter(BuiltInParameter.MATERIAL_ID_PARAM)
                If Not para Is Nothing Then
                    If matIdx >= 0 Then
                        Dim map As MaterialMap = RevitUtils.m_other(matIdx)
                        Dim id As ElementId = map.Material.Id
                        Dim label As String = map.MaterialName
                        para.Set(id)
                    End If
                End If
            Next

        End If
        ret = zanobar
        If zanobar Is Nothing Then
            ' Logs the class and standard size when no bar type could be found or made.
            Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText160() & rebarclass & pid.ToString)
        Else
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Scans hook types whose name contains hooknm and returns the first one whose hook style
    ''' equals iFrameStyle and, when hookbendmm is nonzero, whose line length factor equals
    ''' hookbendmm. Otherwise it duplicates the first hook type in the document and sets its angle,
    ''' factor and style. Returns Nothing if the document has no hook type.
    ''' </summary>
    Private Function FindOrCreateHookType(ByVal pDoc As Autodesk.Revit.DB.Document, ByVal hooknm As String, ByVal hookradi As Double, ByVal hookbendmm As Double, ByVal iFrameStyle As Integer) As Autodesk.Revit.DB.Structure.RebarHookType
        'Revit9
        Dim ret As Autodesk.Revit.DB.Structure.RebarHookType = Nothing
        Dim retB As Autodesk.Revit.DB.Structure.RebarHookType = Nothing

        Dim app As UIApplication = RevitData.RevitCommandData.Application
        Dim rbIt As FilteredElementIterator
        rbIt = New FilteredElementCollector(app.ActiveUIDocument.Document).OfClass(GetType(RebarHookType)).GetElementIterator

        Dim zanobar As Autodesk.Revit.DB.Structure.RebarHookType = Nothing
        Dim MaxZanoNo As Integer = 0
        While rbIt.MoveNext
            Dim rb As Element = rbIt.Current
            If TypeOf rb Is Autodesk.Revit.DB.Structure.RebarHookType Then
                If InStr(rb.Name, hooknm) > 0 Then
                    Dim allok As Boolean = True
                    retB = rb
                    Dim zpos As Integer = InStr(rb.Name, EncodedStringTable.DecodeText178())
                    Dim zanpnum As Integer = 0
                    If zpos > 0 Then
                        zanpnum = Val(Mid(rb.Name, zpos + 1))
                        If MaxZanoNo < zanpnum Then
                            MaxZanoNo = zanpnum
                        End If
                    End If
                    Dim paraeleme As Parameter = Nothing
                    ' A hookbendmm of 0 (within 0.00001) accepts any line length factor. The
                    ' parameter value is read without a null check.
                    paraeleme = retB.Parameter(BuiltInParameter.REBAR_HOOK_LINE_LEN_FACTOR)
                    If Abs(hookbendmm) > 0.00001 Then
                        If Abs(paraeleme.AsDouble - hookbendmm) < 0.00001 Then

                        Else
                            allok = False
                        End If
                    End If


                    ' The stored hook style integer must equal iFrameStyle exactly.
                    paraeleme = retB.Parameter(BuiltInParameter.REBAR_HOOK_STYLE)
                    If paraeleme.AsInteger = iFrameStyle Then
                    Else
                        allok = False
                    End If

                    If allok Then
                        zanobar = retB
                        Exit While
                    End If

                End If
            End If
        End While

        If zanobar Is Nothing Then
            ' The template is the first hook type in the document regardless of its name. Its
            ' angle is then overwritten, so the template choice does not decide the geometry.
            rbIt = New FilteredElementCollector(app.ActiveUIDocument.Document).OfClass(GetType(RebarHookType)).GetElementIterator
            While rbIt.MoveNext
                Dim rb As Element = rbIt.Current
                If TypeOf rb Is Autodesk.Revit.DB.Structure.RebarHookType Then

                    retB = rb

                    ' The name uses the same suffix marker and next number as bar types, preceded
                    ' by a fixed prefix and hooknm.
                    zanobar = retB.Duplicate(EncodedStringTable.DecodeText179() + hooknm + EncodedStringTable.DecodeText178() + MyboxLib.NoSpc((MaxZanoNo + 1)))

                    ' hooknm is passed to Ang2Rad as the hook angle, so it must be text that this
                    ' conversion can read as an angle.
                    Dim HA0v1 As Double = ConvertTool.Ang2Rad(hooknm)
                    Dim paraeleme As Parameter = Nothing

                    paraeleme = zanobar.Parameter(BuiltInParameter.REBAR_HOOK_ANGLE)
                    If Not paraeleme Is Nothing Then
                        paraeleme.Set(HA0v1)
                    End If

                    paraeleme = Nothing
                    paraeleme = zanobar.Parameter(BuiltInParameter.REBAR_HOOK_LINE_LEN_FACTOR)
                    If Not paraeleme Is Nothing Then
                        If Abs(hookbendmm) > 0.00001 Then
                            ' The factor is capped at 99 by magnitude. For example, 120 becomes
                            ' 99, and -150 also becomes +99.
                            If Abs(hookbendmm) > 99 Then hookbendmm = 99
                            paraeleme.Set(hookbendmm)
                        End If
                    End If
                    paraeleme = zanobar.Parameter(BuiltInParameter.REBAR_HOOK_STYLE)
                    If Not paraeleme Is Nothing Then
                        paraeleme.Set(iFrameStyle)
                    End If
                    Exit While
                End If
            End While
        End If

        ret = zanobar
        Return ret

    End Function

    ''' <summary>
    ''' Creates a rebar on the active document through Rebar.CreateFromCurves with the given style,
    ''' bar type, end hooks, host and hook orientations.
    ''' </summary>
    Private Function CreateRebarFromCurves(ByVal RebarBarType As Autodesk.Revit.DB.Structure.RebarBarType, _
                                     ByVal Element As Autodesk.Revit.DB.Element, ByVal Hook0 As Autodesk.Revit.DB.Structure.RebarHookType, ByVal Hook1 As Autodesk.Revit.DB.Structure.RebarHookType, _
                                     ByVal origin As XYZ, ByVal pointlist As IList(Of Autodesk.Revit.DB.Curve), ByVal hookenzan0 As Autodesk.Revit.DB.Structure.RebarHookOrientation, ByVal hookenzan1 As Autodesk.Revit.DB.Structure.RebarHookOrientation, _
                                     ByVal rsStyle As Autodesk.Revit.DB.Structure.RebarStyle) As Autodesk.Revit.DB.Structure.Rebar
        Dim ret As Autodesk.Revit.DB.Structure.Rebar = Nothing
        'Revit9
        Dim zanoRebar As Autodesk.Revit.DB.Structure.Rebar

        Dim app As UIApplication = RevitData.RevitCommandData.Application
        Dim pDoc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        ' origin fills the normal-vector argument of CreateFromCurves. The final False, True
        ' arguments ask Revit not to reuse an existing shape and to create a new one if needed.
        zanoRebar = Autodesk.Revit.DB.Structure.Rebar.CreateFromCurves(pDoc, rsStyle, RebarBarType, Hook0, Hook1, Element, origin, pointlist, hookenzan0, hookenzan1, False, True)
        ret = zanoRebar
        Return ret

    End Function

    ''' <summary>
    ''' Creates a rebar through Rebar.CreateFromRebarShape with the given shape, bar type and host,
    ''' placed at origin with vec and vec2 as its x and y directions.
    ''' </summary>
    Private Function CreateRebarFromShape(ByVal RebarBarType As Autodesk.Revit.DB.Structure.RebarBarType, _
                                     ByVal Element As Autodesk.Revit.DB.Element, ByVal origin As XYZ, _
                                     ByVal rebarshape As Autodesk.Revit.DB.Structure.RebarShape, _
                                     ByVal vec As XYZ, ByVal vec2 As XYZ) As Autodesk.Revit.DB.Structure.Rebar
        Dim ret As Autodesk.Revit.DB.Structure.Rebar = Nothing
        'Revit9
        Dim rsStyle As Autodesk.Revit.DB.Structure.RebarStyle = Autodesk.Revit.DB.Structure.RebarStyle.StirrupTie
        Dim zanoRebar As Autodesk.Revit.DB.Structure.Rebar

        Dim app As UIApplication = RevitData.RevitCommandData.Application
        Dim pDoc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        zanoRebar = Autodesk.Revit.DB.Structure.Rebar.CreateFromRebarShape(pDoc, rebarshape, RebarBarType, Element, origin, vec, vec2)

        ret = zanoRebar

        Return ret

    End Function

    ''' <summary>
    ''' Fills tekin and tekga from a table file under the parent of the application folder. Returns
    ''' True only when at least one record was read, with both arrays trimmed to the last index in
    ''' zanono. Otherwise it returns False and loads an 11-entry built-in table at indices 0 to 10.
    ''' </summary>
    Private Function LoadMaterialTable(ByRef zanono As Integer, ByRef tekin() As String, ByRef tekga() As Double) As Boolean

        Dim ret As Boolean = False
        Dim zanoDIR As String = ""
        Dim zanofnm As String = ""
        Dim zanofff As Integer = 0

        ' There is room for 101 records at indices 0 to 100 at first. A longer file grows the arrays.
        ReDim tekin(100)
        ReDim tekga(100)
        ' -1 means no record has been read yet. ReadTableRecords increments it before storing, so
        ' the first record lands at index 0.
        zanono = -1

        ' A separator is appended when missing so that the parent folder, the subfolder and the
        ' file name join into a valid path.
        zanoDIR = My.Application.Info.DirectoryPath
        If Strings.Right(zanoDIR, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            zanoDIR = zanoDIR & EncodedStringTable.DecodeAt1072Len2()
        End If
        zanoDIR = My.Computer.FileSystem.GetParentPath(zanoDIR)
        If Strings.Right(zanoDIR, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            zanoDIR = zanoDIR & EncodedStringTable.DecodeAt1072Len2()
        End If

        zanoDIR = zanoDIR & EncodedStringTable.DecodeText164()
        zanofnm = zanoDIR & EncodedStringTable.DecodeText165()
        If Not My.Computer.FileSystem.FileExists(zanofnm) Then
            ' ファイルなぁい
            MsgBox(EncodedStringTable.DecodeText166() & zanofnm, MsgBoxStyle.OkOnly, Nothing)
            zanono = -1
        Else
            Dim errorokada As Boolean = False
            zanofff = FreeFile()
            ' Resume Next applies only to the FileOpen call, so an open failure sets errorokada
            ' instead of throwing. Error handling is restored immediately afterwards.
            On Error Resume Next
            Err.Clear()
            FileOpen(zanofff, zanofnm, OpenMode.Input)

            If Err.Number <> 0 Then
                errorokada = True
            End If
            On Error GoTo 0

            If Not errorokada Then
                ' Exceptions raised while reading are not caught here. ReadTableRecords only
                ' guarantees that the file is closed.
                ReadTableRecords(zanofff, zanono, tekin, tekga)
            End If
        End If


        ' This branch is taken for a missing file, an open failure, and also a file holding only
        ' its header line.
        If zanono = -1 Then
            zanono = 10
            ReDim tekin(zanono)
            ReDim tekga(zanono)
            tekin(0) = EncodedStringTable.DecodeText042()
            tekga(0) = EncodedStringTable.DecodeText167()
            tekin(1) = EncodedStringTable.DecodeText043()
            tekga(1) = EncodedStringTable.DecodeText168()
            tekin(2) = EncodedStringTable.DecodeText044()
            tekga(2) = EncodedStringTable.DecodeText169()
            tekin(3) = EncodedStringTable.DecodeText045()
            tekga(3) = EncodedStringTable.DecodeText170()
            tekin(4) = EncodedStringTable.DecodeText046()
            tekga(4) = EncodedStringTable.DecodeText171()
            tekin(5) = EncodedStringTable.DecodeText047()
            tekga(5) = EncodedStringTable.DecodeText172()

            tekin(6) = EncodedStringTable.DecodeText048()
            tekga(6) = EncodedStringTable.DecodeText173()

            tekin(7) = EncodedStringTable.DecodeText049()
            tekga(7) = EncodedStringTable.DecodeText174()

            tekin(8) = EncodedStringTable.DecodeText050()
            tekga(8) = EncodedStringTable.DecodeText175()
            tekin(9) = EncodedStringTable.DecodeText051()
            tekga(9) = EncodedStringTable.DecodeText176()

            tekin(10) = EncodedStringTable.DecodeText052()
            tekga(10) = EncodedStringTable.DecodeText177()

        Else
            ' Trims the extra capacity left by the growth steps, so UBound equals the record count
            ' minus one.
            ReDim Preserve tekin(zanono)
            ReDim Preserve tekga(zanono)

            ret = True
        End If
        Return ret


    End Function

    ''' <summary>
    ''' Skips the first line as a header. Each record is then read as three comma-separated fields:
    ''' the first goes to tekin, the third to tekga, and the second is read and discarded.
    ''' </summary>
    Private Sub ReadTableRecords(ByVal zanofff As Integer, ByRef zanono As Integer, ByRef tekin() As String, ByRef tekga() As Double)
        Dim zanohead As String = ""
        Dim a0 As String = ""
        Dim uhan As Integer = 0
        Try
            zanohead = LineInput(zanofff) '1st line

            While Not EOF(zanofff)
                zanono = zanono + 1
                ' Arrays grow in steps of 100 beyond the current index. For example, record index
                ' 101 against UBound 100 resizes both arrays to 201.
                If zanono > UBound(tekin) Then
                    ReDim Preserve tekin(zanono + 100)
                    ReDim Preserve tekga(zanono + 100)
                End If
                For uhan = 1 To 3
                    Input(zanofff, a0)
                    Select Case uhan
                        Case 1
                            tekin(zanono) = a0
                        Case 3
                            ' The field is read as a string and converted to Double on assignment,
                            ' so a non-numeric third field raises an error.
                            tekga(zanono) = a0
                    End Select
                Next uhan
            End While
        Finally
            ' Closes the file handle even when reading throws, while the exception still reaches
            ' LoadMaterialTable.
            FileClose(zanofff)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on Activated rather than a button click. The Tag check makes the conversion run only on
    ''' the first activation after Load.
    ''' </summary>
    Private Sub OnOkClick(sender As Object, e As EventArgs) Handles Me.Activated
        If Me.Tag.ToString = EncodedStringTable.DecodeText008() Then

            Me.BringToFront()
            Me.Refresh()
            ' Tag is changed before any long work, so re-activations during the conversion, such
            ' as after a message box, do not start it again. It also stays non-empty, so
            ' FormClosing keeps blocking the close.
            Me.Tag = EncodedStringTable.DecodeText009()
            Guage.Minimum = (0)
            Guage.Value = 0
            Guage.Maximum = 0
            GuageLbl.Text = ""
            GuageLbl2.Text = ""

            ' The result stays OK unless ConvertRebar reports failure. Tag must be cleared before
            ' the result ends the dialog, or FormClosing cancels the close.
            Dim result As DialogResult = Windows.Forms.DialogResult.OK

            ' Any False from ConvertRebar turns the dialog result into Abort.
            If Not ConvertRebar(SIRCADdata.RebaCeaterMode) Then
                result = Windows.Forms.DialogResult.Abort
            End If

            GuageLbl2.Text = ""
            GuageLbl.Text = ""
            ' Tag is emptied before DialogResult is assigned; otherwise HandleFormClosing would
            ' cancel the close that the assignment triggers.
            Me.Tag = ""
            Me.DialogResult = result
        End If


    End Sub

    ''' <summary>
    ''' Blocks every close, including one requested by the user, while Tag holds the start marker or
    ''' the running marker.
    ''' </summary>
    Private Sub HandleFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.Tag.ToString <> "" Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the Tag marker that OnOkClick waits for and resets both gauge labels and the bar.
    ''' </summary>
    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = Commons.YearFolderName
        Me.Tag = EncodedStringTable.DecodeText008()
        GuageLbl.Text = ""
        Guage.Minimum = (0)
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = ProgressBarStyle.Blocks
        GuageLbl2.Text = ""
        GuageLbl2.Visible = False

        ' The dialog defaults to Abort, so only a completed successful run in OnOkClick reports
        ' OK.
        Me.DialogResult = Windows.Forms.DialogResult.Abort

        Phase = 1
    End Sub


    ''' <summary>
    ''' Places one nut from CpntLoc toward LocB. LocB supplies only the direction, and the nut's far
    ''' end is set pn9 mm from CpntLoc along that direction.
    ''' </summary>
    Private Sub PlaceNutsBetweenPoints(ByVal papp As Autodesk.Revit.UI.UIApplication, ByVal pDoc As Autodesk.Revit.DB.Document, _
                                       ByVal CpntLoc As XYZ, ByVal LocB As XYZ, ByVal reno As Integer, ByVal diam As Double)

        Dim pn0 As Double
        Dim pn10 As Double
        Dim pn1 As Double
        Dim pn2 As Double
        Dim pn9 As Double

        GetSizeTableValues(pn0, pn10, pn1, pn2, pn9, diam)

        Dim vbetter As Double = LocB.X - CpntLoc.X
        Dim vbetter2 As Double = LocB.Y - CpntLoc.Y
        Dim vbetter3 As Double = LocB.Z - CpntLoc.Z
        ' The direction components are passed through CalcFigure.TransUnit before use. Later code
        ' reads the z component as the sine of the tilt.
        CalcFigure.TransUnit(vbetter, vbetter2, vbetter3)
        Dim vecOrien As New XYZ(vbetter, vbetter2, vbetter3)


        Dim bfuku As Boolean = False

        ' A positive z component selects the upward family variant. A horizontal or downward
        ' direction selects the other.
        If vbetter3 > 0 Then
            bfuku = True
        End If

        ' TypeB may be Nothing when the family cannot be found or loaded, and it is passed on
        ' unchanged.
        Dim TypeB As Autodesk.Revit.DB.FamilySymbol = FindOrLoadFamilySymbol(pDoc, diam, bfuku)

        Dim zanoCents As XYZ = CalcFigure.CalcMove3D(CpntLoc, vecOrien, ConvertTool.mm2inch(pn9))

        PlaceNutInstance(papp, pDoc, TypeB, CpntLoc, zanoCents, reno, pn0, pn10, pn1, pn2, pn9, diam)


    End Sub

    ''' <summary>
    ''' Takes the five nut sizes from the first Commons.SizeRecords entry whose MaxDiameter is at
    ''' least diam, so the records are expected in ascending order. The fixed defaults apply when
    ''' the list is empty or diam exceeds every entry.
    ''' </summary>
    Private Sub GetSizeTableValues(ByRef pn0 As Double, ByRef pn10 As Double, ByRef pn1 As Double, ByRef pn2 As Double, _
                               ByRef pn9 As Double, ByVal diam As Double)
        pn0 = 100
        pn1 = 63
        pn2 = 69
        pn10 = 16
        pn9 = 96

        ' With entries of MaxDiameter 22 and 29, a diam of 25 takes the second entry and a diam of
        ' 30 keeps the defaults.
        For i As Integer = 0 To Commons.SizeRecords.Count - 1
            If diam <= Commons.SizeRecords(i).MaxDiameter Then
                pn0 = Commons.SizeRecords(i).Param0
                pn1 = Commons.SizeRecords(i).Param1
                pn2 = Commons.SizeRecords(i).Param2

                pn10 = Commons.SizeRecords(i).Param10

                pn9 = Commons.SizeRecords(i).Param9
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the nut type named after the diameter from the up or down family. It loads the
    ''' family from SIRCADdata.FamilyPath when the document lacks it and duplicates a type when none
    ''' has the name. Each returned type's id is recorded once in RevitData.ParamSetIds. Failures
    ''' are logged and return Nothing.
    ''' </summary>
    Private Function FindOrLoadFamilySymbol(ByVal pDoc As Autodesk.Revit.DB.Document, ByVal diam As Double, ByVal bfuk As Boolean) As Autodesk.Revit.DB.FamilySymbol
        Dim fmnm As String
        Dim cocsymnm As String
        If bfuk Then
            fmnm = EncodedStringTable.DecodeText153()
            ' The type name embeds diam.ToString, so 22 and 22.5 yield different type names.
            cocsymnm = EncodedStringTable.DecodeText154() & diam.ToString & EncodedStringTable.DecodeText155()
        Else
            fmnm = EncodedStringTable.DecodeText156()
            cocsymnm = EncodedStringTable.DecodeText154() & diam.ToString & EncodedStringTable.DecodeText157()
        End If
        Dim strName As String = SIRCADdata.FamilyPath & EncodedStringTable.DecodeText158() & fmnm & EncodedStringTable.DecodeText159()
        Dim revitFamily As Family = RevitUtils.GetFamily(pDoc, fmnm)
        If revitFamily Is Nothing Then
            If System.IO.File.Exists(strName) Then
                If Not pDoc.LoadFamily(strName) Then
                    Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText160() & fmnm & EncodedStringTable.DecodeSeparator() & strName)
                    Return Nothing
                Else
                    ' After LoadFamily succeeds, the family is looked up again by name. Its
                    ' absence is logged and ends the call.
                    revitFamily = RevitUtils.GetFamily(pDoc, fmnm)
                    If revitFamily Is Nothing Then
                        Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText161() & fmnm & EncodedStringTable.DecodeSeparator() & strName)
                        Return Nothing
                    Else
                        Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText162() & fmnm & EncodedStringTable.DecodeSeparator() & strName)
                    End If

                End If
            Else
                Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText161() & fmnm & EncodedStringTable.DecodeSeparator() & strName)
                Return Nothing
            End If
        End If

        Dim revitSymbolSet As ISet(Of ElementId) = revitFamily.GetFamilySymbolIds()
        Dim revitSymbol As FamilySymbol = Nothing
        Dim revitFamilySymbol As FamilySymbol = Nothing
        Dim zanococsy As Boolean = False
        ' The first pass compares type names ignoring case.
        For Each revitSymbolId As ElementId In revitSymbolSet
            revitSymbol = TryCast(pDoc.GetElement(revitSymbolId), FamilySymbol)
            'タイプの名称を取得し、それがタイプエレベーション（＝ファミリタイプ名）と一致しているか判定する
            If revitSymbol.Name.Equals(cocsymnm, System.StringComparison.OrdinalIgnoreCase) Then
                zanococsy = True
                revitFamilySymbol = revitSymbol
                Exit For
            End If
        Next


        'タイプの一致するものが見つからなかった場合、複写を行う
        If Not zanococsy Then
            ' The second pass repeats the search with case-sensitive comparison.
            For Each revitSymbolId As ElementId In revitSymbolSet
                revitSymbol = TryCast(pDoc.GetElement(revitSymbolId), FamilySymbol)
                'タイプの名称を取得し、それがタイプエレベーション（＝ファミリタイプ名）と一致しているか判定する
                If revitSymbol.Name.Equals(cocsymnm) Then
                    zanococsy = True
                    revitFamilySymbol = revitSymbol
                    Exit For
                End If
            Next

            'タイプの一致するものが見つからなかった場合、複写を行う
            If Not zanococsy Then
                ' The template is revitSymbol, the last type enumerated, which is duplicated under
                ' the wanted name.
                revitFamilySymbol = DirectCast(revitSymbol.Duplicate(cocsymnm), FamilySymbol)
                '複写に失敗した場合、エラー処理
                If revitFamilySymbol Is Nothing Then
                    Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText160() & revitFamily.Name & EncodedStringTable.DecodeSeparator() & cocsymnm)
                    Return Nothing
                Else
                    Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText163() & revitFamily.Name & EncodedStringTable.DecodeSeparator() & cocsymnm)
                End If
            End If
        End If

        'タイプの複写に失敗した場合、エラー処理
        If revitFamilySymbol Is Nothing Then
            Return Nothing
        End If

        ' Guards against adding the same type id twice.
        If RevitData.ParamSetIds.Contains(revitFamilySymbol.Id) Then
        Else
            RevitData.ParamSetIds.Add(revitFamilySymbol.Id)
        End If


        Return revitFamilySymbol

    End Function

    ''' <summary>
    ''' Places a nut with RevitUtilsCommand.PlacePlateNut between CpntLoc and LocB on the level
    ''' taken from SIRCADdata.Tnam.Z(reno), then writes the five size values and a tilt angle. It
    ''' rotates the instance about a vertical axis to face LocB and sets its elevation relative to
    ''' that level. Returns Nothing, after logging, when placement fails.
    ''' </summary>
    Private Function PlaceNutInstance(ByVal papp As Autodesk.Revit.UI.UIApplication, ByVal pDoc As Autodesk.Revit.DB.Document, ByVal TYP As Autodesk.Revit.DB.FamilySymbol, ByVal CpntLoc As XYZ, ByVal LocB As XYZ, ByVal reno As Integer, ByVal sbolt As Double, ByVal sbolt2 As Double, _
                                           ByVal sbolt3 As Double, ByVal bolthzl As Double, ByVal bolthv As Double, ByVal diam As Double) As Autodesk.Revit.DB.FamilyInstance
        Dim level As Autodesk.Revit.DB.Level = RevitUtils.GetLevel(papp, SIRCADdata.Tnam.Z(reno))
        Dim Lin As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(CpntLoc, LocB)

        Dim boltplate As Autodesk.Revit.DB.FamilyInstance = RevitUtilsCommand.PlacePlateNut(CpntLoc.X, CpntLoc.Y, CpntLoc.Z, LocB.X, LocB.Y, LocB.Z, level, TYP)

        ' Regenerates the document so the new instance is up to date before its parameters are set
        ' and it is rotated.
        pDoc.Regenerate()


        If boltplate Is Nothing Then
            Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText149())
            Return Nothing
        Else
            Convertlog.Log.WriteMessage(EncodedStringTable.DecodeText150() & TYP.Name)
            Dim mtnm As String = ""
            Dim mno As Integer = -1

            For i As Integer = 0 To UBound(RevitUtils.steel_Materials)
                If InStr(StrConv(RevitUtils.steel_Materials(i).MaterialName, vbUpperCase), mtnm) > 0 Then
                    mno = i
                    Exit For
                End If
            Next


            ' The five size-table values go into named instance parameters through
            ' RevitUtils.SetParameter_Number.
            RevitUtils.SetParameter_Number(boltplate.LookupParameter(EncodedStringTable.DecodeText151()), sbolt, False)
            RevitUtils.SetParameter_Number(boltplate.LookupParameter(EncodedStringTable.DecodeText152()), sbolt2, False)
            RevitUtils.SetParameter_Number(boltplate.LookupParameter(EncodedStringTable.DecodeAt94Len2()), sbolt3, False)
            RevitUtils.SetParameter_Number(boltplate.LookupParameter(EncodedStringTable.DecodeNutParamName4()), bolthzl, False)
            RevitUtils.SetParameter_Number(boltplate.LookupParameter(EncodedStringTable.DecodeNutParamName5()), bolthv, False)

            ' The rotation axis is a vertical line through CpntLoc, one unit long.
            Dim zv2 As New XYZ(CpntLoc.X, CpntLoc.Y, CpntLoc.Z + 1)
            Lin = Autodesk.Revit.DB.Line.CreateBound(CpntLoc, zv2)

            Dim vbetter As Double = LocB.X - CpntLoc.X
            Dim vbetter2 As Double = LocB.Y - CpntLoc.Y
            Dim vbetter3 As Double = LocB.Z - CpntLoc.Z
            CalcFigure.TransUnit(vbetter, vbetter2, vbetter3)
            ' The tilt is stored in radians as Asin of the z component. For a direction of (0.6,
            ' 0, 0.8) this is about 0.927, or 53.13 degrees.
            RevitUtils.SetParameter_Number(boltplate.LookupParameter(EncodedStringTable.DecodeAt764Len2()), Asin(vbetter3), False)
            ' A direction exactly vertical has no horizontal heading, so it gets no rotation.
            ' Otherwise Atan2(y, x) gives the heading; for example, (0.6, 0.8, 0) turns about
            ' 0.927 radians.
            If Abs(Asin(vbetter3)) = PI / 2 Then
                boltplate.Location.Rotate(Lin, 0)
            Else
                boltplate.Location.Rotate(Lin, Atan2(vbetter2, vbetter))
            End If

            Dim sp0sdhk As Parameter = Nothing
            ' The elevation is CpntLoc.Z minus the level elevation, computed in millimetres and
            ' converted back. A failed Set is logged but does not stop the call.
            sp0sdhk = boltplate.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM)
            If Not sp0sdhk Is Nothing Then
                If Not sp0sdhk.Set(ConvertTool.mm2inch(ConvertTool.inch2mm(CpntLoc.Z) - ConvertTool.inch2mm(level.Elevation))) Then
                    Convertlog.Log.WriteMessage(EncodedStringTable.DecodeParamSetFailed() & sp0sdhk.Definition.Name & EncodedStringTable.DecodeSeparator() & (ConvertTool.inch2mm(CpntLoc.Z) - ConvertTool.inch2mm(level.Elevation)).ToString)
                End If
            End If

            Return boltplate
        End If

    End Function

End Class
