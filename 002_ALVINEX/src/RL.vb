''' <summary>
''' Texts of MakeLevelForm (resource-style: one Shared ReadOnly property per text).
''' </summary>
Friend NotInheritable Class RL
    ''' <summary>Name of the drawing level at the first floor.</summary>
    Friend Shared ReadOnly Property USYO As String = "作図用1FL"
    ''' <summary>Temporary name prefix while levels are renamed.</summary>
    Friend Shared ReadOnly Property TyakunamePrefix As String = "_TMP_LEVEL_"
    ''' <summary>Name of the ground level.</summary>
    Friend Shared ReadOnly Property Zero As String = "地盤面"
    Friend Shared ReadOnly Property NoLevel As String = "モデルのレベル数がデータの階数と一致しません。"
    ''' <summary>{0} = story name.</summary>
    Friend Shared ReadOnly Property NoLevel2 As String = "レベル「{0}」がモデルにありません。"
    Friend Shared ReadOnly Property canContinueMessage As String = "モデルのレベルがデータと一致しません。処理を続けますか？"
    Friend Shared ReadOnly Property canContinueCaption As String = "レベルの確認"
    Friend Shared ReadOnly Property levelErrorTitleTxt As String = "レベルエラー"
    Friend Shared ReadOnly Property errorLevel3337 As String = "レベルの高さを変更できませんでした。"
End Class
