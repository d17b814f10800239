''' <summary>
''' Progress texts of DelRevitForm (resource-style: one Shared ReadOnly property per text).
''' </summary>
Friend NotInheritable Class Language
    Friend Shared ReadOnly Property k_ti_Transform_Trans_PrimitiveFromOldModel As String = "旧モデルの要素を検索しています..."
    Friend Shared ReadOnly Property k_ti_Transform_Trans_Mass5FromOldModel As String = "旧モデルの要素を削除しています..."
End Class
