' Holds a Revit Material together with its name, and exposes both through read-only properties.
Imports Autodesk.Revit.DB
Imports RVT = Autodesk.Revit.DB
Public Class MaterialMap
    Private ReadOnly _material As Material

    ' Hide default class constructor
    Private Sub New()
    End Sub

    Public Sub New(ByVal material As Material)
        ' The name is read once here, so MaterialName keeps the value from construction time even
        ' if the material is renamed later.
        _matName = material.Name
        _material = material
    End Sub

    Private ReadOnly _matName As String

    Public ReadOnly Property MaterialName As String
        Get
            Return _matName
        End Get
    End Property

    Public ReadOnly Property Material As Material
        Get
            Return _material
        End Get
    End Property
End Class
