' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Shared parameter file: Revit's tab separated text (header lines start with '*', groups with GROUP, parameters
' with PARAM: GUID, NAME, DATATYPE, DATACATEGORY, GROUP id, VISIBLE, DESCRIPTION, USERMODIFIABLE, HIDEWHENNOVALUE).
' Creating a group or a definition rewrites the file, as Revit does.

Namespace Autodesk.Revit.DB

    Public Class DefinitionFile
        Friend ReadOnly Path As String
        Private ReadOnly _groups As DefinitionGroups

        Friend Sub New(path As String)
            Me.Path = path
            _groups = New DefinitionGroups(Me)
            For Each line In IO.File.ReadAllLines(path)
                Dim f = line.Split(ControlChars.Tab)
                If f(0) = "GROUP" AndAlso f.Length >= 3 Then
                    _groups.Items.Add(New DefinitionGroup(Me, CInt(f(1)), f(2)))
                ElseIf f(0) = "PARAM" AndAlso f.Length >= 6 Then
                    Dim g = _groups.Items.FirstOrDefault(Function(x) x.Id = CInt(f(5)))
                    If g Is Nothing Then Continue For
                    Dim d As New ExternalDefinition(f(2), If(SpecTypeId.FromName(f(3)), SpecTypeId.String.Text), New Guid(f(1)))
                    d.Visible = f.Length < 7 OrElse f(6) <> "0"
                    g.Definitions.Items.Add(d)
                End If
            Next
        End Sub

        Public ReadOnly Property Groups As DefinitionGroups
            Get
                Return _groups
            End Get
        End Property

        Friend Sub Save()
            Dim t = ControlChars.Tab
            Dim lines As New List(Of String) From {"# This is a Revit shared parameter file.", "# Do not edit manually.",
                "*META" & t & "VERSION" & t & "MINVERSION", "META" & t & "2" & t & "1", "*GROUP" & t & "ID" & t & "NAME"}
            lines.AddRange(_groups.Items.Select(Function(g) "GROUP" & t & g.Id & t & g.NameText))
            lines.Add(String.Join(t, {"*PARAM", "GUID", "NAME", "DATATYPE", "DATACATEGORY", "GROUP", "VISIBLE", "DESCRIPTION", "USERMODIFIABLE", "HIDEWHENNOVALUE"}))
            For Each g In _groups.Items
                For Each d In g.Definitions.Items
                    lines.Add(String.Join(t, {"PARAM", d.GuidValue.ToString(), d.NameText, SpecTypeId.SpecName(d.Spec), "", g.Id.ToString(), If(d.Visible, "1", "0"), "", "1", "0"}))
                Next
            Next
            IO.File.WriteAllLines(Path, lines, Text.Encoding.Unicode)
        End Sub
    End Class

    Public Class DefinitionGroups
        Private ReadOnly _file As DefinitionFile
        Friend ReadOnly Items As New List(Of DefinitionGroup)

        Friend Sub New(file As DefinitionFile)
            _file = file
        End Sub

        Default Public ReadOnly Property Item(name As String) As DefinitionGroup
            Get
                Return Items.FirstOrDefault(Function(g) g.NameText = name)
            End Get
        End Property

        Public Function Create(name As String) As DefinitionGroup
            If Item(name) IsNot Nothing Then Throw New ArgumentException("A group with this name already exists.")
            Dim g As New DefinitionGroup(_file, If(Items.Count = 0, 1, Items.Max(Function(x) x.Id) + 1), name)
            Items.Add(g)
            _file.Save()
            Return g
        End Function
    End Class

    Public Class DefinitionGroup
        Friend ReadOnly File As DefinitionFile
        Friend ReadOnly Id As Integer
        Friend ReadOnly NameText As String
        Private ReadOnly _definitions As Definitions

        Friend Sub New(file As DefinitionFile, id As Integer, name As String)
            Me.File = file : Me.Id = id : NameText = name
            _definitions = New Definitions(Me)
        End Sub

        Public ReadOnly Property Definitions As Definitions
            Get
                Return _definitions
            End Get
        End Property
    End Class

    Public Class Definitions
        Private ReadOnly _group As DefinitionGroup
        Friend ReadOnly Items As New List(Of ExternalDefinition)

        Friend Sub New(group As DefinitionGroup)
            _group = group
        End Sub

        Default Public ReadOnly Property Item(name As String) As Definition
            Get
                Return Items.FirstOrDefault(Function(d) d.NameText = name)
            End Get
        End Property

        Public Function Create(options As ExternalDefinitionCreationOptions) As Definition
            If Item(options.Name) IsNot Nothing Then Throw New ArgumentException("A definition with this name already exists in the group.")
            Dim d As New ExternalDefinition(options.Name, options.Type, Guid.NewGuid())
            d.Visible = options.Visible
            Items.Add(d)
            _group.File.Save()
            Return d
        End Function
    End Class

    Public Class ExternalDefinitionCreationOptions
        Friend ReadOnly Name As String
        Friend ReadOnly Type As ForgeTypeId

        Public Sub New(name As String, dataType As ForgeTypeId)
            Me.Name = name : Type = dataType
        End Sub

        Public Property Visible As Boolean = True
    End Class

End Namespace
