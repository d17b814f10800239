' Dispatches rebar creation for one column record, and turns lists of Revit curves into coordinate
' text that can also be drawn as model lines. ProcessColumnRebar reads the column's start
' coordinates from the shared SIRCADdata, picks a branch by its Maru flag, and calls the rebar
' builders that the two check flags enable, showing a progress label around each call.
' BuildCurveListLabel builds a heading from optional start and end labels and adds one
' FormatLineCoordinates entry per curve. When the form's IsBusy flag is set, it also passes the
' same curves to CreateModelLines.
Imports System.Math

Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' colow indexes SIRCADdata.Detail3DArrayNew_Col. The result is True on every path, even when a
    ''' builder returns False, so callers cannot use it to detect a failed rebar step.
    ''' </summary>
    Private Function ProcessColumnRebar(ByVal colow As Long) As Boolean

        Dim returnValue As Boolean = False

        Dim uidoc As Autodesk.Revit.UI.UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Autodesk.Revit.DB.Document = uidoc.ActiveUIDocument.Document
        Dim ZahyouStX As Integer = 0
        Dim ZahyouStY As Integer = 0
        Dim ZahyouStZ As Integer = 0

        Dim bRef As Boolean

        ' The start coordinates are read once as integers and passed unchanged to every builder
        ' called below.
        ZahyouStX = SIRCADdata.Detail3DArrayNew_Col(colow).StX
        ZahyouStY = SIRCADdata.Detail3DArrayNew_Col(colow).StY
        ZahyouStZ = SIRCADdata.Detail3DArrayNew_Col(colow).StZ

        ' Maru = 0 runs its builders only when ShukinNum is above zero. Any other Maru value skips
        ' that count check and uses PlaceColumnRebars instead of CreateColumnRebar for the second
        ' step.
        If SIRCADdata.Detail3DArrayNew_Col(colow).Maru = 0 Then

            'KAKU
            If SIRCADdata.Detail3DArrayNew_Col(colow).ShukinNum > 0 Then

                If SIRCADdata.Chk_RebarCol Then
                    GuageLbl2.Text = ""
                    GuageLbl2.Visible = True
                    GuageLbl2.Text = App.Resources.EncodedStringTable.DecodeText218()
                    GuageLbl2.Refresh()
                    ' Refresh and DoEvents let the label repaint before the long builder call
                    ' blocks the UI thread.
                    Application.DoEvents()

                    bRef = CreateDetailRebars(uidoc, doc, colow, ZahyouStX, ZahyouStY, ZahyouStZ)
                    If bRef = False Then

                    End If

                    GuageLbl2.Text = ""
                    GuageLbl2.Refresh()
                    GuageLbl2.Visible = False
                End If


                If SIRCADdata.Chk_RebarObi Then
                    GuageLbl2.Text = ""
                    GuageLbl2.Visible = True
                    GuageLbl2.Text = App.Resources.EncodedStringTable.DecodeText196()
                    GuageLbl2.Refresh()
                    Application.DoEvents()

                    bRef = CreateColumnRebar(uidoc, doc, colow, ZahyouStX, ZahyouStY, ZahyouStZ)
                    If bRef = False Then

                    End If
                    GuageLbl2.Text = ""
                    GuageLbl2.Refresh()
                    GuageLbl2.Visible = False
                End If
            End If
            'MARU
        Else
            If SIRCADdata.Chk_RebarCol Then
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = App.Resources.EncodedStringTable.DecodeText218()
                GuageLbl2.Refresh()
                Application.DoEvents()

                bRef = CreateDetailRebars(uidoc, doc, colow, ZahyouStX, ZahyouStY, ZahyouStZ)
                If bRef = False Then

                End If

                GuageLbl2.Text = ""
                GuageLbl2.Refresh()
                GuageLbl2.Visible = False
            End If

            If SIRCADdata.Chk_RebarObi Then
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = App.Resources.EncodedStringTable.DecodeText196()
                GuageLbl2.Refresh()
                Application.DoEvents()

                bRef = PlaceColumnRebars(uidoc, doc, colow, ZahyouStX, ZahyouStY, ZahyouStZ)
                If bRef = False Then

                End If
                GuageLbl2.Text = ""
                GuageLbl2.Refresh()
                GuageLbl2.Visible = False
            End If
        End If

        ' Reached whether or not either check flag was set, so a record with both flags off still
        ' returns True.
        returnValue = True

        Return returnValue


    End Function

    ''' <summary>
    ''' Curve endpoints are emitted in reverse: endpoint 1 first, then endpoint 0. With both labels
    ''' empty and no curves, the result is an empty string.
    ''' </summary>
    Private Function BuildCurveListLabel(ByVal curves As System.Collections.Generic.IList(Of Autodesk.Revit.DB.Curve), ByVal doc As Autodesk.Revit.DB.Document, Optional ByVal startLabel As String = "", Optional ByVal endLabel As String = "") As String


        Dim label As String = ""

        ' Both labels give one heading form. Only a start label, or only an end label, each use a
        ' different leading piece with the same closing piece.
        If startLabel <> "" AndAlso endLabel <> "" Then
            label = App.Resources.EncodedStringTable.DecodeText211() & startLabel & App.Resources.EncodedStringTable.DecodeText212() & endLabel & App.Resources.EncodedStringTable.DecodeText213()
        ElseIf startLabel <> "" Then
            label = App.Resources.EncodedStringTable.DecodeText211() & startLabel & App.Resources.EncodedStringTable.DecodeText213()
        ElseIf endLabel <> "" Then
            label = App.Resources.EncodedStringTable.DecodeText214() & endLabel & App.Resources.EncodedStringTable.DecodeText213()
        End If

        For i As Integer = 0 To curves.Count - 1

            Try

                label = label & FormatLineCoordinates(curves(i).GetEndPoint(1), curves(i).GetEndPoint(0))

            Catch ex As Exception

                ' The loop continues after a failure, so later curves append to the cleared text.
                ' For example, with three curves where the second throws, only the third curve's
                ' entry remains and the heading is gone.
                label = ""

            End Try

        Next

        ' The curves are drawn after the text is built, so a drawing failure cannot change the
        ' returned label.
        If IsBusy = True Then

            CreateModelLines(curves, doc)

        End If

        Return label


    End Function

    Private Function FormatLineCoordinates(ByVal startPoint As Autodesk.Revit.DB.XYZ, ByVal endPoint As Autodesk.Revit.DB.XYZ) As String

        Dim text As String = App.Resources.EncodedStringTable.DecodeText207()

        ' Each coordinate is converted from Revit internal units, then rounded to three decimals.
        ' MidpointRounding.AwayFromZero pushes exact midpoints away from zero rather than to the
        ' even digit.
        text = text & App.Resources.EncodedStringTable.DecodeText208() & System.Math.Round(ConvertTool.inch2mm(startPoint.X), 3, System.MidpointRounding.AwayFromZero).ToString & App.Resources.EncodedStringTable.DecodeText209() & System.Math.Round(ConvertTool.inch2mm(startPoint.Y), 3, System.MidpointRounding.AwayFromZero).ToString & App.Resources.EncodedStringTable.DecodeText209() & System.Math.Round(ConvertTool.inch2mm(startPoint.Z), 3, System.MidpointRounding.AwayFromZero).ToString & App.Resources.EncodedStringTable.DecodeText210()
        ' The second point ends with a line suffix instead of the closing piece used after the
        ' first point, so each curve forms one line of text.
        text = text & App.Resources.EncodedStringTable.DecodeText208() & System.Math.Round(ConvertTool.inch2mm(endPoint.X), 3, System.MidpointRounding.AwayFromZero).ToString & App.Resources.EncodedStringTable.DecodeText209() & System.Math.Round(ConvertTool.inch2mm(endPoint.Y), 3, System.MidpointRounding.AwayFromZero).ToString & App.Resources.EncodedStringTable.DecodeText209() & System.Math.Round(ConvertTool.inch2mm(endPoint.Z), 3, System.MidpointRounding.AwayFromZero).ToString & App.Resources.EncodedStringTable.DecodeLineSuffix()

        Return text


    End Function

    ''' <summary>
    ''' Revit accepts these document changes only inside an open transaction, and this method does
    ''' not start one.
    ''' </summary>
    Private Sub CreateModelLines(ByVal curves As System.Collections.Generic.IList(Of Autodesk.Revit.DB.Curve), ByVal doc As Autodesk.Revit.DB.Document)


        For i As Integer = 0 To curves.Count - 1

            Try

                Dim line As Autodesk.Revit.DB.Line
                Dim plane As Autodesk.Revit.DB.Plane
                Dim sketchPlane As Autodesk.Revit.DB.SketchPlane

                line = Autodesk.Revit.DB.Line.CreateBound(curves(i).GetEndPoint(1), curves(i).GetEndPoint(0))
                ' The plane passes through both endpoints and the origin. When the endpoints are
                ' collinear with the origin, no plane can be formed, and the catch skips that
                ' curve.
                plane = Autodesk.Revit.DB.Plane.CreateByThreePoints(curves(i).GetEndPoint(1), curves(i).GetEndPoint(0), New Autodesk.Revit.DB.XYZ)

                sketchPlane = Autodesk.Revit.DB.SketchPlane.Create(doc, plane)

                ' A failure on one curve is swallowed, so the remaining curves are still drawn.
                doc.Create.NewModelCurve(line, sketchPlane)

            Catch ex As Exception

            End Try


        Next


    End Sub


End Class
