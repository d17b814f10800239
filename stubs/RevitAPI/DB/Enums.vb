' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Enumerations of Autodesk.Revit.DB. Numbers are Revit's where they are known (the SDK's
' BuiltInCategory ids); members without a number only need to be distinct here.

Namespace Autodesk.Revit.DB

    Public Enum StorageType
        None = 0
        [Integer] = 1
        [Double] = 2
        [String] = 3
        ElementId = 4
    End Enum

    Public Enum BuiltInParameterGroup
        INVALID = -1
        PG_STRUCTURAL
    End Enum

    ''' <summary>
    ''' Only four of Revit's TransactionStatus members exist here. Revit's enum also has Pending,
    ''' Error and Proceed.
    ''' </summary>
    Public Enum TransactionStatus
        Uninitialized = 0
        Started = 1
        RolledBack = 2
        Committed = 3
    End Enum

    Public Enum BuiltInCategory
        OST_Walls = -2000011
        OST_Floors = -2000032
        OST_Grids = -2000220
        OST_Levels = -2000240
        OST_TitleBlocks = -2000280
        OST_Materials = -2000700
        OST_SWallRectOpening = -2000999
        OST_StructuralFoundation = -2001300
        OST_StructuralFraming = -2001320
        OST_StructuralColumns = -2001330
        OST_Sheets = -2003100
        OST_ProjectInformation = -2003101
    End Enum

    Public Enum BuiltInParameter
        ALL_MODEL_TYPE_MARK
        ALL_MODEL_TYPE_NAME
        ANALYTICAL_ELEMENT_STRUCTURAL_ROLE
        ANALYTICAL_MODEL_LOCK_PARAM
        CLEAR_COVER_BOTTOM
        CLEAR_COVER_OTHER
        CLEAR_COVER_TOP
        END_Y_JUSTIFICATION
        FAMILY_BASE_LEVEL_OFFSET_PARAM
        FAMILY_BASE_LEVEL_PARAM
        FAMILY_LEVEL_PARAM
        FAMILY_TOP_LEVEL_OFFSET_PARAM
        FAMILY_TOP_LEVEL_PARAM
        FLOOR_HEIGHTABOVELEVEL_PARAM
        INSTANCE_ELEVATION_PARAM
        INSTANCE_REFERENCE_LEVEL_PARAM
        INSTANCE_STRUCT_USAGE_PARAM
        LEVEL_PARAM
        MATERIAL_ID_PARAM
        PHY_MATERIAL_PARAM_CONCRETE_COMPRESSION
        PHY_MATERIAL_PARAM_LIGHT_WEIGHT
        PHY_MATERIAL_PARAM_POISSON_MOD1
        PHY_MATERIAL_PARAM_TYPE
        PHY_MATERIAL_PARAM_UNIT_WEIGHT
        PHY_MATERIAL_PARAM_YOUNG_MOD1
        REBAR_BAR_DIAMETER
        REBAR_BAR_STIRRUP_BEND_DIAMETER
        REBAR_HOOK_ANGLE
        REBAR_HOOK_LINE_LEN_FACTOR
        REBAR_HOOK_STYLE
        REBAR_STANDARD_BEND_DIAMETER
        REBAR_STANDARD_HOOK_BEND_DIAMETER
        SCHEDULE_BASE_LEVEL_OFFSET_PARAM
        SCHEDULE_BASE_LEVEL_PARAM
        SCHEDULE_TOP_LEVEL_OFFSET_PARAM
        SCHEDULE_TOP_LEVEL_PARAM
        START_Y_JUSTIFICATION
        STRUCTURAL_ANALYSIS_RESULT_SCHEMA
        STRUCTURAL_ANALYTICAL_MODEL
        STRUCTURAL_ANALYTICS_GROUP
        STRUCTURAL_BEND_DIR_ANGLE
        STRUCTURAL_MATERIAL_PARAM
        STRUCTURAL_SECTION_INVERTED
        WALL_BASE_CONSTRAINT
        WALL_BASE_OFFSET
        WALL_HEIGHT_TYPE
        WALL_TOP_OFFSET
        WALL_USER_HEIGHT_PARAM
        YZ_JUSTIFICATION
        Y_JUSTIFICATION
        Z_OFFSET_VALUE
        Z_OFFSET_VALUE_AT_END
    End Enum

    Public Enum FloorFace
        Top
    End Enum

    Public Enum WallKind
        Basic = 0
    End Enum

    Public Enum MaterialFunctionAssignment
        [Structure] = 1
    End Enum

    Public Enum EndCapCondition
        IndependentCap
    End Enum

    Public Enum ViewFamily
        FloorPlan
        StructuralPlan
    End Enum

End Namespace
