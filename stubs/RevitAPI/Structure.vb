' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Autodesk.Revit.DB.Structure: analytical elements, rebar and their types. Associations and cover types are
' recorded, not computed; a rebar set's bar positions follow its layout (number and spacing along the normal).

Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.DB.Structure

    Public Enum StructuralType
        NonStructural = 0
        Beam = 1
        Brace = 2
        Column = 3
        Footing = 4
    End Enum

    ' Revit's numbers (0 is Undefined there).
    Public Enum StructuralMaterialType
        Steel = 1
        Concrete = 2
    End Enum

    Public Enum StructuralInstanceUsage
        Girder
        Purlin
    End Enum

    Public Enum RebarStyle
        Standard = 0
        StirrupTie = 1
    End Enum

    Public Enum RebarHookOrientation
        Right = -1
        Left = 1
    End Enum

    Public Enum MultiplanarOption
        IncludeOnlyPlanarCurves = 0
        IncludeAllMultiplanarCurves = 1
    End Enum

    Public Class AnalyticalElement
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class AnalyticalMember
        Inherits AnalyticalElement
        Friend Sub New()
        End Sub

        Public Shared Function Create(document As Document, curve As Curve) As AnalyticalMember
            If curve Is Nothing Then Throw New ArgumentNullException(NameOf(curve))
            Dim m As New AnalyticalMember
            m.Data("Name") = "Analytical Member"
            m.Data("Cat") = -2009662
            m.Data("Curve") = curve
            document.AddElement(m)
            Return m
        End Function
    End Class

    Public Class AnalyticalPanel
        Inherits AnalyticalElement
        Friend Sub New()
        End Sub

        Public Shared Function Create(document As Document, profile As CurveLoop) As AnalyticalPanel
            If profile Is Nothing Then Throw New ArgumentNullException(NameOf(profile))
            Dim p As New AnalyticalPanel
            p.Data("Name") = "Analytical Panel"
            p.Data("Cat") = -2009664
            p.Data("Loops") = New List(Of List(Of Curve)) From {profile.Curves.ToList()}
            document.AddElement(p)
            Return p
        End Function
    End Class

    Public Class AnalyticalToPhysicalAssociationManager
        Private ReadOnly _doc As Document

        Private Sub New(doc As Document)
            _doc = doc
        End Sub

        Public Shared Function GetAnalyticalToPhysicalAssociationManager(doc As Document) As AnalyticalToPhysicalAssociationManager
            Return New AnalyticalToPhysicalAssociationManager(doc)
        End Function

        ' One physical element per analytical element: a new association replaces the old one.
        Public Sub AddAssociation(analyticalElementId As ElementId, physicalElementId As ElementId)
            If _doc.GetElement(analyticalElementId) Is Nothing OrElse _doc.GetElement(physicalElementId) Is Nothing Then Throw New ArgumentException("The elements do not exist.")
            _doc.ModifyingDocument()
            _doc.Associations.RemoveAll(Function(p) p(0) = analyticalElementId.IntegerValue)
            _doc.Associations.Add({analyticalElementId.IntegerValue, physicalElementId.IntegerValue})
        End Sub
    End Class

    Public Class RebarHostData
        Private ReadOnly _host As Element

        Private Sub New(host As Element)
            _host = host
        End Sub

        ' Walls, floors and structural family instances can host rebar.
        Public Shared Function GetRebarHostData(host As Element) As RebarHostData
            Dim fi = TryCast(host, FamilyInstance)
            If TypeOf host Is Wall OrElse TypeOf host Is Floor OrElse (fi IsNot Nothing AndAlso fi.StructuralType <> StructuralType.NonStructural) Then Return New RebarHostData(host)
            Return Nothing
        End Function

        ' Recorded per face of the host as Cover<face index> = cover type id.
        Public Sub SetCoverType(face As Reference, coverType As RebarCoverType)
            If face Is Nothing OrElse coverType Is Nothing OrElse face.ElementIdValue <> _host.IdValue Then Throw New ArgumentException("The face is not a face of the host.")
            _host.SetVal("Cover" & face.FaceIndex, coverType.IdValue)
        End Sub
    End Class

    Public Class RebarShapeDrivenAccessor
        Private ReadOnly _rebar As Rebar

        Friend Sub New(rebar As Rebar)
            _rebar = rebar
        End Sub

        Public Sub SetLayoutAsNumberWithSpacing(numberOfBarPositions As Integer, spacing As Double, barsOnNormalSide As Boolean, includeFirstBar As Boolean, includeLastBar As Boolean)
            If numberOfBarPositions < 1 OrElse spacing < 0 Then Throw New ArgumentException("Invalid number of bars or spacing.")
            _rebar.SetVal("LayoutNumber", numberOfBarPositions)
            _rebar.SetVal("LayoutSpacing", spacing)
            _rebar.SetVal("LayoutFlags", String.Join(",", {barsOnNormalSide.ToString(), includeFirstBar.ToString(), includeLastBar.ToString()}))
        End Sub
    End Class

    Public Class Rebar
        Inherits Element
        Friend Sub New()
        End Sub

        Public Function GetShapeDrivenAccessor() As RebarShapeDrivenAccessor
            Return New RebarShapeDrivenAccessor(Me)
        End Function

        Public Function GetHostId() As ElementId
            Return IdOf("HostId")
        End Function

        ' Bars in the set: the layout's number, 1 without a layout.
        Public ReadOnly Property NumberOfBarPositions As Integer
            Get
                Return V("LayoutNumber", 1)
            End Get
        End Property

        Public ReadOnly Property MaxSpacing As Double
            Get
                Return V("LayoutSpacing", 0.0)
            End Get
        End Property

        ' Centre line of one bar of a bar made from curves: the curves moved by index x spacing along the
        ' normal (against it when the bars are not on the normal side). Hooks and bend radii are not drawn.
        Public Function GetCenterlineCurves(adjustForSelfIntersection As Boolean, suppressHooks As Boolean, suppressBendRadius As Boolean,
                                            multiplanarOption As MultiplanarOption, barPositionIndex As Integer) As IList(Of Curve)
            If barPositionIndex < 0 OrElse barPositionIndex >= NumberOfBarPositions Then Throw New ArgumentOutOfRangeException(NameOf(barPositionIndex))
            Dim curves = V(Of List(Of Curve))("Curves")
            ' A bar made by CreateFromRebarShape stores no curves, so it throws here, whereas
            ' Revit also returns the centre line of shape-driven rebar. adjustForSelfIntersection
            ' and multiplanarOption are ignored, though in Revit they change the curves returned.
            If curves Is Nothing Then Throw New InvalidOperationException("The bar is not made from curves.")
            Dim side As Double = If(V("LayoutFlags", "True").StartsWith("True"), 1, -1)
            Dim shift = V(Of XYZ)("DirNormal").Normalize() * (MaxSpacing * barPositionIndex * side)
            Return curves.Select(Function(c) c.Mapped(Function(p) p + shift)).ToList()
        End Function

        Private Shared Function Make(document As Document, barType As RebarBarType, host As Element) As Rebar
            ' The host is only checked for Nothing, not for whether it can host rebar, whereas
            ' Revit's rebar creation methods throw for a host that is not a valid rebar host.
            If barType Is Nothing OrElse host Is Nothing Then Throw New ArgumentNullException(NameOf(barType))
            Dim r As New Rebar
            r.Data("Cat") = -2009000
            r.Data("TypeId") = barType.IdValue
            r.Data("HostId") = host.IdValue
            Return r
        End Function

        Public Shared Function CreateFromCurves(doc As Document, style As RebarStyle, barType As RebarBarType, startHook As RebarHookType, endHook As RebarHookType,
                                                host As Element, norm As XYZ, curves As IList(Of Curve), startHookOrient As RebarHookOrientation,
                                                endHookOrient As RebarHookOrientation, useExistingShapeIfPossible As Boolean, createNewShape As Boolean) As Rebar
            ' The curves are only checked for being non-empty and are stored as given.
            ' useExistingShapeIfPossible and createNewShape are ignored, and no RebarShape is
            ' matched or made, unlike Revit, which picks or creates a shape for the curves
            ' according to those two flags.
            If curves Is Nothing OrElse curves.Count = 0 Then Throw New ArgumentException("No curves.")
            Dim r = Make(doc, barType, host)
            r.Data("Style") = CInt(style)
            r.Data("StartHook") = If(startHook?.IdValue, -1)
            r.Data("EndHook") = If(endHook?.IdValue, -1)
            r.Data("StartHookOrient") = CInt(startHookOrient)
            r.Data("EndHookOrient") = CInt(endHookOrient)
            r.Data("DirNormal") = norm
            r.Data("Curves") = curves.ToList()
            doc.AddElement(r)
            Return r
        End Function

        Public Shared Function CreateFromRebarShape(doc As Document, rebarShape As RebarShape, barType As RebarBarType, host As Element,
                                                    origin As XYZ, xVec As XYZ, yVec As XYZ) As Rebar
            If rebarShape Is Nothing Then Throw New ArgumentNullException(NameOf(rebarShape))
            Dim r = Make(doc, barType, host)
            r.Data("ShapeId") = rebarShape.IdValue
            For Each kv In rebarShape.Slots.Where(Function(x) x.Key.StartsWith("N:"))    ' the shape's parameters, on the bar
                r.Slots(kv.Key) = kv.Value.Clone()
            Next
            ' Origin and the two vectors are only stored, and no bar geometry is built from them,
            ' whereas Revit places the shape's bounding box at the origin along these directions.
            r.Data("Origin") = origin
            r.Data("DirX") = xVec
            r.Data("DirY") = yVec
            doc.AddElement(r)
            Return r
        End Function
    End Class

    Public Class RebarBarType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class RebarHookType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class RebarShape
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class RebarCoverType
        Inherits ElementType
        Friend Sub New()
        End Sub

        Public Property CoverDistance As Double
            Get
                Return V("CoverDistance", 0.0)
            End Get
            Set(value As Double)
                SetVal("CoverDistance", value)
            End Set
        End Property
    End Class

End Namespace
