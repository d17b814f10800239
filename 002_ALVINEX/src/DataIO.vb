' Builds an input-file path from BasicTool's data path and job name, creating its parent folder
' when missing, and returns the path without opening any file.
Imports System.IO

Public Class DataIO

    ''' <summary>
    ''' Returns both values through ByRef so one call fills the caller's locals.
    ''' </summary>
    Private Shared Sub nf(ByRef s As String, ByRef n As String)
        '"入力データパス"
        s = BasicTool.DataPath()
        'データ格納パス名
        n = BasicTool.JobName()
    End Sub

    Public Shared Function ReadIn(ByVal File As String) As String
        Dim sPath As String = ""
        Dim sName As String = ""
        Dim iFileName As String = ""
        Dim i As Integer = 0

        nf(sPath, sName)

        '入力データ:SScalc
        iFileName = sPath
        ' Names holding the path separator are appended as is; others get the separator plus JobExtension of the job name.
        If InStr(File, App.Resources.EncodedStringTable.DecodeAt1072Len2()) <> 0 Then
            iFileName = iFileName & File
        Else
            iFileName = iFileName & File & App.Resources.EncodedStringTable.DecodeAt1072Len2() & BasicTool.JobExtension(sName)
        End If
        ' GetDirectoryName gives Nothing for a root path and empty text when there is no folder
        ' part; both skip creation.
        Dim sDir As String = Path.GetDirectoryName(iFileName)
        If sDir IsNot Nothing AndAlso sDir <> "" Then
            If Not Directory.Exists(sDir) Then
                Directory.CreateDirectory(sDir)
            End If
        End If

        ReadIn = iFileName
    End Function

    Public Shared Sub ReadOut(ByVal File As String)
    End Sub
End Class
