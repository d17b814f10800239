' Stand-in for the outside licence tool/service that LicenseGate asks (the real one is not to be had here).
' It always refuses: the tool reports itself as not installed, and no licence is ever granted.
Friend NotInheritable Class LicenseManager

    ''' <summary>Status of the last call: 2 = tool not installed, -101 = no stored licence, 0 = none.</summary>
    Friend Shared LastStatus As Integer

    Friend Shared Function Open(ByVal appId As Long, ByVal server As String, ByVal user As String) As Integer
        LastStatus = 2
        Return LastStatus
    End Function

    Friend Shared Function Acquire(ByVal useStored As Boolean) As Boolean
        LastStatus = If(useStored, -101, 2)
        Return False
    End Function

    ''' <summary>Releases a held seat; none is ever held here.</summary>
    Friend Shared Sub TryRefresh(ByVal silent As Boolean)
        LastStatus = 0
    End Sub

End Class
