Imports App.Resources

''' <summary>
''' Names that MakeBuzaiForm and MakeTekinForm use unqualified (a Module, so its members are
''' visible in the whole ALVINEX namespace). Where the same text is read through
''' EncodedStringTable elsewhere, that member is returned.
''' </summary>
Public Module ScadGlobal

    '鉄筋ファミリ(梁Hoop): folder & 2023 & ext, then name & native suffix, as the other rebar families
    Public ReadOnly Property RebarFolderName As String
        Get
            Return EncodedStringTable.DecodeText181()
        End Get
    End Property
    Public ReadOnly Property RebarFamilyExt As String
        Get
            Return EncodedStringTable.DecodeText195()
        End Get
    End Property
    Public ReadOnly Property RebarFamilyPathNative As String
        Get
            Return EncodedStringTable.DecodeText159()
        End Get
    End Property
    ''' <summary>Separator between the group name and the family name in a rebar type name.</summary>
    Public ReadOnly Property RebarFamilyParam As String
        Get
            Return EncodedStringTable.DecodeText178()
        End Get
    End Property
    ''' <summary>Girder rebar family, shared by the main bars and the hoops.</summary>
    Public ReadOnly Property RebarFamilyName As String
        Get
            Return EncodedStringTable.DecodeAt7630Len4()
        End Get
    End Property

    ''' <summary>Section file of the steel girders (SGGsta); also their BuzaiFlag.</summary>
    Public Const HIYSta As String = "HSGSta"
    ''' <summary>Section file of the other steel girders (SCGsta), whose BuzaiFlag is "HSCSta".</summary>
    Public Const HINGsta As String = "HSCSta"
    ''' <summary>Section type that has no end lengths (SGS.Type), the special type of the girder families.</summary>
    Public ReadOnly Property SKTyp As String
        Get
            Return EncodedStringTable.љ()
        End Get
    End Property
    ''' <summary>HAI file name of the steel girders (the SGHAI data).</summary>
    Public Const RibFileName As String = FNAME.FA_SGHAI_DAT
    ''' <summary>HAI file name of the beams placed on walls (KABE).</summary>
    Public ReadOnly Property KOBAJU_tanNaS As String
        Get
            Return EncodedStringTable.Decode8094_16()
        End Get
    End Property
    ''' <summary>HAI file name of the small beams (KOBA).</summary>
    Public ReadOnly Property KOBAJU_tanNo As String
        Get
            Return EncodedStringTable.DecodeKobaFile()
        End Get
    End Property
    ''' <summary>Flag mark of a pin/joint that is present (as SPH.PDW and SPH.PUP).</summary>
    Public ReadOnly Property WritePin As String
        Get
            Return EncodedStringTable.DecodeFlagMark()
        End Get
    End Property
    ''' <summary>Concrete material used when no material matches the concrete name.</summary>
    Public Const CommandModelName As String = "コンクリート"

End Module
