' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Geometry of Autodesk.Revit.DB: curves, loops, planes and the box solids that Element.Geometry gives.

Namespace Autodesk.Revit.DB

    Public MustInherit Class GeometryObject
    End Class

    Public MustInherit Class Curve
        Inherits GeometryObject

        ' Shortest curve Revit accepts (feet); Application.ShortCurveTolerance answers the same value.
        Friend Const ShortTolerance As Double = 0.0025602645572916664

        Friend MustOverride ReadOnly Property Points As XYZ()
        Friend MustOverride Function Mapped(f As Func(Of XYZ, XYZ)) As Curve

        Public Function GetEndPoint(index As Integer) As XYZ
            If index < 0 OrElse index > 1 Then Throw New ArgumentOutOfRangeException(NameOf(index))
            Return If(index = 0, Points(0), Points(1))
        End Function

        Public Overridable Function Tessellate() As IList(Of XYZ)
            Return New List(Of XYZ) From {Points(0), Points(1)}
        End Function

        ' Text form used by the document file: L or A followed by the defining points.
        Friend Function ToText() As String
            Return If(TypeOf Me Is Arc, "A", "L") & String.Join(",", Points.Select(Function(p) Fmt(p.X) & "," & Fmt(p.Y) & "," & Fmt(p.Z)))
        End Function

        Friend Shared Function Parse(text As String) As Curve
            Dim n = text.Substring(1).Split(","c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
            Dim pts As New List(Of XYZ)
            For i As Integer = 0 To n.Length - 3 Step 3
                pts.Add(New XYZ(n(i), n(i + 1), n(i + 2)))
            Next
            If text.StartsWith("A") Then Return New Arc(pts(0), pts(1), pts(2))
            Return New Line(pts(0), pts(1))
        End Function

        Friend Shared Function Fmt(v As Double) As String
            Return v.ToString("R", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class Line
        Inherits Curve
        Private ReadOnly _p() As XYZ

        Friend Sub New(p0 As XYZ, p1 As XYZ)
            _p = {p0, p1}
        End Sub

        Public Shared Function CreateBound(endpoint1 As XYZ, endpoint2 As XYZ) As Line
            If endpoint1.DistanceTo(endpoint2) <= ShortTolerance Then Throw New ArgumentException("Curve length is too small for Revit's tolerance.")
            Return New Line(endpoint1, endpoint2)
        End Function

        Friend Overrides ReadOnly Property Points As XYZ()
            Get
                Return _p
            End Get
        End Property

        Friend Overrides Function Mapped(f As Func(Of XYZ, XYZ)) As Curve
            Return New Line(f(_p(0)), f(_p(1)))
        End Function
    End Class

    ' Arc through start, end and a point on the arc. The stand-in never makes one; documents may hold them.
    Public Class Arc
        Inherits Curve
        Private ReadOnly _p() As XYZ

        Friend Sub New(p0 As XYZ, p1 As XYZ, onArc As XYZ)
            _p = {p0, p1, onArc}
        End Sub

        Friend Overrides ReadOnly Property Points As XYZ()
            Get
                Return _p
            End Get
        End Property

        ''' <summary>
        ''' Revit tessellates an arc into many points along it. This stub returns only the start,
        ''' the stored point on the arc and the end, so an arc comes back as two chords.
        ''' </summary>
        Public Overrides Function Tessellate() As IList(Of XYZ)
            Return New List(Of XYZ) From {_p(0), _p(2), _p(1)}
        End Function

        Friend Overrides Function Mapped(f As Func(Of XYZ, XYZ)) As Curve
            Return New Arc(f(_p(0)), f(_p(1)), f(_p(2)))
        End Function
    End Class

    Public Class CurveLoop
        Implements IEnumerable(Of Curve)
        Friend ReadOnly Curves As List(Of Curve)

        Friend Sub New(curves As IEnumerable(Of Curve))
            Me.Curves = curves.ToList()
        End Sub

        ' The curves must follow each other end to start.
        Public Shared Function Create(curves As IList(Of Curve)) As CurveLoop
            For i As Integer = 0 To curves.Count - 2
                If curves(i).GetEndPoint(1).DistanceTo(curves(i + 1).GetEndPoint(0)) > Curve.ShortTolerance Then
                    Throw New ArgumentException("The curves are not contiguous.")
                End If
            Next
            Return New CurveLoop(curves)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Curve) Implements IEnumerable(Of Curve).GetEnumerator
            Return Curves.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class CurveArray
        Friend ReadOnly Items As New List(Of Curve)

        Public Sub Append(curve As Curve)
            Items.Add(curve)
        End Sub
    End Class

    Public Class Plane
        Inherits GeometryObject
        Friend ReadOnly Origin, Normal As XYZ

        Friend Sub New(origin As XYZ, normal As XYZ)
            Me.Origin = origin : Me.Normal = normal
        End Sub

        Public Shared Function CreateByThreePoints(point1 As XYZ, point2 As XYZ, point3 As XYZ) As Plane
            Dim n As XYZ = (point2 - point1).CrossProduct(point3 - point1)
            If n.GetLength() < 0.000000001 Then Throw New ArgumentException("The points are collinear.")
            Return New Plane(point1, n.Normalize())
        End Function
    End Class

    Public Class Reference
        Friend ReadOnly ElementIdValue, FaceIndex As Integer

        Friend Sub New(elementId As Integer, faceIndex As Integer)
            ElementIdValue = elementId : Me.FaceIndex = faceIndex
        End Sub
    End Class

    Public MustInherit Class Face
        Inherits GeometryObject
        Private ReadOnly _ref As Reference

        Friend Sub New(ref As Reference)
            _ref = ref
        End Sub

        Public ReadOnly Property Reference As Reference
            Get
                Return _ref
            End Get
        End Property
    End Class

    Public Class PlanarFace
        Inherits Face

        Friend Sub New(ref As Reference)
            MyBase.New(ref)
        End Sub
    End Class

    Public Class FaceArray
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Face)

        Public ReadOnly Property Size As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ' A box solid: six planar faces (bottom, top, and the four sides); references when asked for.
    Public Class Solid
        Inherits GeometryObject
        Private ReadOnly _faces As New FaceArray

        ''' <summary>
        ''' Unlike Revit's PlanarFace, these faces have no normal, origin, edges or area. Each
        ''' carries only a Reference made of the element id and a face index from 0 to 5, or Nothing
        ''' when withReferences is False.
        ''' </summary>
        Friend Sub New(elementId As Integer, withReferences As Boolean)
            For i As Integer = 0 To 5
                _faces.Items.Add(New PlanarFace(If(withReferences, New Reference(elementId, i), Nothing)))
            Next
        End Sub

        Public ReadOnly Property Faces As FaceArray
            Get
                Return _faces
            End Get
        End Property
    End Class

    Public Class GeometryElement
        Inherits GeometryObject
        Implements IEnumerable(Of GeometryObject)
        Friend ReadOnly Items As New List(Of GeometryObject)

        Public Function GetEnumerator() As IEnumerator(Of GeometryObject) Implements IEnumerable(Of GeometryObject).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class GeometryInstance
        Inherits GeometryObject
        Private ReadOnly _symbolGeometry As GeometryElement

        Friend Sub New(symbolGeometry As GeometryElement)
            _symbolGeometry = symbolGeometry
        End Sub

        Public ReadOnly Property SymbolGeometry As GeometryElement
            Get
                Return _symbolGeometry
            End Get
        End Property
    End Class

End Namespace
