''' <summary>
''' DataIO.ReadIn keys of the HAI data files read by SIRCADReadHAI.
''' </summary>
Public NotInheritable Class FNAME
    Public Const FA_FCCHAI_DAT As String = "FCCHAI"
    Public Const FA_PPHAI_DAT As String = "PPHAI"
    Public Const FA_SGHAI_DAT As String = "SGHAI"
    Public Const FA_SGJNT_DAT As String = "SGJNT"
End Class
