' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Element classes of Autodesk.Revit.DB and their creation functions. Creation adds the element to the
' document (inside a transaction) and records the values the add-in reads back.

Imports Autodesk.Revit.DB.Structure

Namespace Autodesk.Revit.DB

    Public Class ProjectInfo
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class Family
        Inherits Element
        Friend Sub New()
        End Sub

        Public Function GetFamilySymbolIds() As ISet(Of ElementId)
            Return New HashSet(Of ElementId)(Doc.Elements.Values.OfType(Of FamilySymbol)().Where(Function(s) s.V("FamilyId", -1) = IdValue).Select(Function(s) s.Id))
        End Function
    End Class

    Public Class InsertableObject
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class FamilySymbol
        Inherits InsertableObject
        Friend Sub New()
        End Sub

        Public ReadOnly Property Family As Family
            Get
                Return TryCast(Doc?.GetElement(IdOf("FamilyId")), Family)
            End Get
        End Property

        Public ReadOnly Property FamilyName As String
            Get
                Return Family?.Name
            End Get
        End Property

        Public ReadOnly Property IsActive As Boolean
            Get
                Return V("Active", False)
            End Get
        End Property

        Public Sub Activate()
            If Not IsActive Then SetVal("Active", True)
        End Sub
    End Class

    Public Class Instance
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class FamilyInstance
        Inherits Instance
        Friend Sub New()
        End Sub

        Public ReadOnly Property Symbol As FamilySymbol
            Get
                Return TryCast(Doc?.GetElement(GetTypeId()), FamilySymbol)
            End Get
        End Property

        ' Curve-based: along the curve; point-based: the X axis turned by the instance's rotation.
        Public ReadOnly Property HandOrientation As XYZ
            Get
                Dim c = V(Of Curve)("Curve")
                If c IsNot Nothing Then
                    Dim d = c.GetEndPoint(1) - c.GetEndPoint(0)
                    Return New XYZ(d.X, d.Y, 0).Normalize()
                End If
                Dim r = V("Rot", 0.0)
                Return New XYZ(Math.Cos(r), Math.Sin(r), 0)
            End Get
        End Property

        Public ReadOnly Property StructuralType As StructuralType
            Get
                Return CType(V("StructuralType", 0), StructuralType)
            End Get
        End Property

        Public ReadOnly Property IsSlantedColumn As Boolean
            Get
                Dim c = V(Of Curve)("Curve")
                If StructuralType <> StructuralType.Column OrElse c Is Nothing Then Return False
                Return Math.Abs((c.GetEndPoint(1) - c.GetEndPoint(0)).Normalize().Z) < 0.999999999
            End Get
        End Property

        Public ReadOnly Property StructuralMaterialType As StructuralMaterialType
            Get
                Return CType(If(Symbol?.Family?.V("MaterialType", 0), 0), StructuralMaterialType)
            End Get
        End Property

        Public Property StructuralUsage As StructuralInstanceUsage
            Get
                Return CType(V("Usage", 0), StructuralInstanceUsage)
            End Get
            Set(value As StructuralInstanceUsage)
                SetVal("Usage", CInt(value))
            End Set
        End Property

        ' Instance parameters that the family (from its family file) gives to each instance.
        Friend Sub TakeInstanceParameters()
            Dim fam = Symbol?.Family
            If fam Is Nothing Then Return
            For Each kv In fam.Slots.Where(Function(x) x.Key.StartsWith("I:"))
                Dim k = "N:" & kv.Key.Substring(2)
                If Not Slots.ContainsKey(k) Then
                    Doc.Modifying(Me)
                    Slots(k) = kv.Value.Clone()
                End If
            Next
        End Sub

        ' Point-based columns reach from their base level (+offset) to their top level (+offset).
        Friend Overrides Function GetBox() As XYZ()
            Dim b = MyBase.GetBox()
            If b Is Nothing OrElse StructuralType <> StructuralType.Column OrElse Not Data.ContainsKey("Point") Then Return b
            Dim lv = Function(bip As BuiltInParameter) TryCast(Doc.GetElement(Parameter(bip).AsElementId()), Level)
            Dim bl = lv(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM), tl = lv(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
            If bl Is Nothing OrElse tl Is Nothing Then Return b
            Dim z0 = bl.Elevation + Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble()
            Dim z1 = tl.Elevation + Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble()
            Return {New XYZ(b(0).X, b(0).Y, Math.Min(z0, z1)), New XYZ(b(1).X, b(1).Y, Math.Max(z0, z1))}
        End Function
    End Class

    Public Class DatumPlane
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class LevelType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class GridType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class Level
        Inherits DatumPlane
        Friend Sub New()
        End Sub

        Public Property Elevation As Double
            Get
                Return V("Elevation", 0.0)
            End Get
            Set(value As Double)
                SetVal("Elevation", value)
            End Set
        End Property

        Public Shared Function Create(document As Document, elevation As Double) As Level
            Dim l As New Level
            l.Data("Name") = document.UniqueName(Of Level)("Level ")
            l.Data("Cat") = CInt(BuiltInCategory.OST_Levels)
            l.Data("Elevation") = elevation
            Dim t = document.Elements.Values.OfType(Of LevelType)().FirstOrDefault()
            If t IsNot Nothing Then l.Data("TypeId") = t.IdValue
            document.AddElement(l)
            Return l
        End Function
    End Class

    Public Class Grid
        Inherits DatumPlane
        Friend Sub New()
        End Sub

        Public ReadOnly Property Curve As Curve
            Get
                Return V(Of Curve)("Curve")
            End Get
        End Property

        Public Shared Function Create(document As Document, line As Line) As Grid
            If line Is Nothing Then Throw New ArgumentNullException(NameOf(line))
            Dim g As New Grid
            g.Data("Name") = document.UniqueName(Of Grid)("")
            g.Data("Cat") = CInt(BuiltInCategory.OST_Grids)
            g.Data("Curve") = line
            Dim t = document.Elements.Values.OfType(Of GridType)().FirstOrDefault()
            If t IsNot Nothing Then g.Data("TypeId") = t.IdValue
            document.AddElement(g)
            Return g
        End Function

        Public Sub SetVerticalExtents(bottom As Double, top As Double)
            If bottom >= top Then Throw New ArgumentException("The bottom must be below the top.")
            SetVal("ExtentBottom", bottom)
            SetVal("ExtentTop", top)
        End Sub
    End Class

    Public Class Material
        Inherits Element
        Friend Sub New()
        End Sub

        Public Shared Function Create(document As Document, name As String) As ElementId
            Dim m As New Material
            If String.IsNullOrEmpty(name) OrElse document.NameTaken(m, name) Then Throw New ArgumentException("The name is empty or already in use: " & name)
            m.Data("Name") = name
            m.Data("Cat") = CInt(BuiltInCategory.OST_Materials)
            document.AddElement(m)
            Return m.Id
        End Function

        Public Function Duplicate(name As String) As Material
            Return DirectCast(CopyAs(name), Material)
        End Function

        Public WriteOnly Property Color As Color
            Set(value As Color)
                ' These colours can only be set here, and each is stored as one RGB integer.
                ' Revit's Material lets the same colour properties be read back as well.
                SetVal("Color", value.ToRgb())
            End Set
        End Property

        Public WriteOnly Property SurfaceForegroundPatternColor As Color
            Set(value As Color)
                SetVal("SurfaceColor", value.ToRgb())
            End Set
        End Property

        Public WriteOnly Property CutForegroundPatternColor As Color
            Set(value As Color)
                SetVal("CutColor", value.ToRgb())
            End Set
        End Property

        Public Property MaterialCategory As String
            Get
                Return V(Of String)("MaterialCategory", "")
            End Get
            Set(value As String)
                SetVal("MaterialCategory", value)
            End Set
        End Property

        Public Property MaterialClass As String
            Get
                Return V(Of String)("MaterialClass", "")
            End Get
            Set(value As String)
                SetVal("MaterialClass", value)
            End Set
        End Property

        Public Property StructuralAssetId As ElementId
            Get
                Return IdOf("StructuralAssetId")
            End Get
            Set(value As ElementId)
                SetVal("StructuralAssetId", value.IntegerValue)
            End Set
        End Property
    End Class

    Public Class HostObject
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class HostObjAttributes
        Inherits ElementType
        Friend Sub New()
        End Sub

        Public Function GetCompoundStructure() As CompoundStructure
            Dim t = V(Of String)("Structure")
            Return If(t Is Nothing, Nothing, CompoundStructure.Parse(t))
        End Function

        Public Sub SetCompoundStructure(compoundStructure As CompoundStructure)
            SetVal("Structure", compoundStructure?.ToText())
        End Sub

        Friend ReadOnly Property Thickness As Double
            Get
                Dim cs = GetCompoundStructure()
                Return If(cs Is Nothing, 0.0, cs.Layers.Sum(Function(l) l.Width))
            End Get
        End Property
    End Class

    Public Class WallType
        Inherits HostObjAttributes
        Friend Sub New()
        End Sub

        Public ReadOnly Property Kind As WallKind
            Get
                Return CType(V("Kind", 0), WallKind)
            End Get
        End Property
    End Class

    Public Class FloorType
        Inherits HostObjAttributes
        Friend Sub New()
        End Sub

        Public ReadOnly Property IsFoundationSlab As Boolean
            Get
                Return V("FoundationSlab", False)
            End Get
        End Property
    End Class

    ' Layers as function, width (feet) and material id; kept on the type as text (see ToText).
    Public Class CompoundStructure
        Friend Class Layer
            Friend FunctionValue As Integer, Width As Double, MaterialId As Integer
        End Class

        Friend ReadOnly Layers As New List(Of Layer)
        Friend SampleHeight As Double

        Friend Sub New()
        End Sub

        Public Property EndCap As EndCapCondition
        Public Property StructuralMaterialIndex As Integer

        Public Shared Function CreateSingleLayerCompoundStructure(layerFunction As MaterialFunctionAssignment, width As Double, materialId As ElementId) As CompoundStructure
            If width <= 0 Then Throw New ArgumentException("The width must be positive.")
            Dim cs As New CompoundStructure
            cs.Layers.Add(New Layer With {.FunctionValue = layerFunction, .Width = width, .MaterialId = materialId.IntegerValue})
            Return cs
        End Function

        Public Shared Function CreateSingleLayerCompoundStructure(sampleHeight As Double, layerFunction As MaterialFunctionAssignment, width As Double, materialId As ElementId) As CompoundStructure
            Dim cs = CreateSingleLayerCompoundStructure(layerFunction, width, materialId)
            cs.SampleHeight = sampleHeight
            Return cs
        End Function

        Public Function GetLayerWidth(layerIdx As Integer) As Double
            Return Layers(layerIdx).Width
        End Function

        Public Function GetMaterialId(layerIdx As Integer) As ElementId
            Return New ElementId(Layers(layerIdx).MaterialId)
        End Function

        ' "endcap;structuralIndex;sampleHeight;function,width,material;..."
        Friend Function ToText() As String
            Return String.Join(";", {CInt(EndCap).ToString(), StructuralMaterialIndex.ToString(), Curve.Fmt(SampleHeight)}.Concat(
                Layers.Select(Function(l) l.FunctionValue & "," & Curve.Fmt(l.Width) & "," & l.MaterialId)))
        End Function

        Friend Shared Function Parse(text As String) As CompoundStructure
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim p = text.Split(";"c)
            Dim cs As New CompoundStructure With {.EndCap = CType(CInt(p(0)), EndCapCondition), .StructuralMaterialIndex = CInt(p(1)), .SampleHeight = Double.Parse(p(2), inv)}
            For Each s In p.Skip(3)
                Dim f = s.Split(","c)
                cs.Layers.Add(New Layer With {.FunctionValue = CInt(f(0)), .Width = Double.Parse(f(1), inv), .MaterialId = CInt(f(2))})
            Next
            Return cs
        End Function
    End Class

    Public Class Wall
        Inherits HostObject
        Friend Sub New()
        End Sub

        Public ReadOnly Property WallType As WallType
            Get
                Return TryCast(Doc.GetElement(GetTypeId()), WallType)
            End Get
        End Property

        ' A wall from a closed vertical profile: its location line is the profile's base, its height the
        ' profile's height.
        Public Shared Function Create(document As Document, profile As IList(Of Curve), wallTypeId As ElementId, levelId As ElementId, structural As Boolean) As Wall
            ' Revit requires the profile to form a closed loop in a vertical plane; this stub only
            ' checks that there are at least three curves. The location line joins the two profile
            ' end points that are farthest apart in plan, placed at the lowest Z. For example, a
            ' rectangular profile from (0,0,1) to (5,0,4) gives the line (0,0,1)-(5,0,1), a height
            ' of 3 and a base offset of 1 minus the level's elevation.
            Dim lvl = TryCast(document.GetElement(levelId), Level)
            If Not TypeOf document.GetElement(wallTypeId) Is WallType OrElse lvl Is Nothing Then Throw New ArgumentException("Invalid wall type or level.")
            If profile Is Nothing OrElse profile.Count < 3 Then Throw New ArgumentException("The profile needs at least three curves.")
            Dim pts = profile.SelectMany(Function(c) {c.GetEndPoint(0), c.GetEndPoint(1)}).ToList()
            Dim z0 = pts.Min(Function(p) p.Z), z1 = pts.Max(Function(p) p.Z)
            Dim a As XYZ = pts(0), b As XYZ = pts(0)
            For Each p In pts
                For Each q In pts
                    If New XYZ(p.X - q.X, p.Y - q.Y, 0).GetLength() > New XYZ(a.X - b.X, a.Y - b.Y, 0).GetLength() Then a = p : b = q
                Next
            Next
            Dim w As New Wall
            w.Data("Cat") = CInt(BuiltInCategory.OST_Walls)
            w.Data("TypeId") = wallTypeId.IntegerValue
            w.Data("LevelId") = levelId.IntegerValue
            w.Data("Structural") = structural
            w.Data("Profile") = profile.ToList()
            w.Data("Curve") = Line.CreateBound(New XYZ(a.X, a.Y, z0), New XYZ(b.X, b.Y, z0))
            document.AddElement(w)
            w.InitParam(BuiltInParameter.WALL_BASE_CONSTRAINT, levelId.IntegerValue)
            w.InitParam(BuiltInParameter.WALL_BASE_OFFSET, z0 - lvl.Elevation)
            w.InitParam(BuiltInParameter.WALL_USER_HEIGHT_PARAM, z1 - z0)
            w.InitParam(BuiltInParameter.WALL_HEIGHT_TYPE, -1)
            Return w
        End Function
    End Class

    Public Class CeilingAndFloor
        Inherits HostObject
        Friend Sub New()
        End Sub
    End Class

    Public Class Floor
        Inherits CeilingAndFloor
        Friend Sub New()
        End Sub

        Public Property FloorType As FloorType
            Get
                Return TryCast(Doc.GetElement(GetTypeId()), FloorType)
            End Get
            Set(value As FloorType)
                ChangeTypeId(value.Id)
            End Set
        End Property

        ' The boundary becomes sketch lines (ModelLine elements owned by the floor, deleted with it).
        Public Shared Function Create(document As Document, profile As IList(Of CurveLoop), floorTypeId As ElementId, levelId As ElementId,
                                      isStructural As Boolean, slopeArrow As Line, slope As Double) As Floor
            ' Revit also rejects boundary loops that are open or that cross each other; this stub
            ' only refuses an empty list of loops.
            Dim ft = TryCast(document.GetElement(floorTypeId), FloorType)
            If ft Is Nothing OrElse Not TypeOf document.GetElement(levelId) Is Level Then Throw New ArgumentException("Invalid floor type or level.")
            If profile Is Nothing OrElse profile.Count = 0 Then Throw New ArgumentException("The profile is empty.")
            Dim f As New Floor
            f.Data("Cat") = ft.V("Cat", CInt(BuiltInCategory.OST_Floors))
            f.Data("TypeId") = floorTypeId.IntegerValue
            f.Data("LevelId") = levelId.IntegerValue
            f.Data("Structural") = isStructural
            f.Data("Loops") = profile.Select(Function(l) l.Curves.ToList()).ToList()
            If slopeArrow IsNot Nothing Then f.Data("SlopeArrow") = slopeArrow : f.Data("Slope") = slope
            document.AddElement(f)
            f.InitParam(BuiltInParameter.LEVEL_PARAM, levelId.IntegerValue)
            f.InitParam(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, 0.0)
            For Each c In profile.SelectMany(Function(l) l.Curves)
                Dim ml As ModelCurve = If(TypeOf c Is Line, New ModelLine, New ModelCurve)
                ml.Data("Curve") = c
                ml.Data("OwnerId") = f.IdValue
                document.AddElement(ml)
            Next
            Return f
        End Function

        Friend ReadOnly Property TopElevation As Double
            Get
                Return If(TryCast(Doc.GetElement(LevelId), Level)?.Elevation, 0.0) + Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()
            End Get
        End Property

        ' The point straight above or below on the top face, or Nothing outside the boundary (or in a hole).
        Public Function GetVerticalProjectionPoint(point As XYZ, faceToProject As FloorFace) As XYZ
            ' faceToProject and any slope arrow are ignored, unlike Revit, which projects onto the
            ' chosen face. The point is always placed at TopElevation, the level's elevation plus
            ' the height-above-level offset. A point counts as inside when an odd number of loops
            ' contain it, so a point in a hole of the outer loop (two loops) gives Nothing. An arc
            ' enters the test only as its three tessellated points.
            Dim loops = V(Of List(Of List(Of Curve)))("Loops")
            Dim inside = loops.Where(Function(l) IsInside(l.SelectMany(Function(c) c.Tessellate().Take(c.Tessellate().Count - 1)).ToList(), point)).Count() Mod 2 = 1
            Return If(inside, New XYZ(point.X, point.Y, TopElevation), Nothing)
        End Function

        Private Shared Function IsInside(poly As List(Of XYZ), p As XYZ) As Boolean
            Dim c As Boolean = False
            For i As Integer = 0 To poly.Count - 1
                Dim a = poly(i), b = poly((i + 1) Mod poly.Count)
                If (a.Y > p.Y) <> (b.Y > p.Y) AndAlso p.X < (b.X - a.X) * (p.Y - a.Y) / (b.Y - a.Y) + a.X Then c = Not c
            Next
            Return c
        End Function

        ' The boundary's plan extent, from the top face down by the type's thickness.
        Friend Overrides Function GetBox() As XYZ()
            Dim b = MyBase.GetBox()
            Dim top = TopElevation
            Return {New XYZ(b(0).X, b(0).Y, top - If(FloorType?.Thickness, 0.0)), New XYZ(b(1).X, b(1).Y, top)}
        End Function
    End Class

    Public Class Group
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class GroupType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class CurveElement
        Inherits Element
        Friend Sub New()
        End Sub

        Public ReadOnly Property GeometryCurve As Curve
            Get
                Return V(Of Curve)("Curve")
            End Get
        End Property

        ' Curve elements of the same sketch (same owner) that touch this one's end 0 or 1.
        Public Function GetAdjoinedCurveElements(end1 As Integer) As ISet(Of ElementId)
            ' Revit reports the curves actually joined at that end. This stub instead takes every
            ' other curve element with the same OwnerId whose start or end lies within
            ' Curve.ShortTolerance of this end. As a result, curves with no owner (-1) are all
            ' treated as one sketch.
            Dim p = GeometryCurve.GetEndPoint(end1)
            Dim owner = V("OwnerId", -1)
            Return New HashSet(Of ElementId)(Doc.Elements.Values.OfType(Of CurveElement)().Where(Function(c) c IsNot Me AndAlso c.V("OwnerId", -1) = owner AndAlso
                (c.GeometryCurve.GetEndPoint(0).DistanceTo(p) <= Curve.ShortTolerance OrElse c.GeometryCurve.GetEndPoint(1).DistanceTo(p) <= Curve.ShortTolerance)).Select(Function(c) c.Id))
        End Function
    End Class

    Public Class ModelCurve
        Inherits CurveElement
        Friend Sub New()
        End Sub
    End Class

    Public Class ModelLine
        Inherits ModelCurve
        Friend Sub New()
        End Sub
    End Class

    Public Class View
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    Public Class ViewSheet
        Inherits View
        Friend Sub New()
        End Sub
    End Class

    Public Class ViewFamilyType
        Inherits ElementType
        Friend Sub New()
        End Sub

        Public ReadOnly Property ViewFamily As ViewFamily
            Get
                Return CType(V("ViewFamily", 0), ViewFamily)
            End Get
        End Property
    End Class

    Public Class ViewPlan
        Inherits View
        Friend Sub New()
        End Sub

        ' The plan takes the level's name (with a number added when that name is taken).
        Public Shared Function Create(document As Document, viewFamilyTypeId As ElementId, levelId As ElementId) As ViewPlan
            Dim vt = TryCast(document.GetElement(viewFamilyTypeId), ViewFamilyType)
            Dim lvl = TryCast(document.GetElement(levelId), Level)
            If vt Is Nothing OrElse lvl Is Nothing OrElse (vt.ViewFamily <> ViewFamily.FloorPlan AndAlso vt.ViewFamily <> ViewFamily.StructuralPlan) Then
                Throw New ArgumentException("Invalid plan view type or level.")
            End If
            Dim v As New ViewPlan
            Dim n = lvl.Name, i = 1
            While document.NameTaken(v, n)
                n = lvl.Name & "(" & i & ")" : i += 1
            End While
            v.Data("Name") = n
            v.Data("TypeId") = viewFamilyTypeId.IntegerValue
            v.Data("LevelId") = levelId.IntegerValue
            document.AddElement(v)
            Return v
        End Function
    End Class

    Public Class SketchPlane
        Inherits Element
        Friend Sub New()
        End Sub

        Public Shared Function Create(document As Document, plane As Plane) As SketchPlane
            Dim s As New SketchPlane
            s.Data("Name") = "SketchPlane"
            s.Data("Origin") = plane.Origin
            s.Data("DirNormal") = plane.Normal
            document.AddElement(s)
            Return s
        End Function
    End Class

    Public Class Opening
        Inherits Element
        Friend Sub New()
        End Sub

        Public ReadOnly Property Host As Element
            Get
                Return Doc.GetElement(IdOf("HostId"))
            End Get
        End Property
    End Class

End Namespace
