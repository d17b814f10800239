' Shared, process-wide state for moving converted data into a Revit model: the command context,
' center and origin coordinates, joint-log data and its flag, member info, cover types, parameter
' ids and a string-keyed element lookup. Every member is a Shared field with no logic, so any
' caller reads and overwrites the same single copy, and values persist until reassigned.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms

Public Class RevitData

    Public Shared RevitCommandData As ExternalCommandData

    Public Shared RevitType As Integer

    Public Shared IsRevitOneBox As Boolean

    ''' <summary>
    ''' Revitドキュメント上の位置情報 (この値はOriginとしては利用していない)
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared RevitCenterPointX As Double
    Public Shared RevitCenterPointY As Double
    Public Shared RevitCenterPointZ As Double

    ''' <summary>
    ''' 現在移行中のブロックにおける基準点座標
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared RevitOriginX As Double
    Public Shared RevitOriginY As Double
    Public Shared RevitOriginZ As Double


    '継ぎ手の情報取得

    Public Shared ConvFugo As SIRCADReadFile.ReadLogFileStructure
    ''' <summary>
    ''' Kept apart from ConvFugo; this class does not set either one from the other.
    ''' </summary>
    Public Shared ConvFugoFlag As Boolean

    ''' <summary>
    ''' 移行データにおける部材情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared BuzaiFlag As String

    ''' <summary>
    ''' かぶり設定情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared rctSet As List(Of RebarCoverType)

    ''' <summary>
    ''' Revit上に設定済みのパラメータ情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ParamSetIds As List(Of ElementId)

    ''' <summary>
    ''' HAIデータから作成した通り芯番号を検索するためのリスト
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared FoundationLinkList As Dictionary(Of String, Autodesk.Revit.DB.Element)


End Class
