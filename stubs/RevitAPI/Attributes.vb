' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Autodesk.Revit.Attributes: the attributes on external commands and applications.

Namespace Autodesk.Revit.Attributes

    Public Enum TransactionMode
        Manual = 1
    End Enum

    Public Enum RegenerationOption
        Manual = 1
    End Enum

    Public Enum JournalingMode
        UsingCommandData = 0
    End Enum

    <AttributeUsage(AttributeTargets.Class)>
    Public Class TransactionAttribute
        Inherits Attribute
        Friend ReadOnly Mode As TransactionMode

        Public Sub New(mode As TransactionMode)
            Me.Mode = mode
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class RegenerationAttribute
        Inherits Attribute
        Friend ReadOnly [Option] As RegenerationOption

        Public Sub New([option] As RegenerationOption)
            Me.[Option] = [option]
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class JournalingAttribute
        Inherits Attribute
        Friend ReadOnly Mode As JournalingMode

        Public Sub New(mode As JournalingMode)
            Me.Mode = mode
        End Sub
    End Class

End Namespace
