' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Document.SaveAs and Application.OpenDocumentFile use the stand-in's own text format (not Revit's .rvt):
'
'   UTF-8, one record per line, fields separated by TAB; \\ \t \n \r escape those characters in texts.
'   REVIT-STANDIN-DOCUMENT TAB 1                        first line
'   NEXT TAB <next element id>
'   E TAB <id> TAB <class, e.g. Autodesk.Revit.DB.Level>  an element; the D and P lines after it belong to it
'   D TAB <key> TAB <value>                             one entry of the element's state (see Element.vb)
'   P TAB <key> TAB <name> TAB <spec id> TAB <storage> TAB <read-only 0/1> TAB <shared GUID or empty> TAB <value>
'   B TAB <GUID> TAB <name> TAB <spec id> TAB Instance|Type TAB <parameter group> TAB <category numbers, comma separated>
'   A TAB <analytical id> TAB <physical id>             analytical association
'   J TAB <cutting id> TAB <cut id>                     geometry join
'   <value>: i:<integer> d:<double> b:True|False s:<text> p:<x,y,z> c:<curve> cl:<curve;curve...>
'            ll:<loop/loop...> (each loop curve;curve...) n:<id,id...>; a curve is L<x,y,z,x,y,z> (line) or
'            A<start,end,point on arc>; numbers are invariant-culture, lengths in feet.

Imports Autodesk.Revit.DB.Structure

Namespace Autodesk.Revit.DB

    Friend NotInheritable Class DocumentFile
        Private Const Header As String = "REVIT-STANDIN-DOCUMENT"
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Private Shared ReadOnly Tab As String = ControlChars.Tab

        Friend Shared Sub Save(doc As Document, path As String)
            Dim w As New List(Of String) From {Header & Tab & "1", "NEXT" & Tab & doc.NextId}
            For Each e In doc.Elements.Values
                w.Add("E" & Tab & e.IdValue & Tab & e.GetType().FullName)
                w.AddRange(e.Data.Select(Function(kv) "D" & Tab & Esc(kv.Key) & Tab & Encode(kv.Value)))
                For Each kv In e.Slots
                    Dim s = kv.Value, ed = TryCast(s.Def, ExternalDefinition)
                    w.Add(String.Join(Tab, {"P", Esc(kv.Key), Esc(s.Def.NameText), If(s.Def.Spec?.TypeIdText, ""), CInt(s.Storage).ToString(),
                                            If(s.IsReadOnly, "1", "0"), If(ed Is Nothing, "", ed.GuidValue.ToString()), Encode(s.Value)}))
                Next
            Next
            For Each b In doc.Bindings
                w.Add(String.Join(Tab, {"B", b.Def.GuidValue.ToString(), Esc(b.Def.NameText), If(b.Def.Spec?.TypeIdText, ""),
                                        If(TypeOf b.Binding Is TypeBinding, "Type", "Instance"), b.Group.ToString(), String.Join(",", b.Binding.CategoryIds)}))
            Next
            w.AddRange(doc.Associations.Select(Function(a) "A" & Tab & a(0) & Tab & a(1)))
            w.AddRange(doc.Joins.Select(Function(j) "J" & Tab & j(0) & Tab & j(1)))
            IO.File.WriteAllLines(path, w, New Text.UTF8Encoding(False))
        End Sub

        Friend Shared Function Open(app As ApplicationServices.Application, path As String) As Document
            Dim lines = IO.File.ReadAllLines(path)
            If lines.Length = 0 OrElse Not lines(0).StartsWith(Header) Then Throw New IO.InvalidDataException("Not a stand-in document: " & path)
            Dim d As New Document(app)
            Dim cur As Element = Nothing
            For Each line In lines.Skip(1)
                Dim f = line.Split(ControlChars.Tab)
                Select Case f(0)
                    Case "NEXT" : d.NextId = CInt(f(1))
                    Case "E"
                        cur = DirectCast(Activator.CreateInstance(GetType(Document).Assembly.GetType(f(2), True), True), Element)
                        cur.Doc = d : cur.IdValue = CInt(f(1))
                        d.Elements(cur.IdValue) = cur
                    Case "D" : cur.Data(Unesc(f(1))) = Decode(f(2))
                    Case "P"
                        Dim spec = If(f(3) = "", Nothing, New ForgeTypeId(f(3)))
                        Dim def As Definition = If(f(6) = "", New InternalDefinition(Unesc(f(2)), spec), DirectCast(New ExternalDefinition(Unesc(f(2)), spec, New Guid(f(6))), Definition))
                        cur.Slots(Unesc(f(1))) = New ParamSlot(def, CType(CInt(f(4)), StorageType), f(5) = "1", Decode(f(7)))
                    Case "B"
                        Dim cs As New CategorySet
                        For Each c In f(6).Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                            cs.Insert(Category.Find(CInt(c)))
                        Next
                        Dim eb As ElementBinding = If(f(4) = "Type", New TypeBinding(cs), DirectCast(New InstanceBinding(cs), ElementBinding))
                        d.Bindings.Add(New BindingEntry(New ExternalDefinition(Unesc(f(2)), If(f(3) = "", Nothing, New ForgeTypeId(f(3))), New Guid(f(1))), eb, CInt(f(5))))
                    Case "A" : d.Associations.Add({CInt(f(1)), CInt(f(2))})
                    Case "J" : d.Joins.Add({CInt(f(1)), CInt(f(2))})
                    Case "" : Continue For
                    Case Else : Throw New IO.InvalidDataException("Unknown record: " & f(0))
                End Select
            Next
            Return d
        End Function

        Private Shared Function Esc(s As String) As String
            Return s.Replace("\", "\\").Replace(ControlChars.Tab, "\t").Replace(ControlChars.Lf, "\n").Replace(ControlChars.Cr, "\r")
        End Function

        Private Shared Function Unesc(s As String) As String
            Dim sb As New Text.StringBuilder
            Dim i = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    sb.Append(If(s(i) = "t"c, ControlChars.Tab, If(s(i) = "n"c, ControlChars.Lf, If(s(i) = "r"c, ControlChars.Cr, s(i)))))
                Else
                    sb.Append(s(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function

        Private Shared Function Curves(l As List(Of Curve)) As String
            Return String.Join(";", l.Select(Function(c) c.ToText()))
        End Function

        Private Shared Function ParseCurves(s As String) As List(Of Curve)
            Return s.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(c) Curve.Parse(c)).ToList()
        End Function

        Private Shared Function Encode(v As Object) As String
            If TypeOf v Is Integer Then Return "i:" & CInt(v)
            If TypeOf v Is Double Then Return "d:" & Curve.Fmt(CDbl(v))
            If TypeOf v Is Boolean Then Return "b:" & CBool(v).ToString()
            If TypeOf v Is String Then Return "s:" & Esc(CStr(v))
            If TypeOf v Is XYZ Then
                Dim p = DirectCast(v, XYZ)
                Return "p:" & Curve.Fmt(p.X) & "," & Curve.Fmt(p.Y) & "," & Curve.Fmt(p.Z)
            End If
            If TypeOf v Is Curve Then Return "c:" & DirectCast(v, Curve).ToText()
            If TypeOf v Is List(Of Curve) Then Return "cl:" & Curves(DirectCast(v, List(Of Curve)))
            If TypeOf v Is List(Of List(Of Curve)) Then Return "ll:" & String.Join("/", DirectCast(v, List(Of List(Of Curve))).Select(Function(l) Curves(l)))
            If TypeOf v Is List(Of Integer) Then Return "n:" & String.Join(",", DirectCast(v, List(Of Integer)))
            Throw New NotSupportedException("Cannot save a value of type " & v.GetType().Name)
        End Function

        Private Shared Function Decode(s As String) As Object
            Dim c = s.IndexOf(":"c)
            Dim t = s.Substring(c + 1)
            Select Case s.Substring(0, c)
                Case "i" : Return Integer.Parse(t, Inv)
                Case "d" : Return Double.Parse(t, Inv)
                Case "b" : Return Boolean.Parse(t)
                Case "s" : Return Unesc(t)
                Case "p"
                    Dim n = t.Split(","c).Select(Function(x) Double.Parse(x, Inv)).ToArray()
                    Return New XYZ(n(0), n(1), n(2))
                Case "c" : Return Curve.Parse(t)
                Case "cl" : Return ParseCurves(t)
                Case "ll" : Return t.Split("/"c).Select(Function(l) ParseCurves(l)).ToList()
                Case "n" : Return t.Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) Integer.Parse(x, Inv)).ToList()
            End Select
            Throw New IO.InvalidDataException("Unknown value: " & s)
        End Function
    End Class

End Namespace
