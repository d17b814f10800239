' Declares a log-read record that holds one array of three-string entries per member family, all
' sized together by Initialize.
#Region "［イーザススファイル読込用ファイル構造定義］"
Public Class SIRCADReadFile
#Region "Log File"
    ''' <summary>
    ''' Copying this structure copies only the array references, so a copy and its source then share
    ''' the same entries.
    ''' </summary>
    Public Structure ReadLogFileStructure
        Public CCC() As subReadLogFileStructure ''''''GGG - CCC - CCC - GGG    
        Public GGG() As subReadLogFileStructure
        Public CGG() As subReadLogFileStructure ''''''GGG - CCC - CCC - GGG -
        Public CFG() As subReadLogFileStructure
        Public FGG() As subReadLogFileStructure
        Public BBB() As subReadLogFileStructure  ''''''BBB - CBB - CBB - BBB    
        Public CBB() As subReadLogFileStructure
        Public CFB() As subReadLogFileStructure  ''''''BBB - CBB - CBB - BBB -   
        Public FBB() As subReadLogFileStructure
        Public WALL() As subReadLogFileStructure
        Public SLAB() As subReadLogFileStructure
        Public VBRA() As subReadLogFileStructure
        Public BRAC() As subReadLogFileStructure
        Public FFF() As subReadLogFileStructure
        ''' <summary>
        ''' With i = 0, each ReDim makes a one-element array (index 0 only) and drops earlier
        ''' contents; growing an array later while keeping entries needs ReDim Preserve.
        ''' </summary>
        Public Sub Initialize()
            Dim i As Integer = 0
            ReDim CCC(i) : ReDim GGG(i) : ReDim CGG(i)
            ReDim CFG(i) : ReDim FGG(i) : ReDim BBB(i)
            ReDim CBB(i) : ReDim CFB(i) : ReDim FBB(i)
            ReDim WALL(i)
            ReDim SLAB(i)
            ReDim VBRA(i)
            ReDim BRAC(i)
            ReDim FFF(i)
        End Sub
    End Structure
    Public Structure subReadLogFileStructure
        Public Z As String
        Public sirFugo As String
        Public orgFugo As String
    End Structure
#End Region
End Class
#End Region
