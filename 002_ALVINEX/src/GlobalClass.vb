' Holds process-wide settings and results as Public Shared fields, so any code can read or change
' them and values persist until reassigned; nothing here initialises or validates them.
Imports ClientDll.DXF.Structure

Public Class GlobalClass
    '     コード
    '      1 : TALTANOR6
    Public Shared SystemType As Integer = 0

    ''' <summary>
    ''' Integer fields start at zero unless assigned.
    ''' </summary>
    Public Shared ProbeX As Integer
    Public Shared ProbeY As Integer
    Public Shared ProbeZ As Integer

    Public Shared xHariUp As Integer
    Public Shared yHariUp As Integer
    Public Shared xHariDn As Integer
    Public Shared yHariDn As Integer

    Public Shared HariTekinInfo As ScadPolyStructure.HaitiIti

    Public Shared ZoneCode As Integer      'Zの先頭インデックス
    Public Shared ZoneTicks As Long      'Zの総数
    ''' <summary>
    ''' Arrays here start as Nothing until assigned, so callers must check before indexing.
    ''' </summary>
    Public Shared SourceNames() As String   '使用地震波

    '地下水位面データ
    '突き上げ型：GreenLevels(0)=GL  GreenLevels(1 - n)=地下水位（側端部より順に）
    Public Shared GreenLevels() As String
    Public Shared BlueLevels() As String
    Public Shared SpotLevels() As String

    Public Shared CSVFileReSet As Boolean

    Public Shared SircadConvFlag As Integer             'TALTANOR3,4,5用　SircadConv用フラグ
    Public Shared SSCtable As Integer           '基礎同定　0:単杭 1:フーチング杭 2:群杭

    Public Shared KisoKuiFlg As Boolean             '杭基礎　true:杭作成済み false:杭未作成

End Class
