''' <summary>
''' Only the names of FiXed are used: MakeBuzaiForm reads FiXed.STIfc.ToString() as the name of a
''' framing type parameter.
''' </summary>
Public Class MakeSteelForm

    Public Enum FiXed
        STIfc
    End Enum

End Class
