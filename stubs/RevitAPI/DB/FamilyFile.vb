' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Document.LoadFamily reads families from the stand-in's own plain text family files (not Revit's .rfa):
'
'   UTF-8 text, one record per line, fields separated by TAB; empty lines and lines starting with # are skipped.
'   The family's name is the file name without its extension, as in Revit.
'   line 1     <category>[TAB<structural material>]
'              category: a BuiltInCategory member name (e.g. OST_StructuralColumns) or its number;
'              structural material (optional): Steel or Concrete.
'   FAMILY     TAB <param> TAB <param> ...        parameters of the Family element itself
'   INSTANCE   TAB <param> ...                    parameters, with their defaults, that every instance gets
'   TYPE       TAB <type name> TAB <param> ...    one FamilySymbol (family type) with its type parameters; in a
'                                                 Structural Rebar family (-2009000, a rebar shape family) its RebarShape
'   <param>    <name>[:<spec>]=<value>; spec: Length (value in millimetres, kept in feet), Number, Integer,
'              YesNo (0 or 1) or Text. Without a spec an integer value is Integer, another number Number,
'              anything else Text.
'   Example (file "RC Column.rfa"):
'     OST_StructuralColumns	Concrete
'     INSTANCE	Comment:Text=
'     TYPE	600x600	b:Length=600	h:Length=600
'     TYPE	800x800	b:Length=800	h:Length=800
'
' LoadFamily returns False when the file is missing or a family of that name is already loaded; a file that
' does not follow the format throws ArgumentException. New symbols are not active.

Imports Autodesk.Revit.DB.Structure

Namespace Autodesk.Revit.DB

    Friend NotInheritable Class FamilyFile
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Friend Shared Function Load(doc As Document, path As String) As Boolean
            If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return False
            Dim name = IO.Path.GetFileNameWithoutExtension(path)
            If doc.Elements.Values.OfType(Of Family)().Any(Function(f) f.Name = name) Then Return False
            Dim lines = IO.File.ReadAllLines(path).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("#")).Select(Function(l) l.Split(ControlChars.Tab)).ToList()
            If lines.Count = 0 Then Throw New ArgumentException("Empty family file: " & path)
            Dim cat As Integer
            If Not Integer.TryParse(lines(0)(0), cat) Then cat = CInt([Enum].Parse(GetType(BuiltInCategory), lines(0)(0).Trim()))
            Dim fam As New Family
            fam.Data("Name") = name
            fam.Data("FamilyCat") = cat
            If lines(0).Length > 1 AndAlso lines(0)(1).Trim() <> "" Then fam.Data("MaterialType") = CInt([Enum].Parse(GetType(StructuralMaterialType), lines(0)(1).Trim()))
            doc.AddElement(fam)
            For Each f In lines.Skip(1)
                Select Case f(0)
                    Case "FAMILY" : AddParams(fam, f.Skip(1), "N:")
                    Case "INSTANCE" : AddParams(fam, f.Skip(1), "I:")
                    Case "TYPE"
                        If f.Length < 2 OrElse f(1) = "" Then Throw New ArgumentException("TYPE without a name in " & path)
                        Dim s As ElementType = If(cat = -2009000, DirectCast(New RebarShape, ElementType), New FamilySymbol)
                        s.Data("Name") = f(1)
                        s.Data("Cat") = cat
                        s.Data("FamilyId") = fam.IdValue
                        s.Data("Active") = False
                        If doc.NameTaken(s, f(1)) Then Throw New ArgumentException("Type name used twice in " & path & ": " & f(1))
                        doc.AddElement(s)
                        AddParams(s, f.Skip(2), "N:")
                    Case Else
                        Throw New ArgumentException("Unknown record in " & path & ": " & f(0))
                End Select
            Next
            Return True
        End Function

        Private Shared Sub AddParams(e As Element, fields As IEnumerable(Of String), prefix As String)
            For Each p In fields.Where(Function(x) x <> "")
                Dim eq = p.IndexOf("="c)
                If eq <= 0 Then Throw New ArgumentException("Parameter without '=': " & p)
                Dim name = p.Substring(0, eq), text = p.Substring(eq + 1)
                Dim colon = name.LastIndexOf(":"c)
                Dim spec As ForgeTypeId = If(colon > 0, SpecTypeId.FromName(name.Substring(colon + 1)), Nothing)
                If spec IsNot Nothing Then
                    name = name.Substring(0, colon)
                Else
                    Dim d As Double
                    spec = If(Integer.TryParse(text, New Integer), SpecTypeId.Int.Integer,
                           If(Double.TryParse(text, Globalization.NumberStyles.Float, Inv, d), SpecTypeId.Number, SpecTypeId.String.Text))
                End If
                Dim st = SpecTypeId.StorageOf(spec)
                Dim value As Object = text
                If st = StorageType.Integer Then value = Integer.Parse(text, Inv)
                If st = StorageType.Double Then value = Double.Parse(text, Inv) / If(spec = SpecTypeId.Length, 304.8, 1.0)
                e.Slots(prefix & name) = New ParamSlot(New InternalDefinition(name, spec), st, False, value)
            Next
        End Sub
    End Class

End Namespace
