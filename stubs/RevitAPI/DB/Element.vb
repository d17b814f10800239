' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Element: every element keeps its state in two tables (Data: name, category, type, level, host, geometry,
' class-specific values; Slots: parameter values), so that transactions can restore it and documents can be
' saved without per-class code. Data values are never changed in place (XYZ and curves are immutable, lists
' are replaced), which is what lets a transaction keep a shallow copy.
' Data keys that hold element ids (TypeId, LevelId, HostId, FamilyId, GroupId, OwnerId) make an element
' depend on another: deleting that one deletes this one too. Keys starting with "Dir" hold directions
' (rotated, never moved).

Namespace Autodesk.Revit.DB

    ''' <summary>
    ''' Element state lives in two dictionaries, Data and Slots. Parameter slots are keyed by
    ''' prefix: "B:" built-in slots are made on first request, and "S:" shared-parameter slots are
    ''' added or dropped to match the document's bindings whenever the visible keys are gathered.
    ''' Keys starting with "I:" are left out of Parameters, LookupParameter and GetParameters. Moves
    ''' and rotations rewrite every point-bearing Data value through MapValue, and GetBox gathers
    ''' those same points. Changes go through Doc.Modifying before Data or a slot is touched.
    ''' </summary>
    Public Class Element
        Friend Doc As Document
        Friend IdValue As Integer = -1
        Friend Data As New Dictionary(Of String, Object)
        Friend Slots As New Dictionary(Of String, ParamSlot)
        Friend Shared ReadOnly DependencyKeys As String() = {"TypeId", "LevelId", "HostId", "FamilyId", "GroupId", "OwnerId"}

        Friend Sub New()
        End Sub

        Friend Function V(Of T)(key As String, Optional defaultValue As T = Nothing) As T
            Dim o As Object = Nothing
            Return If(Data.TryGetValue(key, o), CType(o, T), defaultValue)
        End Function

        Friend Function IdOf(key As String) As ElementId
            Return New ElementId(V(key, -1))
        End Function

        Friend Sub SetVal(key As String, value As Object)
            Doc?.Modifying(Me)
            If value Is Nothing Then Data.Remove(key) Else Data(key) = value
        End Sub

        Friend Function GetSlot(key As String) As ParamSlot
            Dim s As ParamSlot = Nothing
            If Slots.TryGetValue(key, s) Then Return s
            If key.StartsWith("B:") Then
                s = ParamSlot.ForBuiltIn(CInt(key.Substring(2)))
                Slots(key) = s
                Return s
            End If
            EnsureBound()
            If Slots.TryGetValue(key, s) Then Return s
            Throw New InvalidOperationException("The parameter is no longer part of the element.")
        End Function

        Friend Sub SetSlotValue(key As String, value As Object, storage As StorageType)
            Dim s = GetSlot(key)
            Doc?.Modifying(Me)
            s = Slots(key)
            If s.Storage = StorageType.None Then
                s.Storage = storage
                s.Def = New InternalDefinition(s.Def.NameText, If(storage = StorageType.String, SpecTypeId.String.Text, If(storage = StorageType.ElementId, Nothing, SpecTypeId.Number)))
            End If
            s.Value = value
        End Sub

        ' Sets a built-in parameter while the element is made.
        Friend Sub InitParam(bip As BuiltInParameter, value As Object)
            Dim s = GetSlot("B:" & CInt(bip))
            s.Value = value
        End Sub

        ' Shared parameters bound to this element's category show up on first use (instance bindings on
        ' instances, type bindings on types) and go when their binding goes.
        Friend Sub EnsureBound()
            If Doc Is Nothing Then Return
            Dim cat As Integer = V("Cat", 0)
            Dim bound = Doc.Bindings.Where(Function(b) b.Binding.CategoryIds.Contains(cat) AndAlso (TypeOf b.Binding Is TypeBinding) = (TypeOf Me Is ElementType)).ToList()
            For Each k In Slots.Keys.Where(Function(x) x.StartsWith("S:") AndAlso Not bound.Any(Function(b) "S:" & b.Def.GuidValue.ToString() = x)).ToList()
                Slots.Remove(k)
            Next
            For Each b In bound
                Dim k = "S:" & b.Def.GuidValue.ToString()
                If Not Slots.ContainsKey(k) Then Slots(k) = New ParamSlot(b.Def, SpecTypeId.StorageOf(b.Def.Spec), False, Nothing)
            Next
        End Sub

        Private Function VisibleKeys() As List(Of String)
            EnsureBound()
            Return Slots.Keys.Where(Function(k) Not k.StartsWith("I:")).ToList()
        End Function

        ' Copy of this element under a new name, added to the document (types and materials).
        Friend Function CopyAs(name As String) As Element
            If Doc Is Nothing Then Throw New InvalidOperationException("The element is not in a document.")
            If String.IsNullOrEmpty(name) OrElse Doc.NameTaken(Me, name) Then Throw New ArgumentException("The name is empty or already in use: " & name)
            Dim c = DirectCast(Activator.CreateInstance(Me.GetType(), True), Element)
            For Each kv In Data
                c.Data(kv.Key) = kv.Value
            Next
            For Each kv In Slots
                c.Slots(kv.Key) = kv.Value.Clone()
            Next
            c.Data("Name") = name
            Doc.AddElement(c)
            Return c
        End Function

        Public ReadOnly Property Id As ElementId
            Get
                Return New ElementId(IdValue)
            End Get
        End Property

        ' False once the element has left its document (deleted, or deleted along with one it depends on).
        Public ReadOnly Property IsValidObject As Boolean
            Get
                Return Doc IsNot Nothing AndAlso Doc.GetElement(Id) Is Me
            End Get
        End Property

        ' Elements without a name of their own (walls, floors, family instances, rebar, ...) answer their type's name.
        Public Property Name As String
            Get
                If Data.ContainsKey("Name") OrElse Not Data.ContainsKey("TypeId") OrElse Doc Is Nothing Then Return V(Of String)("Name", "")
                Return If(Doc.GetElement(GetTypeId())?.Name, "")
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Throw New ArgumentException("The name is empty.")
                If Doc IsNot Nothing AndAlso Doc.NameTaken(Me, value) Then Throw New ArgumentException("The name is already in use: " & value)
                SetVal("Name", value)
            End Set
        End Property

        Public ReadOnly Property Category As Category
            Get
                Return If(Data.ContainsKey("Cat"), Category.Find(V(Of Integer)("Cat")), Nothing)
            End Get
        End Property

        Public ReadOnly Property Parameters As ParameterSet
            Get
                Dim ps As New ParameterSet
                ps.Items.AddRange(VisibleKeys().Select(Function(k) New Parameter(Me, k)))
                Return ps
            End Get
        End Property

        Public ReadOnly Property Parameter(parameterId As BuiltInParameter) As Parameter
            Get
                Dim k = "B:" & CInt(parameterId)
                GetSlot(k)
                Return New Parameter(Me, k)
            End Get
        End Property

        Public ReadOnly Property Location As Location
            Get
                If Data.ContainsKey("Point") Then Return New LocationPoint(Me)
                If Data.ContainsKey("Curve") Then Return New LocationCurve(Me)
                Return New Location(Me)
            End Get
        End Property

        Public ReadOnly Property LevelId As ElementId
            Get
                Return IdOf("LevelId")
            End Get
        End Property

        Public ReadOnly Property GroupId As ElementId
            Get
                Return IdOf("GroupId")
            End Get
        End Property

        ' A box solid around the element's geometry (family instances: inside a GeometryInstance).
        Public ReadOnly Property Geometry(options As Options) As GeometryElement
            Get
                If GetBox() Is Nothing Then Return Nothing
                Dim ge As New GeometryElement
                ge.Items.Add(New Solid(IdValue, options IsNot Nothing AndAlso options.ComputeReferences))
                If Not TypeOf Me Is FamilyInstance Then Return ge
                Dim outer As New GeometryElement
                outer.Items.Add(New GeometryInstance(ge))
                Return outer
            End Get
        End Property

        Public Function LookupParameter(name As String) As Parameter
            Dim k = VisibleKeys().FirstOrDefault(Function(x) Slots(x).Def.NameText = name)
            Return If(k Is Nothing, Nothing, New Parameter(Me, k))
        End Function

        Public Function GetParameters(name As String) As IList(Of Parameter)
            Return VisibleKeys().Where(Function(x) Slots(x).Def.NameText = name).Select(Function(x) New Parameter(Me, x)).ToList()
        End Function

        ' Types this element may take: symbols of the same family, or types of the same class.
        Public Function GetValidTypes() As ICollection(Of ElementId)
            Dim t = Doc?.GetElement(GetTypeId())
            If t Is Nothing Then Return New List(Of ElementId)
            Return Doc.Elements.Values.Where(Function(e) e.GetType() Is t.GetType() AndAlso
                (Not TypeOf t Is FamilySymbol OrElse e.V("FamilyId", -1) = t.V("FamilyId", -1))).Select(Function(e) e.Id).ToList()
        End Function

        Public Function ChangeTypeId(typeId As ElementId) As ElementId
            Dim t = Doc.GetElement(typeId)
            If Not TypeOf t Is ElementType Then Throw New ArgumentException("Not a type: " & typeId.ToString())
            SetVal("TypeId", typeId.IntegerValue)
            If TypeOf t Is FamilySymbol Then DirectCast(Me, FamilyInstance).TakeInstanceParameters()
            Return Id
        End Function

        Public Function GetTypeId() As ElementId
            Return IdOf("TypeId")
        End Function

        ' Axis-aligned box of the element's geometry, or Nothing.
        Friend Overridable Function GetBox() As XYZ()
            Dim pts As New List(Of XYZ)
            For Each kv In Data
                If Not kv.Key.StartsWith("Dir") Then MapValue(kv.Value, Function(p)
                                                                           pts.Add(p)
                                                                           Return p
                                                                       End Function)
            Next
            If pts.Count = 0 Then Return Nothing
            Return {New XYZ(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Min(Function(p) p.Z)),
                    New XYZ(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), pts.Max(Function(p) p.Z))}
        End Function

        Friend Shared Function MapValue(v As Object, f As Func(Of XYZ, XYZ)) As Object
            If TypeOf v Is XYZ Then Return f(DirectCast(v, XYZ))
            If TypeOf v Is Curve Then Return DirectCast(v, Curve).Mapped(f)
            If TypeOf v Is List(Of Curve) Then Return DirectCast(v, List(Of Curve)).Select(Function(c) c.Mapped(f)).ToList()
            If TypeOf v Is List(Of List(Of Curve)) Then
                Return DirectCast(v, List(Of List(Of Curve))).Select(Function(l) l.Select(Function(c) c.Mapped(f)).ToList()).ToList()
            End If
            Return v
        End Function

        Friend Sub MoveBy(translation As XYZ)
            Doc?.Modifying(Me)
            For Each k In Data.Keys.Where(Function(x) Not x.StartsWith("Dir")).ToList()
                Data(k) = MapValue(Data(k), Function(p) p + translation)
            Next
        End Sub

        ' Rotation about an axis; a vertical axis also turns the element's own angle (Rot).
        Friend Sub RotateBy(origin As XYZ, axis As XYZ, angle As Double)
            Doc?.Modifying(Me)
            For Each k In Data.Keys.ToList()
                Dim o As XYZ = If(k.StartsWith("Dir"), New XYZ(0, 0, 0), origin)
                Data(k) = MapValue(Data(k), Function(p) p.RotatedAbout(o, axis, angle))
            Next
            Dim n = axis.Normalize()
            If Math.Abs(Math.Abs(n.Z) - 1) < 0.000000001 Then Data("Rot") = V("Rot", 0.0) + angle * Math.Sign(n.Z)
        End Sub
    End Class

    Public Class ElementType
        Inherits Element

        Friend Sub New()
        End Sub

        Public Function Duplicate(name As String) As ElementType
            Dim c = DirectCast(CopyAs(name), ElementType)
            If TypeOf c Is FamilySymbol Then c.Data("Active") = False
            Return c
        End Function
    End Class

    Public Class ElementSet
        Implements IEnumerable
        Private ReadOnly _items As New List(Of Element)

        Public ReadOnly Property Size As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function Insert(element As Element) As Boolean
            If element Is Nothing OrElse _items.Contains(element) Then Return False
            _items.Add(element)
            Return True
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Location
        Friend ReadOnly Owner As Element

        Friend Sub New(owner As Element)
            Me.Owner = owner
        End Sub

        ''' <summary>
        ''' This stub always returns True and never refuses a move, unlike Revit's Location.Move,
        ''' which reports whether the element was moved.
        ''' </summary>
        Public Function Move(translation As XYZ) As Boolean
            Owner.MoveBy(translation)
            Return True
        End Function

        ''' <summary>
        ''' Apart from the null check, this stub always returns True, unlike Revit's
        ''' Location.Rotate, which reports whether the element was rotated.
        ''' </summary>
        Public Function Rotate(axis As Line, angle As Double) As Boolean
            If axis Is Nothing Then Throw New ArgumentNullException(NameOf(axis))
            Owner.RotateBy(axis.GetEndPoint(0), axis.GetEndPoint(1) - axis.GetEndPoint(0), angle)
            Return True
        End Function
    End Class

    Public Class LocationPoint
        Inherits Location

        Friend Sub New(owner As Element)
            MyBase.New(owner)
        End Sub

        Public ReadOnly Property Point As XYZ
            Get
                Return Owner.V(Of XYZ)("Point")
            End Get
        End Property
    End Class

    Public Class LocationCurve
        Inherits Location

        Friend Sub New(owner As Element)
            MyBase.New(owner)
        End Sub

        Public Property Curve As Curve
            Get
                Return Owner.V(Of Curve)("Curve")
            End Get
            Set(value As Curve)
                If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
                Owner.SetVal("Curve", value)
            End Set
        End Property
    End Class

End Namespace
