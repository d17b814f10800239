' Adds two more ScadHAIStructure structures that each need a call before use.
' MSParamStructure.Init sets P35, and SLABxHAITI.Initialize creates the Point and OffsetZ arrays,
' which stay Nothing until then.
Imports System.Data.OleDb      'OLE DBを使用してデータベースにアクセスする時に必要
Imports System.Data.SqlClient  'SQL ServerにNET Framework Data Providerを使用してデータベースにアクセスする時に必要

Partial Public Class ScadHAIStructure
    ''' <summary>
    ''' バランスドパラメーター
    ''' </summary>
    Public Structure MSParamStructure
        ''' <summary></summary>
        Public P35 As Single

        Public Sub Init()
            ' Without Init, P35 keeps the structure default of 0.
            Me.P35 = 40
        End Sub
    End Structure

    Public Structure SLABxHAITI
        ''' <summary></summary>
        Public FUGO As String
        ''' <summary></summary>
        Public Corner As Integer
        ''' <summary></summary>
        Public Point() As SLABxPOINT
        ''' <summary></summary>
        Public Osae As String
        ''' <summary></summary>
        Public Level As Integer
        ''' <summary></summary>
        Public UW As Integer
        ''' <summary></summary>
        Public DW As Integer
        ''' <summary></summary>
        Public ShuFlag As Integer
        ''' <summary></summary>
        Public OfsFlag As Char
        ''' <summary></summary>
        Public OffsetZ() As Single
        ''' <summary></summary>
        Public Space As String
        Public Sub Initialize()
            ' An upper bound of 8 gives nine elements, indices 0 to 8. ReDim without Preserve
            ' drops any earlier contents.
            ReDim Me.Point(8)
            ReDim Me.OffsetZ(8)
        End Sub
    End Structure
End Class
