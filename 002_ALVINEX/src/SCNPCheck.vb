''' <summary>
''' Licence flags of the current run, set from the licence program's exit code in
''' DoSIRCAD.Do_TALTANOR: 1 = licensed, 2 = not licensed, 0 = not checked yet.
''' A Module, so the flags are also reachable unqualified.
''' </summary>
Public Module SCNPCheck
    Public ADAMFlag As Integer
    Public BLDFlag As Integer
    Public BUSFlag As Integer
    Public CREAFlag As Integer
    Public SS3Flag As Integer
    Public QuavoniaFlag As Integer
End Module
