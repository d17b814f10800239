''' <summary>
''' Text constants of the data access: Text.DBフォルダ holds the DataIO.ReadIn keys (data folders)
''' of the slab and wall HAI files.
''' </summary>
Public NotInheritable Class Ctx
    Public NotInheritable Class Text
        Public NotInheritable Class DBフォルダ
            Public Const SLAB As String = "SLABTHAI"
            Public Const 壁 As String = "WWHAI"
            Public Const 壁継手 As String = "WWJNT"
        End Class
    End Class
End Class
