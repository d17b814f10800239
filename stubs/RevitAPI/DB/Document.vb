' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Document: an in-memory element table keyed by element id (ids handed out in order), plus the shared
' parameter bindings, analytical associations and geometry joins. Transactions work by copy-on-write: the
' first change of an element inside a transaction keeps a copy of its state, and RollBack puts every kept
' copy back in place (the same element objects stay valid). Changes outside a transaction are refused,
' as in Revit.

Namespace Autodesk.Revit.DB

    Friend Class SavedElement
        Friend ReadOnly Element As Element
        Friend ReadOnly Existed As Boolean
        Friend ReadOnly Data As Dictionary(Of String, Object)
        Friend ReadOnly Slots As Dictionary(Of String, ParamSlot)

        Friend Sub New(e As Element, existed As Boolean)
            Element = e : Me.Existed = existed
            Data = New Dictionary(Of String, Object)(e.Data)
            Slots = e.Slots.ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.Clone())
        End Sub
    End Class

    ' An open transaction (Kind 1), sub-transaction (2) or transaction group (0).
    Friend Class TxFrame
        Friend Kind As Integer
        Friend NextId As Integer
        Friend Saved As New Dictionary(Of Integer, SavedElement)
        Friend DocSaved As Boolean
        Friend Bindings As List(Of BindingEntry)
        Friend Associations, Joins As List(Of Integer())
    End Class

    Public Class Document
        Friend ReadOnly App As ApplicationServices.Application
        Friend ReadOnly Elements As New SortedDictionary(Of Integer, Element)
        Friend NextId As Integer = 1
        Friend Bindings As New List(Of BindingEntry)
        Friend Associations As New List(Of Integer())   ' {analytical id, physical id}
        Friend Joins As New List(Of Integer())          ' {cutting id, cut id}
        Friend RegenerationCount As Integer
        Friend Loading As Boolean
        Friend ReadOnly Frames As New List(Of TxFrame)
        Private ReadOnly _create As Creation.Document
        Private ReadOnly _bindingMap As BindingMap
        Private ReadOnly _settings As New Settings

        Friend Sub New(app As ApplicationServices.Application)
            Me.App = app
            _create = New Creation.Document(Me)
            _bindingMap = New BindingMap(Me)
        End Sub

        Public ReadOnly Property Application As ApplicationServices.Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Create As Creation.Document
            Get
                Return _create
            End Get
        End Property

        Public ReadOnly Property ParameterBindings As BindingMap
            Get
                Return _bindingMap
            End Get
        End Property

        Public ReadOnly Property ProjectInformation As ProjectInfo
            Get
                Return Elements.Values.OfType(Of ProjectInfo)().FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property Settings As Settings
            Get
                Return _settings
            End Get
        End Property

        Public Function GetElement(id As ElementId) As Element
            Dim e As Element = Nothing
            ' A null id gives Nothing in this stub, unlike Revit, which throws
            ' ArgumentNullException for a null argument.
            If id IsNot Nothing Then Elements.TryGetValue(id.IntegerValue, e)
            Return e
        End Function

        Public Function Delete(elementId As ElementId) As ICollection(Of ElementId)
            Return Delete(New List(Of ElementId) From {elementId})
        End Function

        ' Deletes the elements and everything that depends on them (see Element.DependencyKeys); returns all ids.
        Public Function Delete(elementIds As ICollection(Of ElementId)) As ICollection(Of ElementId)
            Dim referrers As New Dictionary(Of Integer, List(Of Integer))
            For Each e In Elements.Values
                For Each k In Element.DependencyKeys
                    Dim r = e.V(k, -1)
                    If r <> -1 AndAlso r <> e.IdValue Then
                        If Not referrers.ContainsKey(r) Then referrers(r) = New List(Of Integer)
                        referrers(r).Add(e.IdValue)
                    End If
                Next
            Next
            Dim gone As New List(Of Integer)
            Dim todo As New Queue(Of Integer)
            For Each id In elementIds
                If Not Elements.ContainsKey(id.IntegerValue) Then Throw New ArgumentException("The element does not exist: " & id.ToString())
                todo.Enqueue(id.IntegerValue)
            Next
            While todo.Count > 0
                Dim i = todo.Dequeue()
                If gone.Contains(i) Then Continue While
                gone.Add(i)
                If referrers.ContainsKey(i) Then referrers(i).ForEach(Sub(x) todo.Enqueue(x))
            End While
            For Each i In gone
                Modifying(Elements(i))
                Elements.Remove(i)
            Next
            If Associations.Concat(Joins).Any(Function(p) gone.Contains(p(0)) OrElse gone.Contains(p(1))) Then
                ModifyingDocument()
                Associations.RemoveAll(Function(p) gone.Contains(p(0)) OrElse gone.Contains(p(1)))
                Joins.RemoveAll(Function(p) gone.Contains(p(0)) OrElse gone.Contains(p(1)))
            End If
            Return gone.Select(Function(i) New ElementId(i)).ToList()
        End Function

        Public Function LoadFamily(filename As String) As Boolean
            Return FamilyFile.Load(Me, filename)
        End Function

        ' Regeneration is not computed; the document only counts the requests.
        Public Sub Regenerate()
            RegenerationCount += 1
        End Sub

        Public Sub SaveAs(filepath As String)
            DocumentFile.Save(Me, filepath)
        End Sub

        Friend Function AddElement(e As Element) As Element
            e.Doc = Me
            e.IdValue = NextId
            NextId += 1
            Modifying(e)
            Elements(e.IdValue) = e
            Return e
        End Function

        Private Function OpenFrame() As TxFrame
            If Loading Then Return Nothing
            If Frames.Count = 0 OrElse Frames.Last().Kind = 0 Then Throw New InvalidOperationException("Attempt to modify the model outside of a transaction.")
            Return Frames.Last()
        End Function

        Friend Sub Modifying(e As Element)
            Dim f = OpenFrame()
            If f IsNot Nothing AndAlso Not f.Saved.ContainsKey(e.IdValue) Then f.Saved(e.IdValue) = New SavedElement(e, Elements.ContainsKey(e.IdValue))
        End Sub

        Friend Sub ModifyingDocument()
            Dim f = OpenFrame()
            If f Is Nothing OrElse f.DocSaved Then Return
            f.DocSaved = True
            f.Bindings = Bindings.ToList() : f.Associations = Associations.ToList() : f.Joins = Joins.ToList()
        End Sub

        Friend Function PushFrame(kind As Integer) As TxFrame
            Dim top = Frames.LastOrDefault()
            Dim ok = If(kind = 2, top IsNot Nothing AndAlso top.Kind <> 0, top Is Nothing OrElse top.Kind = 0)
            If Not ok Then Throw New InvalidOperationException(If(kind = 2, "A sub-transaction needs an open transaction.", "Another transaction is already open."))
            Dim f As New TxFrame With {.Kind = kind, .NextId = NextId}
            Frames.Add(f)
            Return f
        End Function

        ' Ends the innermost frame: commit hands its kept copies to the enclosing frame; roll back restores them.
        Friend Sub PopFrame(f As TxFrame, commit As Boolean)
            If f Is Nothing OrElse Frames.LastOrDefault() IsNot f Then Throw New InvalidOperationException("This is not the innermost open transaction.")
            Frames.RemoveAt(Frames.Count - 1)
            If commit Then
                Dim parent = Frames.LastOrDefault()
                If parent Is Nothing Then Return
                For Each kv In f.Saved
                    If Not parent.Saved.ContainsKey(kv.Key) Then parent.Saved(kv.Key) = kv.Value
                Next
                If f.DocSaved AndAlso Not parent.DocSaved Then
                    parent.DocSaved = True : parent.Bindings = f.Bindings : parent.Associations = f.Associations : parent.Joins = f.Joins
                End If
                Return
            End If
            For Each s In f.Saved.Values
                If s.Existed Then
                    s.Element.Data = s.Data
                    s.Element.Slots = s.Slots
                    Elements(s.Element.IdValue) = s.Element
                Else
                    Elements.Remove(s.Element.IdValue)
                End If
            Next
            NextId = f.NextId
            If f.DocSaved Then Bindings = f.Bindings : Associations = f.Associations : Joins = f.Joins
        End Sub

        ' Names are unique among levels, grids, views, materials, families and types of one class (symbols: per family).
        Friend Function NameTaken(e As Element, name As String) As Boolean
            If Not (TypeOf e Is ElementType OrElse TypeOf e Is Level OrElse TypeOf e Is Grid OrElse TypeOf e Is View OrElse TypeOf e Is Material OrElse TypeOf e Is Family) Then Return False
            Dim fam = e.V("FamilyId", -1)
            Return Elements.Values.Any(Function(o) o IsNot e AndAlso o.GetType() Is e.GetType() AndAlso o.V("FamilyId", -1) = fam AndAlso o.Name = name)
        End Function

        Friend Function UniqueName(Of T As Element)(prefix As String) As String
            Dim n = 1
            While Elements.Values.OfType(Of T)().Any(Function(o) o.Name = prefix & n)
                n += 1
            End While
            Return prefix & n
        End Function

        ' A new project: project information, a level and the few types a structural template brings.
        Friend Sub Seed()
            Loading = True
            Dim add = Sub(e As Element, name As String, cat As Integer)
                          e.Data("Name") = name
                          If cat <> 0 Then e.Data("Cat") = cat
                          AddElement(e)
                      End Sub
            add(New ProjectInfo, "Project Information", BuiltInCategory.OST_ProjectInformation)
            Dim fp As New ViewFamilyType : fp.Data("ViewFamily") = CInt(ViewFamily.FloorPlan) : add(fp, "Floor Plan", 0)
            Dim sp As New ViewFamilyType : sp.Data("ViewFamily") = CInt(ViewFamily.StructuralPlan) : add(sp, "Structural Plan", 0)
            add(New LevelType, "Level Head", BuiltInCategory.OST_Levels)
            Dim lv As New Level : lv.Data("Elevation") = 0.0 : lv.Data("TypeId") = NextId - 1 : add(lv, "Level 1", BuiltInCategory.OST_Levels)
            add(New GridType, "Grid Head", BuiltInCategory.OST_Grids)
            Dim wt As New WallType : wt.Data("Kind") = CInt(WallKind.Basic)
            wt.SetCompoundStructure(CompoundStructure.CreateSingleLayerCompoundStructure(MaterialFunctionAssignment.Structure, 200 / 304.8, New ElementId(-1)))
            add(wt, "Generic - 200mm", BuiltInCategory.OST_Walls)
            Dim ft As New FloorType
            ft.SetCompoundStructure(CompoundStructure.CreateSingleLayerCompoundStructure(MaterialFunctionAssignment.Structure, 150 / 304.8, New ElementId(-1)))
            add(ft, "Generic 150mm", BuiltInCategory.OST_Floors)
            Dim fs As New FloorType : fs.Data("FoundationSlab") = True
            fs.SetCompoundStructure(CompoundStructure.CreateSingleLayerCompoundStructure(MaterialFunctionAssignment.Structure, 300 / 304.8, New ElementId(-1)))
            add(fs, "Foundation Slab 300mm", BuiltInCategory.OST_StructuralFoundation)
            Dim ct As New [Structure].RebarCoverType : ct.Data("CoverDistance") = 1.5 / 12 : add(ct, "Interior (framing, columns)", 0)
            Dim bt As New [Structure].RebarBarType : add(bt, "10M", 0) : bt.InitParam(BuiltInParameter.REBAR_BAR_DIAMETER, 11.3 / 304.8)
            Dim ht As New [Structure].RebarHookType : add(ht, "Standard - 90 deg.", 0) : ht.InitParam(BuiltInParameter.REBAR_HOOK_ANGLE, Math.PI / 2)
            Loading = False
        End Sub
    End Class

    ''' <summary>
    ''' Unlike Revit's Transaction, this class does not implement IDisposable, so it cannot sit in a
    ''' Using block and is never rolled back on disposal.
    ''' </summary>
    Public Class Transaction
        Private ReadOnly _doc As Document
        Private _name As String
        Private _frame As TxFrame
        Private _status As TransactionStatus = TransactionStatus.Uninitialized

        Public Sub New(document As Document)
            _doc = document
        End Sub

        Public Sub New(document As Document, name As String)
            _doc = document : _name = name
        End Sub

        Public Function Start() As TransactionStatus
            If String.IsNullOrEmpty(_name) Then Throw New InvalidOperationException("A transaction needs a name.")
            If _status = TransactionStatus.Started Then Throw New InvalidOperationException("The transaction has already started.")
            _frame = _doc.PushFrame(1)
            _status = TransactionStatus.Started
            Return _status
        End Function

        Public Function Start(transactionName As String) As TransactionStatus
            _name = transactionName
            Return Start()
        End Function

        Public Function Commit() As TransactionStatus
            _doc.PopFrame(If(_status = TransactionStatus.Started, _frame, Nothing), True)
            _status = TransactionStatus.Committed
            Return _status
        End Function

        Public Function RollBack() As TransactionStatus
            _doc.PopFrame(If(_status = TransactionStatus.Started, _frame, Nothing), False)
            _status = TransactionStatus.RolledBack
            Return _status
        End Function

        Public Function GetStatus() As TransactionStatus
            Return _status
        End Function
    End Class

    ''' <summary>
    ''' This stub has only Start and RollBack; Revit's SubTransaction also has Commit and GetStatus
    ''' and is disposable.
    ''' </summary>
    Public Class SubTransaction
        Private ReadOnly _doc As Document
        Private _frame As TxFrame

        Public Sub New(document As Document)
            _doc = document
        End Sub

        Public Function Start() As TransactionStatus
            _frame = _doc.PushFrame(2)
            Return TransactionStatus.Started
        End Function

        Public Function RollBack() As TransactionStatus
            _doc.PopFrame(_frame, False) : _frame = Nothing
            Return TransactionStatus.RolledBack
        End Function
    End Class

    ''' <summary>
    ''' This stub offers Start and Assimilate but neither Commit nor RollBack, both of which Revit's
    ''' TransactionGroup has, and the name given to the constructor is not kept.
    ''' </summary>
    Public Class TransactionGroup
        Private ReadOnly _doc As Document
        Private _frame As TxFrame
        Private _status As TransactionStatus = TransactionStatus.Uninitialized

        Public Sub New(document As Document, name As String)
            _doc = document
        End Sub

        Public Function Start() As TransactionStatus
            _frame = _doc.PushFrame(0)
            _status = TransactionStatus.Started
            Return _status
        End Function

        ' Keeps what the group's transactions committed, as one.
        Public Function Assimilate() As TransactionStatus
            _doc.PopFrame(_frame, True) : _frame = Nothing
            _status = TransactionStatus.Committed
            Return _status
        End Function

        Public Function GetStatus() As TransactionStatus
            Return _status
        End Function
    End Class

    Public NotInheritable Class ElementTransformUtils
        Private Sub New()
        End Sub

        Public Shared Sub MoveElement(document As Document, elementToMove As ElementId, translation As XYZ)
            Dim e = document.GetElement(elementToMove)
            If e Is Nothing Then Throw New ArgumentException("The element does not exist.")
            e.MoveBy(translation)
        End Sub
    End Class

    ' Joins are recorded as (cutting element, cut element) pairs; no geometry is cut.
    Public NotInheritable Class JoinGeometryUtils
        Private Sub New()
        End Sub

        Private Shared Function Find(document As Document, a As Element, b As Element) As Integer()
            Return document.Joins.FirstOrDefault(Function(p) (p(0) = a.IdValue AndAlso p(1) = b.IdValue) OrElse (p(0) = b.IdValue AndAlso p(1) = a.IdValue))
        End Function

        Public Shared Sub JoinGeometry(document As Document, firstElement As Element, secondElement As Element)
            If firstElement Is secondElement OrElse Find(document, firstElement, secondElement) IsNot Nothing Then Throw New ArgumentException("The elements are already joined or the same.")
            document.ModifyingDocument()
            document.Joins.Add({firstElement.IdValue, secondElement.IdValue})
        End Sub

        Public Shared Function IsCuttingElementInJoin(document As Document, firstElement As Element, secondElement As Element) As Boolean
            Dim p = Find(document, firstElement, secondElement)
            If p Is Nothing Then Throw New ArgumentException("The elements are not joined.")
            Return p(0) = firstElement.IdValue
        End Function

        Public Shared Sub SwitchJoinOrder(document As Document, firstElement As Element, secondElement As Element)
            Dim p = Find(document, firstElement, secondElement)
            If p Is Nothing Then Throw New ArgumentException("The elements are not joined.")
            document.ModifyingDocument()
            Dim i = document.Joins.IndexOf(p)
            document.Joins(i) = {p(1), p(0)}
        End Sub

        Public Shared Function GetJoinedElements(document As Document, element As Element) As ICollection(Of ElementId)
            Return document.Joins.Where(Function(p) p.Contains(element.IdValue)).Select(Function(p) New ElementId(If(p(0) = element.IdValue, p(1), p(0)))).ToList()
        End Function
    End Class

End Namespace
