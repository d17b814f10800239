''' <summary>
''' Constants imported by SIRCADReadHAI.SteelAndPolygons.vb: DataIO.ReadIn keys of its data files and the
''' section, key names and defaults of its Visual Basic program settings.
''' </summary>
Public NotInheritable Class ConstantEntity
    ' DataIO.ReadIn keys
    Public Const COLLECTION_MATERIAL_STEEL As String = "ZSTEEL"
    Public Const COLLECTION_POLY As String = "POLY3D"
    Public Const COLLECTION_SIRCAD_SIGUTI As String = "SIGUTI"

    ' GetSetting(YearFolderName, COLLECTION_GROUP, key, default)
    Public Const COLLECTION_GROUP As String = "SIRCAD"
    ''' <summary>Default of the key lookups; numeric, because the results go to Integers.</summary>
    Public Const SECTION_APPPATH As String = "0"
    Public Const NAME_KEY_REBARFILE_UNIT_MM As String = "RebarFileUnitMM"
    Public Const NAME_KEY_TAKASAFILE_UNIT_MM As String = "TakasaFileUnitMM"
    Public Const NAME_KEY_BUILD_KATASHU As String = "BuildKatashu"
    Public Const NAME_KEY_BUILD_HEIGHT As String = "BuildHeight"
    Public Const NAME_KEY_CONC_UNIT As String = "ConcUnit"
    Public Const NAME_KEY_CONC_VOL_UNIT As String = "ConcVolUnit"
    Public Const SETTING_DEFAULT_BUIL_KAYASHU As String = "0"
    Public Const SETTING_DEFAULT_CONC_UNIT As String = "0"
End Class
