Imports App.Resources

''' <summary>
''' Names of the job's detail and material files (DataIO.ReadIn keys and file names under the job
''' folder) and the markers used to parse them. Names that other code reads through
''' EncodedStringTable are taken from there.
''' </summary>
Public NotInheritable Class ScadDataPath

    ''' <summary>Encoding of the job's CSV files, the same as the other job text files.</summary>
    Public Shared ReadOnly Property Encoding As String
        Get
            Return EncodedStringTable.DecodeAt25326Len18()
        End Get
    End Property

    '詳細入力ファイル(HDT)
    Public Const DetailCol As String = "HDTCOL"
    Public Const DetailGir As String = "HDTGIR"
    Public Const DetailKis As String = "HDTKIS"
    Public Const DetailKui As String = "HDTKUI"
    Public Const Deatil3DTiku As String = "HDTTIKU"

    '材料テーブル(Zsetu / Zbar)
    Public Const Material_Conc As String = "ZSETU"
    Public Const Material_Rebar As String = "ZBAR"

    ''' <summary>Job file DataPath &amp; this &amp; JobExtension: floor or floor range, kind, concrete type, Fc.</summary>
    Public Const Material_Conc_HAI_Base As String = "MATECONC"
    ''' <summary>Separator of a floor range such as "3-5".</summary>
    Public Const Material_Conc_HAI_FLoorRange As String = "-"

    ''' <summary>Job file DataPath &amp; this &amp; JobExtension: rebar kind, Type1, direction, materials...</summary>
    Public Const Material_Rebar_HAI_Base As String = "MATEBAR"
    ''' <summary>Common file two folders above the job data, used when the job has none.</summary>
    Public Shared ReadOnly Property Material_Rebar_CommonHAI As String
        Get
            Return EncodedStringTable.DecodeAt1072Len2() & Material_Rebar_HAI_Base & BasicTool.JobExtension("")
        End Get
    End Property
    Public Const Material_Rebar_HAI_Type1_0 As String = "0"
    Public Const Material_Rebar_HAI_Type1_2 As String = "2"
    Public Const Material_Rebar_HAI_Direction_1 As String = "1"

    ''' <summary>Per-member rebar file: {0} is the member key below.</summary>
    Public Const Material_Rebar_MemberPolygon As String = "MATEBAR_{0}"
    ''' <summary>Section header line "Type1-Direction" of a per-member rebar file.</summary>
    Public Const Material_Rebar_MemberPolygon_FLRange As String = "^\s*\d+\s*-\s*\d+\s*$"

    ' Member keys: the same texts GetMaterialsForm passes to LoadDetailRecords.
    Public Shared ReadOnly Property Material_Rebar_ColumnPolygon As String
        Get
            Return EncodedStringTable.DecodeSupportKey()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_GirderPolygon As String
        Get
            Return EncodedStringTable.DecodeSupportUpperKey()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_WallPolygon As String
        Get
            Return EncodedStringTable.DecodeWallKey()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_SlabPolygon As String
        Get
            Return EncodedStringTable.DecodeSlabKey()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_StairsPolygon As String
        Get
            Return EncodedStringTable.DecodeStairKey()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_BeamPolygon As String
        Get
            Return EncodedStringTable.DecodeSecondaryKey()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_BracePolygon As String
        Get
            Return EncodedStringTable.DecodeAt556Len6()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_OpeningPolygon As String
        Get
            Return EncodedStringTable.DecodeOpeningKey()
        End Get
    End Property
    Public Shared ReadOnly Property Material_Rebar_FoundationsPolygon As String
        Get
            Return EncodedStringTable.DecodeFloorKey()
        End Get
    End Property

    ''' <summary>
    ''' Rebar mark table: job file DataPath &amp; this &amp; JobExtension, else the common file two
    ''' folders up (this name as is).
    ''' </summary>
    Public Shared ReadOnly Property Material_RebarConstruction As String
        Get
            Return EncodedStringTable.DecodeAt1072Len2() & "REBARCONST"
        End Get
    End Property
    ''' <summary>Shipped rebar mark table beside the add-in's folder.</summary>
    Public Shared ReadOnly Property Material_RebarConstruction_inUser As String
        Get
            Return Material_RebarConstruction & BasicTool.JobExtension("")
        End Get
    End Property

End Class
