''' <summary>
''' Holds CommonConst. A Module named GC in the ALVINEX namespace, so that both GC.CommonConst and
''' the unqualified CommonConst (promoted from the module) resolve without a project import.
''' Inside ALVINEX, GC therefore means this module; System.GC must be written in full.
''' </summary>
Friend Module GC

    ''' <summary>Common constants: data-file keys, encoding name and the rebar kind codes.</summary>
    Friend NotInheritable Class CommonConst
        ''' <summary>DataIO key of the wall type-array (3D) HAI file.</summary>
        Public Const BUFNAME_MENU_TYPEARRAY3DHAI As String = "WWTHAI3D"
        Public Const SHIFT_JIS As String = "shift_jis"

        ' Rebar kind codes (Mate of the detail files) and the material names they stand for.
        Public Const REBAR_CIR_NUM As String = "1"
        Public Const REBAR_CIR_NAME As String = "丸鋼"
        Public Const REBAR_FLAT_NUM As String = "2"
        Public Const REBAR_FLAT_NAME As String = "平鋼"
        Public Const REBAR_DEF_NUM As String = "3"
        Public Const REBAR_DEF_NAME As String = "異形鉄筋"
        Public Const REBAR_D10_NUM As String = "4"
        Public Const REBAR_D10_NAME As String = "D10"
        Public Const REBAR_D13_NUM As String = "5"
        Public Const REBAR_D13_NAME As String = "D13"
        Public Const REBAR_D16_NUM As String = "6"
        Public Const REBAR_D16_NAME As String = "D16"
        Public Const REBAR_D19_NUM As String = "7"
        Public Const REBAR_D19_NAME As String = "D19"
        Public Const REBAR_D22_NUM As String = "8"
        Public Const REBAR_D22_NAME As String = "D22"
        Public Const REBAR_D25_NUM As String = "9"
        Public Const REBAR_D25_NAME As String = "D25"
        Public Const REBAR_D29_NUM As String = "10"
        Public Const REBAR_D29_NAME As String = "D29"
        Public Const REBAR_D32_NUM As String = "11"
        Public Const REBAR_D32_NAME As String = "D32"
        Public Const REBAR_D35_NUM As String = "12"
        Public Const REBAR_D35_NAME As String = "D35"
        Public Const REBAR_D38_NUM As String = "13"
        Public Const REBAR_D38_NAME As String = "D38"
        Public Const REBAR_D41_NUM As String = "14"
        Public Const REBAR_D41_NAME As String = "D41"
        Public Const REBAR_D51_NUM As String = "15"
        Public Const REBAR_D51_NAME As String = "D51"
    End Class

End Module
