' Compares framing positions in the Revit model against recorded girder entries, and creates
' analytical members for framing instances. Also finds framing near a point, writes pin-adjusted
' length parameters, and moves member end points onto grid positions. LoadSettingsFile reads a
' marker-delimited block from a settings file into the shared fields ConvertFlags, FilterEnabled,
' Labels, IncludeNeighbour, DifferenceRows, IsLastFlagSet and StripText. WriteConvertLog writes
' those fields back in the same line order. The two must change together or a logged block can no
' longer be read. Other members read ConvertFlags by fixed index, so it must hold at least ten
' entries.
Imports System.IO
Imports System.Text
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.[Structure]
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>　大梁の位置をモデルと比較し、ずれがあればログに出力</summary>
    Friend Shared Sub CompareGirderSpans()
        ' Mismatch lines are gathered first so the header line is written once, ahead of them, and
        ' not at all when every girder matches.
        Dim messages As New List(Of String)
        Dim tolerance As Double = MatchTolerance
        Dim doc As Document = RevitData.RevitCommandData.Application.ActiveUIDocument.Document
        ' Only framing whose family name is a key of Commons.MappingTable takes part in the
        ' comparison.
        Dim familyNames As List(Of String) = Commons.MappingTable.Select(Function(x) x.Key).ToList()
        Dim items As New List(Of BuzaiItem)
        Dim collector As New FilteredElementCollector(doc)
        Dim categoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)
        Dim instances As List(Of FamilyInstance) = collector.WherePasses(categoryFilter).
            WhereElementIsNotElementType().
            ToElements().
            OfType(Of FamilyInstance)().
            Where(Function(x) familyNames.Contains(x.Symbol.FamilyName)).
            ToList()
        ' Instances without a LocationCurve are left out of items, so a girder entry pointing at
        ' one is silently ignored below.
        For Each instance As FamilyInstance In instances
            Dim location As LocationCurve = TryCast(instance.Location, LocationCurve)
            If location IsNot Nothing Then
                ' Both end points are kept with their Z values; Z is dropped only at comparison
                ' time but still printed in the log.
                Dim item As New BuzaiItem With {
                    .Instance = instance,
                    .Point1 = location.Curve.GetEndPoint(0),
                    .Point2 = location.Curve.GetEndPoint(1)
                }
                items.Add(item)
            End If
        Next

        ' Each entry is matched by element id. An entry whose element is not in items, or whose
        ' Index is not DiffIndex.Girder, adds nothing.
        For Each entry As ChangeRecord In GirderEntries
            Dim found As BuzaiItem = items.Find(Function(x) x.Instance.Id.Equals(entry.ElementRef))
            If found IsNot Nothing Then
                If entry.Index = DiffIndex.Girder Then
                    ' Z is set to 0 on both sides, so only the plan position is compared and a
                    ' height change alone is never reported.
                    Dim foundStart As New XYZ(found.Point1.X, found.Point1.Y, 0)
                    Dim foundEnd As New XYZ(found.Point2.X, found.Point2.Y, 0)
                    Dim entryStart As New XYZ(entry.Points(0).X, entry.Points(0).Y, 0)
                    Dim entryEnd As New XYZ(entry.Points(1).X, entry.Points(1).Y, 0)
                    ' Ends are compared in order, start with Points(0) and end with Points(1). A
                    ' member drawn (0,0)-(10,0) against an entry (10,0)-(0,0) gives distances of
                    ' 10 and 10 and is reported.
                    Dim startDistance As Double = foundStart.DistanceTo(entryStart)
                    Dim endDistance As Double = foundEnd.DistanceTo(entryEnd)
                    ' Both distances must be strictly below the tolerance. With tolerance 0.01, a
                    ' start of 0.005 and an end of exactly 0.01 is still reported.
                    If Not (startDistance < tolerance AndAlso endDistance < tolerance) Then
                        ' Each mismatch adds three lines: id and label, the entry's end points,
                        ' then the model's end points. Every coordinate passes through
                        ' ConvertTool.inch2mm.
                        messages.Add(String.Format(EncodedStringTable.DecodeText299(), entry.ElementRef, entry.Label))
                        messages.Add(String.Format(EncodedStringTable.DecodeText300(),
                                                   ConvertTool.inch2mm(entry.Points(0).X), ConvertTool.inch2mm(entry.Points(0).Y), ConvertTool.inch2mm(entry.Points(0).Z),
                                                   ConvertTool.inch2mm(entry.Points(1).X), ConvertTool.inch2mm(entry.Points(1).Y), ConvertTool.inch2mm(entry.Points(1).Z)))
                        messages.Add(String.Format(EncodedStringTable.DecodeText301(),
                                                   ConvertTool.inch2mm(found.Point1.X), ConvertTool.inch2mm(found.Point1.Y), ConvertTool.inch2mm(found.Point1.Z),
                                                   ConvertTool.inch2mm(found.Point2.X), ConvertTool.inch2mm(found.Point2.Y), ConvertTool.inch2mm(found.Point2.Z)))
                    End If
                End If
            End If
        Next

        If messages.Any() Then
            Convertlog.Log.WriteLine(EncodedStringTable.DecodeText302())
            For Each message As String In messages
                Convertlog.Log.WriteLine(message)
            Next
        End If
    End Sub

    ''' <summary>
    ''' In Normal mode this always returns True. Otherwise flag 8 is required together with at least
    ''' one of flags 7, 4, 5 or 9: flags 8 and 5 give True, flag 8 alone gives False, and flag 7
    ''' without 8 gives False.
    ''' </summary>
    Friend Shared Function ShouldProcessChecks() As Boolean
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then
            Return True
        Else
            Return ConvertFlags(8) AndAlso ((ConvertFlags(7) OrElse ConvertFlags(4) OrElse ConvertFlags(5)) OrElse ConvertFlags(9))
        End If
    End Function

    ''' <summary>
    ''' True only when flags 7, 1, 5, 0, 4 and 9 are all False; flags 2, 3, 6 and 8 play no part.
    ''' </summary>
    Friend Shared Function AreAllChecksOff() As Boolean
        Return Not ConvertFlags(7) AndAlso Not ConvertFlags(1) AndAlso Not ConvertFlags(5) AndAlso Not ConvertFlags(0) AndAlso Not ConvertFlags(4) AndAlso Not ConvertFlags(9)
    End Function

    ''' <summary>　ピン接合の場合のあき寸法（左右）を取得</summary>
    Friend Shared Sub GetPinOffsets(ByRef leftOffset As Double, ByRef rightOffset As Double, kind As Byte)
        ' kind picks the source: 0 for SGJ, 1 for KOBAH, 2 for YUKAH. Any other kind leaves both
        ' offsets at 0. KOBAH and YUKAH values go through CStr before being compared with the pin
        ' text; SGJ values are compared directly.
        leftOffset = 0
        If kind = 0 Then
            If SIRCADdata.SGJ.SIGL = EncodedStringTable.DecodeTextPin() Then leftOffset = SIRCADdata.PinAkiSunpo
        ElseIf kind = 1 Then
            If CStr(SIRCADdata.KOBAH.SIGL) = EncodedStringTable.DecodeTextPin() Then leftOffset = SIRCADdata.PinAkiSunpo
        ElseIf kind = 2 Then
            If CStr(SIRCADdata.YUKAH.SIGL) = EncodedStringTable.DecodeTextPin() Then leftOffset = SIRCADdata.PinAkiSunpo
        End If
        ' The right side repeats the left-side selection using SIGR, so each side gets PinAkiSunpo
        ' independently.
        rightOffset = 0
        If kind = 0 Then
            If SIRCADdata.SGJ.SIGR = EncodedStringTable.DecodeTextPin() Then rightOffset = SIRCADdata.PinAkiSunpo
        ElseIf kind = 1 Then
            If CStr(SIRCADdata.KOBAH.SIGR) = EncodedStringTable.DecodeTextPin() Then rightOffset = SIRCADdata.PinAkiSunpo
        ElseIf kind = 2 Then
            If CStr(SIRCADdata.YUKAH.SIGR) = EncodedStringTable.DecodeTextPin() Then rightOffset = SIRCADdata.PinAkiSunpo
        End If
    End Sub

    ''' <summary>
    ''' Sets two length parameters on the symbol or instance through
    ''' RevitUtils.SetParameter_Number3. The first comes from sections(3) less the left pin gap, the
    ''' second from sections(1) less the right pin gap, so sections needs at least four elements.
    ''' </summary>
    Friend Shared Sub SetLengthParameters(symbol As FamilySymbol, instance As FamilyInstance, prefix As String, kind As Byte, sections As SHariDanmenStructure())
        Dim leftPin As Double = 0
        Dim rightPin As Double = 0
        GetPinOffsets(leftPin, rightPin, kind)
        ' The pin gap is subtracted only when the length is above 0.5. A length of 3000 with a 10
        ' gap writes 2990, while a length of 0.3 is written unchanged.
        Dim length As Double = sections(3).Length - If(sections(3).Length <= 0.5, 0, leftPin)
        ' When ConvertFlags(2) is False, the length is still computed but nothing is written.
        If ConvertFlags(2) Then
            If SCNPCheck.QuavoniaFlag = 1 AndAlso kind = 0 AndAlso sections(3).Length2 > 0.5 Then
                RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeText297(), length, True, prefix)
            Else
                RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeText297(), length, True, prefix)
            End If
        End If
        ' length is reused for the right side, so the left value must already be written before
        ' this line replaces it.
        length = sections(1).Length - If(sections(1).Length <= 0.5, 0, rightPin)
        If ConvertFlags(2) Then
            If SCNPCheck.QuavoniaFlag = 1 AndAlso sections(1).Length2 > 0.5 Then
                RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeText298(), length, True, prefix)
            Else
                RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeText298(), length, True, prefix)
            End If
        End If
    End Sub

    ''' <summary>　解析部材を作成し、物理部材と関連付け</summary>
    Friend Shared Sub CreateAnalyticalAssociation(id As ElementId)
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        Dim elem As Element = doc.GetElement(id)
        ' Anything other than a FamilyInstance, including an id that resolves to Nothing, leaves
        ' the document unchanged.
        If TypeOf elem Is FamilyInstance Then
            Dim instance As FamilyInstance = DirectCast(elem, FamilyInstance)
            If instance IsNot Nothing Then
                ' Regenerate runs before coordinates are read so that earlier edits in the same
                ' transaction are reflected in the instance's geometry.
                doc.Regenerate()
                Dim startPoint As XYZ = CalcFigure.GetFamilyInstanceCoordinates(instance, 0)
                Dim endPoint As XYZ = CalcFigure.GetFamilyInstanceCoordinates(instance, 1)
                ' Line.CreateBound throws when the two end points coincide or are closer than
                ' Revit's short-curve tolerance.
                Dim member As AnalyticalMember = AnalyticalMember.Create(doc, Line.CreateBound(startPoint, endPoint))
                Dim manager As AnalyticalToPhysicalAssociationManager
                If member IsNot Nothing Then
                    ' The parameter is looked up by a raw BuiltInParameter number; if the member
                    ' lacks it, the value is simply not set.
                    Dim param As Parameter = member.Parameter(CType(-1013453, BuiltInParameter))
                    If param IsNot Nothing Then param.Set(3)
                End If
                ' The association ties the new analytical member to the physical framing instance
                ' it was built from.
                manager = AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(doc)
                manager.AddAssociation(member.Id, instance.Id)
            End If
        End If
    End Sub

    ''' <summary>　解析部材を作成</summary>
    Friend Shared Sub CreateAnalyticalMember(id As ElementId)
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        Dim elem As Element = doc.GetElement(id)
        If TypeOf elem Is FamilyInstance Then
            Dim instance As FamilyInstance = DirectCast(elem, FamilyInstance)
            If instance IsNot Nothing Then
                ' Follows the same steps as CreateAnalyticalAssociation but sets no parameter and
                ' adds no association.
                doc.Regenerate()
                Dim startPoint As XYZ = CalcFigure.GetFamilyInstanceCoordinates(instance, 0)
                Dim endPoint As XYZ = CalcFigure.GetFamilyInstanceCoordinates(instance, 1)
                Dim member As AnalyticalMember = AnalyticalMember.Create(doc, Line.CreateBound(startPoint, endPoint))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans every structural framing instance and keeps the one whose LocationPoint is closest to
    ''' the given point. Curve-based framing has no LocationPoint and is skipped, so the result can
    ''' be Nothing. On equal distances the strict comparison keeps the first one found.
    ''' </summary>
    Friend Shared Function FindNearestFamilyInstance(point As XYZ) As FamilyInstance
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        Dim collector As New FilteredElementCollector(doc)
        collector.OfCategory(BuiltInCategory.OST_StructuralFraming)
        Dim elements As List(Of Element) = collector.OfClass(GetType(FamilyInstance)).WhereElementIsNotElementType().ToElements().ToList()
        Dim nearest As FamilyInstance = Nothing
        Dim minDistance As Double = Double.MaxValue
        For Each elem As Element In elements
            Dim instance As FamilyInstance = DirectCast(elem, FamilyInstance)
            Dim location As LocationPoint = TryCast(instance.Location, LocationPoint)
            If location IsNot Nothing Then
                Dim position As XYZ = location.Point
                Dim distance As Double = point.DistanceTo(position)
                If distance < minDistance Then
                    minDistance = distance
                    nearest = instance
                End If
            End If
        Next
        Return nearest
    End Function

    ''' <summary>
    ''' Builds a box with zero width in X and Y at the point. It extends 0.01 downward for direction
    ''' 0 or upward for direction 1; any other value gives a zero-size box. The first framing
    ''' element intersecting it, in collector order, is returned.
    ''' </summary>
    Friend Shared Function FindFamilyInstanceAt(point As XYZ, direction As Integer) As FamilyInstance
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        Dim result As FamilyInstance = Nothing
        Dim below As Double = 0
        Dim above As Double = 0
        Dim margin As Double = 0
        If direction = 0 Then
            below = 0.01
        ElseIf direction = 1 Then
            above = 0.01
        End If
        Dim minPoint As New XYZ(point.X - margin, point.Y - margin, point.Z - below)
        Dim maxPoint As New XYZ(point.X + margin, point.Y + margin, point.Z + above)
        Dim box As New Outline(minPoint, maxPoint)
        Dim boxFilter As New BoundingBoxIntersectsFilter(box)
        Dim collector As New FilteredElementCollector(doc)
        collector.OfCategory(BuiltInCategory.OST_StructuralFraming)
        Dim elements As List(Of Element) = collector.WherePasses(boxFilter).ToElements().ToList()
        If elements.Count > 0 Then result = DirectCast(elements(0), FamilyInstance)
        Return result
    End Function

    ''' <summary>
    ''' Returns three kinds of result: 0 when instance is Nothing, -1 when the named parameter is
    ''' absent, otherwise the parameter's raw double. Callers can therefore tell a missing parameter
    ''' from a missing instance.
    ''' </summary>
    Friend Shared Function GetLengthParameter(instance As FamilyInstance) As Double
        Dim result As Double
        Dim length As Double = 0
        If instance Is Nothing Then
            result = length
        Else
            Dim param As Parameter = instance.LookupParameter(EncodedStringTable.DecodeAt124Len2())
            If param IsNot Nothing Then
                length = param.AsDouble()
                result = length
            Else
                result = -1
            End If
        End If
        Return result
    End Function

    ''' <summary>　設定ファイルから変換の設定を読み込む</summary>
    Friend Shared Sub LoadSettingsFile(fileName As String)
        ' Any exception, such as a missing file or a block shorter than expected, shows one
        ' message. Because the shared fields are assigned only at the end, a failure leaves the
        ' previous settings intact.
        Try
            Dim lines As List(Of String) = File.ReadAllLines(fileName, Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18())).ToList()
            ' The same marker text opens and closes the block. A missing first or second marker
            ' shows a message built from 2023 and the file name, then returns.
            Dim index As Integer = lines.FindIndex(Function(s) s = EncodedStringTable.DecodeAt29886Len24())
            If index = -1 Then
                Dim message As String = String.Format(EncodedStringTable.DecodeText292(), 2023, fileName)
                MessageBox.Show(message, EncodedStringTable.DecodeText246(), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return
            End If
            Dim block As List(Of String) = lines.Skip(index + 1).ToList()
            index = block.FindIndex(Function(s) s = EncodedStringTable.DecodeAt29886Len24())
            If index = -1 Then
                Dim endMessage As String = String.Format(EncodedStringTable.DecodeText292(), 2023, fileName)
                MessageBox.Show(endMessage, EncodedStringTable.DecodeText246(), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return
            End If
            block = block.Take(index).ToList()
            Dim version As Integer = -1
            ' Integer.TryParse sets version to 0 on non-numeric text, so such a file is rejected
            ' by the check below.
            Integer.TryParse(block(2), version)
            If version < 3 Then
                MessageBox.Show(EncodedStringTable.DecodeText293(), EncodedStringTable.DecodeText246(), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return
            End If
            ' Any text other than the difference label means Normal. The file's mode must equal
            ' the current ConvertMode or loading stops.
            Dim mode As DoSIRCAD.ConvertModeEnum = If(block(4) = EncodedStringTable.DecodeText134(), DoSIRCAD.ConvertModeEnum.Difference, DoSIRCAD.ConvertModeEnum.Normal)
            If Not (mode = DoSIRCAD.ConvertMode) Then
                MessageBox.Show(EncodedStringTable.DecodeText294(), EncodedStringTable.DecodeText246(), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Return
            End If
            ' Flags start at block(6), one line per CheckIndex value. A line is True only when it
            ' equals the same text WriteConvertLog writes for True.
            Dim row As Integer = 6
            Dim flags As New List(Of Boolean)
            For k As Integer = 0 To [Enum].GetValues(GetType(CheckIndex)).Length - 1
                flags.Add(block(row) = EncodedStringTable.DecodeText289())
                row += 1
            Next
            ' The filter flag is followed by a label count and that many label lines. A
            ' non-numeric count reads as 0 labels.
            Dim filterOn As Boolean = block(row) = EncodedStringTable.DecodeText289()
            row += 1
            Dim labelList As New List(Of String)
            Dim labelCount As Integer = 0
            Integer.TryParse(block(row), labelCount)
            row += 1
            For k As Integer = 0 To labelCount - 1
                labelList.Add(block(row))
                row += 1
            Next
            Dim neighbour As Boolean = block(row) = EncodedStringTable.DecodeText289()
            row += 1
            Dim rows As New List(Of List(Of String))
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                row += 1
                Dim rowCount As Integer = 0
                Dim itemCount As Integer = 0
                Integer.TryParse(block(row), rowCount)
                row += 1
                For r As Integer = 0 To rowCount - 1
                    Integer.TryParse(block(row), itemCount)
                    row += 1
                    Dim rowItems As New List(Of String)
                    For c As Integer = 0 To itemCount - 1
                        rowItems.Add(block(row))
                        row += 1
                    Next
                    rows.Add(rowItems)
                Next
            End If
            ' Version 3 files keep these defaults. Version 4 and later skip a header line, then
            ' read the flag and the strip text.
            Dim lastFlag As Boolean = True
            Dim strip As String = EncodedStringTable.DecodeText295()
            If Not (version < 4) Then
                row += 1
                lastFlag = block(row) = EncodedStringTable.DecodeText289()
                row += 1
                strip = block(row)
                row += 1
            End If
            ' DifferenceRows is replaced only in Difference mode; in Normal mode it keeps its
            ' earlier value.
            ConvertFlags = flags
            FilterEnabled = filterOn
            Labels = labelList
            IncludeNeighbour = neighbour
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then DifferenceRows = rows
            IsLastFlagSet = lastFlag
            StripText = strip
        Catch ex As Exception
            MessageBox.Show(EncodedStringTable.DecodeText296(), EncodedStringTable.DecodeText246(), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>　変換の設定をログに出力</summary>
    Friend Shared Sub WriteConvertLog()
        ' Exceptions are swallowed, so a Nothing field such as ConvertFlags or Labels causes
        ' nothing to be logged instead of stopping the caller.
        Try
            Dim sb As New StringBuilder()
            ' The opening and closing markers use the same text that LoadSettingsFile searches for
            ' twice.
            sb.AppendLine(EncodedStringTable.DecodeAt29886Len24())
            sb.AppendLine(String.Format(EncodedStringTable.DecodeText283(), 2023))
            sb.AppendLine(EncodedStringTable.DecodeText284())
            sb.AppendLine(EncodedStringTable.DecodeText285())
            sb.AppendLine(EncodedStringTable.DecodeText286())
            ' After the marker and four fixed lines, this is the mode line that LoadSettingsFile
            ' reads as block(4).
            sb.AppendLine(If(DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference, EncodedStringTable.DecodeText134(), EncodedStringTable.DecodeText136()))
            sb.AppendLine(EncodedStringTable.DecodeText287())
            ' One line per flag is written, but reading expects one per CheckIndex value, so the
            ' two counts must match for the following lines to align.
            For Each flag As Boolean In ConvertFlags
                sb.AppendLine(If(flag, EncodedStringTable.DecodeText289(), EncodedStringTable.DecodeText288()))
            Next
            sb.AppendLine(If(FilterEnabled, EncodedStringTable.DecodeText289(), EncodedStringTable.DecodeText288()))
            sb.AppendLine(Labels.Count.ToString())
            For Each label As String In Labels
                sb.AppendLine(label)
            Next
            sb.AppendLine(If(IncludeNeighbour, EncodedStringTable.DecodeText289(), EncodedStringTable.DecodeText288()))
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                ' This header line is the one LoadSettingsFile skips before reading the row count.
                sb.AppendLine(EncodedStringTable.DecodeText290())
                sb.AppendLine(DifferenceRows.Count.ToString())
                For Each rowItems As List(Of String) In DifferenceRows
                    sb.AppendLine(rowItems.Count.ToString())
                    For Each item As String In rowItems
                        sb.AppendLine(item)
                    Next
                Next
            End If
            ' This header line is skipped by version 4 and later readers before the last flag and
            ' the strip text.
            sb.AppendLine(EncodedStringTable.DecodeText291())
            sb.AppendLine(If(IsLastFlagSet, EncodedStringTable.DecodeText289(), EncodedStringTable.DecodeText288()))
            sb.AppendLine(StripText)
            sb.AppendLine(EncodedStringTable.DecodeAt29886Len24())
            Convertlog.Log.WriteLine(sb.ToString())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>　部材の端点を通り芯の位置に合わせて移動</summary>
    Private Shared Sub AdjustGridPoints(ByRef startPoint As XYZ, ByRef endPoint As XYZ, ByRef skipped As Boolean, point1 As XYZ, point2 As XYZ, polygonIndex As Integer, startGridX As Integer, startGridY As Integer, endGridX As Integer, endGridY As Integer, levelIndex As Integer)
        ' xFlag comes from ConvertFlags(5) and yFlag from ConvertFlags(1). With both set the
        ' points stay as passed in; with neither, skipped is set True. skipped is never reset, so
        ' the caller must initialise it. Only members parallel to an axis, within 0.00001, are
        ' moved; diagonal members keep their points.
        Dim xFlag As Boolean = ConvertFlags(5)
        Dim yFlag As Boolean = ConvertFlags(1)
        Dim startMove As ScadKEIStructure.KeiMoveStructure = SIRCADdata.Tmove(startGridX, startGridY, levelIndex)
        Dim endMove As ScadKEIStructure.KeiMoveStructure = SIRCADdata.Tmove(endGridX, endGridY, levelIndex)
        If xFlag AndAlso yFlag Then
        ElseIf xFlag AndAlso Not yFlag Then
            ' The result is built from point1 and point2, not the incoming start and end. Both
            ' ends are pulled onto the XGridPositions line by point1's offset, then shifted by
            ' SinSx minus BasicGrid.Xpos. With X at 5100, a grid line at 5000, Xpos 5000 and SinSx
            ' 5200, the result is 5200, converted back by mm2inch.
            If Math.Abs(point1.X - point2.X) < 0.00001 Then
                ' XGridPositions is indexed with startGridX - 1, while BasicGrid.Xpos below takes
                ' startGridX directly.
                Dim offsetX As Double = ConvertTool.inch2mm(point1.X) - MakeGridForm.XGridPositions(startGridX - 1).Item2
                startPoint = ConvertTool.inch2mm(point1) - New XYZ(offsetX, 0, 0)
                endPoint = ConvertTool.inch2mm(point2) - New XYZ(offsetX, 0, 0)
                Dim gridX As Double = SIRCADdata.BasicGrid.Xpos(startGridX)
                Dim polygonX As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SinSx
                Dim shiftX As Double = polygonX - gridX
                startPoint = startPoint + New XYZ(shiftX, 0, 0)
                endPoint = endPoint + New XYZ(shiftX, 0, 0)
                startPoint = ConvertTool.mm2inch(startPoint)
                endPoint = ConvertTool.mm2inch(endPoint)
            ElseIf Math.Abs(point1.Y - point2.Y) < 0.00001 Then
                ' Mirrors the X case for members parallel to X, using YGridPositions,
                ' BasicGrid.Ypos and SinSy.
                Dim offsetY As Double = ConvertTool.inch2mm(point1.Y) - MakeGridForm.YGridPositions(startGridY - 1).Item2
                startPoint = ConvertTool.inch2mm(point1) - New XYZ(0, offsetY, 0)
                endPoint = ConvertTool.inch2mm(point2) - New XYZ(0, offsetY, 0)
                Dim gridY As Double = SIRCADdata.BasicGrid.Ypos(startGridY)
                Dim polygonY As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SinSy
                Dim shiftY As Double = polygonY - gridY
                startPoint = startPoint + New XYZ(0, shiftY, 0)
                endPoint = endPoint + New XYZ(0, shiftY, 0)
                startPoint = ConvertTool.mm2inch(startPoint)
                endPoint = ConvertTool.mm2inch(endPoint)
            End If
        ElseIf Not xFlag AndAlso yFlag Then
            ' X is replaced by BasicGrid.Xpos of each end's own grid, then RevitOriginX is added.
            ' Finally point1's offset from its grid line is added, so the member keeps that
            ' offset. With a point at 5100, a line at 5000, Xpos 6000 and origin 0, the result is
            ' 6100.
            If Math.Abs(point1.X - point2.X) < 0.00001 Then
                Dim gridLineX As Double = MakeGridForm.XGridPositions(startGridX - 1).Item2
                Dim pointX As Double = ConvertTool.inch2mm(point1.X)
                Dim diffX As Double = pointX - gridLineX
                ' Here Y and Z come from the incoming startPoint and endPoint, converted with
                ' inch2mm, not from point1 and point2.
                startPoint = New XYZ(SIRCADdata.BasicGrid.Xpos(startGridX), ConvertTool.inch2mm(startPoint.Y), ConvertTool.inch2mm(startPoint.Z))
                endPoint = New XYZ(SIRCADdata.BasicGrid.Xpos(endGridX), ConvertTool.inch2mm(endPoint.Y), ConvertTool.inch2mm(endPoint.Z))
                startPoint = startPoint + ConvertTool.inch2mm(New XYZ(RevitData.RevitOriginX, 0, 0))
                endPoint = endPoint + ConvertTool.inch2mm(New XYZ(RevitData.RevitOriginX, 0, 0))
                startPoint = startPoint + New XYZ(diffX, 0, 0)
                endPoint = endPoint + New XYZ(diffX, 0, 0)
                startPoint = ConvertTool.mm2inch(startPoint)
                endPoint = ConvertTool.mm2inch(endPoint)
            ElseIf Math.Abs(point1.Y - point2.Y) < 0.00001 Then
                ' Mirrors the X case for members parallel to X, using BasicGrid.Ypos of each end's
                ' grid and RevitOriginY.
                Dim gridLineY As Double = MakeGridForm.YGridPositions(startGridY - 1).Item2
                Dim pointY As Double = ConvertTool.inch2mm(point1.Y)
                Dim diffY As Double = pointY - gridLineY
                startPoint = New XYZ(ConvertTool.inch2mm(startPoint.X), SIRCADdata.BasicGrid.Ypos(startGridY), ConvertTool.inch2mm(startPoint.Z))
                endPoint = New XYZ(ConvertTool.inch2mm(endPoint.X), SIRCADdata.BasicGrid.Ypos(endGridY), ConvertTool.inch2mm(endPoint.Z))
                startPoint = startPoint + ConvertTool.inch2mm(New XYZ(0, RevitData.RevitOriginY, 0))
                endPoint = endPoint + ConvertTool.inch2mm(New XYZ(0, RevitData.RevitOriginY, 0))
                startPoint = startPoint + New XYZ(0, diffY, 0)
                endPoint = endPoint + New XYZ(0, diffY, 0)
                startPoint = ConvertTool.mm2inch(startPoint)
                endPoint = ConvertTool.mm2inch(endPoint)
            End If
        ElseIf Not xFlag AndAlso Not yFlag Then
            skipped = True
        End If
    End Sub

End Class
