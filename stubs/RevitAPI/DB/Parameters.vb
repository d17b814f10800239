' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Categories, parameters, definitions and bindings of Autodesk.Revit.DB.

Namespace Autodesk.Revit.DB

    ''' <summary>
    ''' Imitates Revit's categories, parameters, shared parameter definitions and bindings.
    ''' Categories come from a fixed table of built-in ids. Each Parameter reads and writes a slot
    ''' that its owner element keeps under a string key. BindingMap keeps shared parameter bindings
    ''' in a list held by the document.
    ''' </summary>
    Public Class Category
        Friend ReadOnly Bic As Integer
        Friend ReadOnly EnglishName As String
        Private ReadOnly _name As String
        Private Shared ReadOnly Known As New Dictionary(Of Integer, Category)

        ' Names as a Japanese Revit shows them (Name); Categories.Item(String) also takes the English name.
        ' -2009000 rebar, -2009662/-2009664 analytical members/panels are categories the enum does not name.
        Shared Sub New()
            For Each c In {New Category(-2000011, "壁", "Walls"), New Category(-2000032, "床", "Floors"),
                           New Category(-2000220, "通芯", "Grids"), New Category(-2000240, "レベル", "Levels"),
                           New Category(-2000280, "図枠", "Title Blocks"), New Category(-2000700, "マテリアル", "Materials"),
                           New Category(-2000999, "矩形直線壁開口部", "Rectangular Straight Wall Opening"),
                           New Category(-2001300, "構造基礎", "Structural Foundations"),
                           New Category(-2001320, "構造フレーム", "Structural Framing"),
                           New Category(-2001330, "構造柱", "Structural Columns"), New Category(-2003100, "シート", "Sheets"),
                           New Category(-2003101, "プロジェクト情報", "Project Information"),
                           New Category(-2009000, "構造鉄筋", "Structural Rebar"),
                           New Category(-2009662, "解析部材", "Analytical Members"),
                           New Category(-2009664, "解析パネル", "Analytical Panels")}
                Known(c.Bic) = c
            Next
        End Sub

        Private Sub New(bic As Integer, name As String, englishName As String)
            Me.Bic = bic : _name = name : Me.EnglishName = englishName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Friend Shared Function Find(bic As Integer) As Category
            SyncLock Known
                If Not Known.ContainsKey(bic) Then Known(bic) = New Category(bic, bic.ToString(), bic.ToString())
                Return Known(bic)
            End SyncLock
        End Function

        Friend Shared Function FindByName(name As String) As Category
            Return Known.Values.FirstOrDefault(Function(c) c.Name = name OrElse c.EnglishName = name)
        End Function
    End Class

    Public Class Categories
        Default Public ReadOnly Property Item(name As String) As Category
            Get
                Return Category.FindByName(name)
            End Get
        End Property

        Default Public ReadOnly Property Item(categoryId As BuiltInCategory) As Category
            Get
                Return Category.Find(categoryId)
            End Get
        End Property
    End Class

    Public Class Settings
        Public ReadOnly Property Categories As New Categories
    End Class

    Public Class CategorySet
        Friend ReadOnly Items As New List(Of Category)

        Public Function Insert(category As Category) As Boolean
            If category Is Nothing Then Throw New ArgumentNullException(NameOf(category))
            If Items.Contains(category) Then Return False
            Items.Add(category)
            Return True
        End Function
    End Class

    Public MustInherit Class Definition
        Friend NameText As String
        Friend Spec As ForgeTypeId

        Public ReadOnly Property Name As String
            Get
                Return NameText
            End Get
        End Property

        Public Function GetDataType() As ForgeTypeId
            Return If(Spec, New ForgeTypeId(""))
        End Function
    End Class

    ' Built-in and family parameters.
    Public Class InternalDefinition
        Inherits Definition

        Friend Sub New(name As String, spec As ForgeTypeId)
            NameText = name : Me.Spec = spec
        End Sub
    End Class

    ' Shared parameters (from the shared parameter file).
    Public Class ExternalDefinition
        Inherits Definition
        Friend GuidValue As Guid
        Friend Visible As Boolean = True

        Friend Sub New(name As String, spec As ForgeTypeId, guid As Guid)
            NameText = name : Me.Spec = spec : GuidValue = guid
        End Sub

        Public ReadOnly Property GUID As Guid
            Get
                Return GuidValue
            End Get
        End Property
    End Class

    ' One parameter value of an element. Keys: "B:<BuiltInParameter number>", "N:<name>" (family and shared
    ' parameters), "I:<name>" (instance parameter templates that a Family hands to its instances).
    Friend Class ParamSlot
        Friend Def As Definition
        Friend Storage As StorageType
        Friend IsReadOnly As Boolean
        Friend Value As Object

        Friend Sub New(def As Definition, storage As StorageType, isReadOnly As Boolean, value As Object)
            Me.Def = def : Me.Storage = storage : Me.IsReadOnly = isReadOnly
            Me.Value = If(value, DefaultOf(storage))
        End Sub

        Friend Function Clone() As ParamSlot
            Return DirectCast(MemberwiseClone(), ParamSlot)
        End Function

        Friend Shared Function DefaultOf(storage As StorageType) As Object
            Select Case storage
                Case StorageType.Integer : Return 0
                Case StorageType.String : Return ""
                Case StorageType.ElementId : Return -1
                Case Else : Return 0.0
            End Select
        End Function

        ' Storage and spec of a built-in parameter, made on first access. Numbers the enum does not name (the
        ' add-in passes some raw ones) start without storage and take the kind of the first value set.
        Friend Shared Function ForBuiltIn(bip As Integer) As ParamSlot
            Dim st As StorageType = StorageType.Double, spec As ForgeTypeId = SpecTypeId.Length, ro As Boolean = False
            If Not [Enum].IsDefined(GetType(BuiltInParameter), bip) Then st = StorageType.None : spec = Nothing
            Select Case CType(bip, BuiltInParameter)
                Case BuiltInParameter.ALL_MODEL_TYPE_MARK
                    st = StorageType.String : spec = SpecTypeId.String.Text
                Case BuiltInParameter.ALL_MODEL_TYPE_NAME
                    st = StorageType.String : spec = SpecTypeId.String.Text : ro = True
                Case BuiltInParameter.ANALYTICAL_ELEMENT_STRUCTURAL_ROLE, BuiltInParameter.ANALYTICAL_MODEL_LOCK_PARAM,
                     BuiltInParameter.END_Y_JUSTIFICATION, BuiltInParameter.START_Y_JUSTIFICATION, BuiltInParameter.Y_JUSTIFICATION,
                     BuiltInParameter.YZ_JUSTIFICATION, BuiltInParameter.INSTANCE_STRUCT_USAGE_PARAM,
                     BuiltInParameter.PHY_MATERIAL_PARAM_LIGHT_WEIGHT, BuiltInParameter.PHY_MATERIAL_PARAM_TYPE,
                     BuiltInParameter.REBAR_HOOK_STYLE, BuiltInParameter.STRUCTURAL_ANALYSIS_RESULT_SCHEMA,
                     BuiltInParameter.STRUCTURAL_ANALYTICAL_MODEL, BuiltInParameter.STRUCTURAL_ANALYTICS_GROUP,
                     BuiltInParameter.STRUCTURAL_SECTION_INVERTED
                    st = StorageType.Integer : spec = SpecTypeId.Int.Integer
                Case BuiltInParameter.CLEAR_COVER_BOTTOM, BuiltInParameter.CLEAR_COVER_OTHER, BuiltInParameter.CLEAR_COVER_TOP,
                     BuiltInParameter.FAMILY_BASE_LEVEL_PARAM, BuiltInParameter.FAMILY_LEVEL_PARAM, BuiltInParameter.FAMILY_TOP_LEVEL_PARAM,
                     BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, BuiltInParameter.LEVEL_PARAM, BuiltInParameter.MATERIAL_ID_PARAM,
                     BuiltInParameter.SCHEDULE_BASE_LEVEL_PARAM, BuiltInParameter.SCHEDULE_TOP_LEVEL_PARAM,
                     BuiltInParameter.STRUCTURAL_MATERIAL_PARAM, BuiltInParameter.WALL_BASE_CONSTRAINT, BuiltInParameter.WALL_HEIGHT_TYPE
                    st = StorageType.ElementId : spec = Nothing
                Case BuiltInParameter.PHY_MATERIAL_PARAM_CONCRETE_COMPRESSION, BuiltInParameter.PHY_MATERIAL_PARAM_POISSON_MOD1,
                     BuiltInParameter.PHY_MATERIAL_PARAM_UNIT_WEIGHT, BuiltInParameter.PHY_MATERIAL_PARAM_YOUNG_MOD1,
                     BuiltInParameter.REBAR_HOOK_ANGLE, BuiltInParameter.REBAR_HOOK_LINE_LEN_FACTOR, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE
                    spec = SpecTypeId.Number
            End Select
            Return New ParamSlot(New InternalDefinition(CType(bip, BuiltInParameter).ToString(), spec), st, ro, Nothing)
        End Function
    End Class

    Public Class Parameter
        Private ReadOnly _owner As Element
        Private ReadOnly _key As String

        Friend Sub New(owner As Element, key As String)
            _owner = owner : _key = key
        End Sub

        Private ReadOnly Property Slot As ParamSlot
            Get
                Return _owner.GetSlot(_key)
            End Get
        End Property

        Public ReadOnly Property Definition As Definition
            Get
                Return Slot.Def
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return Slot.IsReadOnly
            End Get
        End Property

        Public ReadOnly Property StorageType As StorageType
            Get
                Return Slot.Storage
            End Get
        End Property

        Public Function AsDouble() As Double
            Dim s = Slot
            Return If(s.Storage = StorageType.Double OrElse s.Storage = StorageType.Integer, CDbl(s.Value), 0.0)
        End Function

        Public Function AsInteger() As Integer
            Dim s = Slot
            Return If(s.Storage = StorageType.Integer OrElse s.Storage = StorageType.Double, CInt(s.Value), 0)
        End Function

        Public Function AsElementId() As ElementId
            Dim s = Slot
            Return New ElementId(If(s.Storage = StorageType.ElementId, CInt(s.Value), -1))
        End Function

        Public Function AsString() As String
            If _key = "B:" & CInt(BuiltInParameter.ALL_MODEL_TYPE_NAME) Then
                Dim t As Element = If(TypeOf _owner Is ElementType, _owner, _owner.Doc?.GetElement(_owner.GetTypeId()))
                Return t?.Name
            End If
            Dim s = Slot
            Return If(s.Storage = StorageType.String, CStr(s.Value), Nothing)
        End Function

        ' Display text: lengths in millimetres, element ids as the element's name.
        Public Function AsValueString() As String
            Dim s = Slot
            Select Case s.Storage
                Case StorageType.Double
                    Dim v As Double = CDbl(s.Value)
                    ' Lengths are always converted from feet to millimetres and rounded to three
                    ' places, with no unit symbol, whatever units the document uses. Revit instead
                    ' formats the text according to the project's unit settings.
                    If s.Def.Spec = SpecTypeId.Length Then v *= 304.8
                    Return Math.Round(v, 3).ToString()
                Case StorageType.ElementId
                    Return If(_owner.Doc?.GetElement(New ElementId(CInt(s.Value)))?.Name, "")
                Case StorageType.String
                    Return AsString()
            End Select
            Return CStr(s.Value)
        End Function

        ' A parameter without storage (unknown built-in) takes the storage of the first value set.
        Private Function Store(value As Object, kind As StorageType) As Boolean
            Dim s = Slot
            If s.IsReadOnly OrElse (s.Storage <> kind AndAlso s.Storage <> StorageType.None) Then Return False
            _owner.SetSlotValue(_key, value, kind)
            Return True
        End Function

        ' Numbers convert between Integer and Double storage; text and element ids only go to their own storage.
        Public Function [Set](value As Double) As Boolean
            If Slot.Storage = StorageType.Integer Then Return Store(CInt(value), StorageType.Integer)
            Return Store(value, StorageType.Double)
        End Function

        Public Function [Set](value As Integer) As Boolean
            If Slot.Storage = StorageType.Double Then Return Store(CDbl(value), StorageType.Double)
            Return Store(value, StorageType.Integer)
        End Function

        Public Function [Set](value As String) As Boolean
            Return Store(If(value, ""), StorageType.String)
        End Function

        Public Function [Set](value As ElementId) As Boolean
            If value Is Nothing Then Return False
            Return Store(value.IntegerValue, StorageType.ElementId)
        End Function

        ' Reads display text: lengths in millimetres.
        Public Function SetValueString(valueString As String) As Boolean
            Dim s = Slot
            Select Case s.Storage
                Case StorageType.String : Return [Set](valueString)
                Case StorageType.Integer : Return [Set](CInt(Val(valueString)))
                Case StorageType.Double
                    ' Length text is always read as millimetres through Val, whatever units the
                    ' document uses, whereas Revit parses it according to the project's unit
                    ' settings. Text that Val cannot read becomes 0 here and is still set.
                    Return [Set](If(s.Def.Spec = SpecTypeId.Length, Val(valueString) / 304.8, Val(valueString)))
            End Select
            Return False
        End Function
    End Class

    Public Class ParameterSet
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Parameter)

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Items.Count = 0
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class Binding
    End Class

    Public MustInherit Class ElementBinding
        Inherits Binding
        Friend ReadOnly CategoryIds As List(Of Integer)

        Friend Sub New(categories As CategorySet)
            CategoryIds = categories.Items.Select(Function(c) c.Bic).ToList()
        End Sub
    End Class

    Public Class InstanceBinding
        Inherits ElementBinding

        Friend Sub New(categories As CategorySet)
            MyBase.New(categories)
        End Sub
    End Class

    Public Class TypeBinding
        Inherits ElementBinding

        Friend Sub New(categories As CategorySet)
            MyBase.New(categories)
        End Sub
    End Class

    ' A shared parameter bound to categories of the document.
    Friend Class BindingEntry
        Friend ReadOnly Def As ExternalDefinition
        Friend ReadOnly Binding As ElementBinding
        Friend ReadOnly Group As Integer

        Friend Sub New(def As ExternalDefinition, binding As ElementBinding, group As Integer)
            Me.Def = def : Me.Binding = binding : Me.Group = group
        End Sub
    End Class

    Public Class BindingMap
        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Private Function Find(def As Definition) As BindingEntry
            Dim ed As ExternalDefinition = TryCast(def, ExternalDefinition)
            If ed Is Nothing Then Return Nothing
            Return _doc.Bindings.FirstOrDefault(Function(b) b.Def.GuidValue = ed.GuidValue)
        End Function

        Default Public ReadOnly Property Item(key As Definition) As Binding
            Get
                Return Find(key)?.Binding
            End Get
        End Property

        Public Function Insert(key As Definition, item As Binding) As Boolean
            Return Insert(key, item, BuiltInParameterGroup.INVALID)
        End Function

        Public Function Insert(key As Definition, item As Binding, parameterGroup As BuiltInParameterGroup) As Boolean
            If Find(key) IsNot Nothing Then Return False
            Return ReInsert(key, item, parameterGroup)
        End Function

        Public Function ReInsert(key As Definition, item As Binding, parameterGroup As BuiltInParameterGroup) As Boolean
            Dim ed As ExternalDefinition = TryCast(key, ExternalDefinition)
            Dim eb As ElementBinding = TryCast(item, ElementBinding)
            If ed Is Nothing OrElse eb Is Nothing Then Throw New ArgumentException("A shared parameter definition and an instance or type binding are needed.")
            _doc.ModifyingDocument()
            Dim old = Find(key)
            If old IsNot Nothing Then _doc.Bindings.Remove(old)
            _doc.Bindings.Add(New BindingEntry(ed, eb, parameterGroup))
            Return True
        End Function
    End Class

End Namespace
