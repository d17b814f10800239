' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' FilteredElementCollector and its filters. A collector keeps its filters and reads the document's element
' table (in id order) when it is enumerated.

Namespace Autodesk.Revit.DB

    Public MustInherit Class ElementFilter
        Friend MustOverride Function Passes(e As Element) As Boolean
    End Class

    Public MustInherit Class ElementQuickFilter
        Inherits ElementFilter
    End Class

    Public MustInherit Class ElementLogicalFilter
        Inherits ElementFilter
    End Class

    Public Class ElementCategoryFilter
        Inherits ElementQuickFilter
        Private ReadOnly _category As Integer

        Public Sub New(category As BuiltInCategory)
            _category = category
        End Sub

        Friend Overrides Function Passes(e As Element) As Boolean
            Return e.Data.ContainsKey("Cat") AndAlso e.V(Of Integer)("Cat") = _category
        End Function
    End Class

    ' The class or any class derived from it.
    Public Class ElementClassFilter
        Inherits ElementQuickFilter
        Private ReadOnly _type As Type

        Public Sub New(type As Type)
            _type = type
        End Sub

        Friend Overrides Function Passes(e As Element) As Boolean
            Return _type.IsInstanceOfType(e)
        End Function
    End Class

    Public Class LogicalAndFilter
        Inherits ElementLogicalFilter
        Private ReadOnly _filters As List(Of ElementFilter)

        Public Sub New(filters As IList(Of ElementFilter))
            _filters = filters.ToList()
        End Sub

        Public Sub New(filter1 As ElementFilter, filter2 As ElementFilter)
            _filters = New List(Of ElementFilter) From {filter1, filter2}
        End Sub

        Friend Overrides Function Passes(e As Element) As Boolean
            Return _filters.All(Function(f) f.Passes(e))
        End Function
    End Class

    ' Elements whose box (see Element.GetBox) meets the outline, boundaries included.
    Public Class BoundingBoxIntersectsFilter
        Inherits ElementQuickFilter
        Private ReadOnly _outline As Outline

        Public Sub New(outline As Outline)
            _outline = outline
        End Sub

        Friend Overrides Function Passes(e As Element) As Boolean
            Dim b = e.GetBox()
            If b Is Nothing Then Return False
            Dim lo = _outline.MinimumPoint, hi = _outline.MaximumPoint
            Return b(0).X <= hi.X AndAlso b(1).X >= lo.X AndAlso b(0).Y <= hi.Y AndAlso b(1).Y >= lo.Y AndAlso b(0).Z <= hi.Z AndAlso b(1).Z >= lo.Z
        End Function
    End Class

    Public Class FilteredElementCollector
        Implements IEnumerable(Of Element)
        Private ReadOnly _doc As Document
        Private ReadOnly _tests As New List(Of Func(Of Element, Boolean))

        Public Sub New(document As Document)
            _doc = document
        End Sub

        ' Elements of a view: the stand-in has no visibility, so these are all non-type elements.
        Public Sub New(document As Document, viewId As ElementId)
            _doc = document
            If Not TypeOf document.GetElement(viewId) Is View Then Throw New ArgumentException("Not a view: " & viewId.ToString())
            _tests.Add(Function(e) Not TypeOf e Is ElementType)
        End Sub

        Public Function OfClass(type As Type) As FilteredElementCollector
            Return WherePasses(New ElementClassFilter(type))
        End Function

        Public Function OfCategory(category As BuiltInCategory) As FilteredElementCollector
            Return WherePasses(New ElementCategoryFilter(category))
        End Function

        Public Function WherePasses(filter As ElementFilter) As FilteredElementCollector
            _tests.Add(AddressOf filter.Passes)
            Return Me
        End Function

        Public Function WhereElementIsNotElementType() As FilteredElementCollector
            _tests.Add(Function(e) Not TypeOf e Is ElementType)
            Return Me
        End Function

        ''' <summary>
        ''' A collector with no filter gives the whole element table here, whereas Revit throws
        ''' InvalidOperationException when a collector with no filter applied is enumerated or asked
        ''' for its elements or ids.
        ''' </summary>
        Private Function Matches() As List(Of Element)
            Return _doc.Elements.Values.Where(Function(e) _tests.All(Function(t) t(e))).ToList()
        End Function

        Public Function ToElements() As IList(Of Element)
            Return Matches()
        End Function

        Public Function ToElementIds() As ICollection(Of ElementId)
            Return Matches().Select(Function(e) e.Id).ToList()
        End Function

        Public Function GetElementIterator() As FilteredElementIterator
            Return New FilteredElementIterator(Matches())
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Element) Implements IEnumerable(Of Element).GetEnumerator
            Return Matches().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class FilteredElementIterator
        Implements IEnumerator(Of Element)
        Private ReadOnly _items As List(Of Element)
        Private _index As Integer = -1

        Friend Sub New(items As List(Of Element))
            _items = items
        End Sub

        Public ReadOnly Property Current As Element Implements IEnumerator(Of Element).Current
            Get
                Return _items(_index)
            End Get
        End Property

        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _index += 1
            Return _index < _items.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            _index = -1
        End Sub

        Private Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
