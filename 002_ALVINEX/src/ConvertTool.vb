Public Class ConvertTool

    ''' <summary>
    ''' 単位変換 mm2 -> inch
    ''' </summary>
    ''' <param name="mm">mm値</param>
    ''' <returns>inch値</returns>
    ''' <remarks></remarks>
    Public Shared Function mm2inch(ByVal mm As Double) As Double
        ' 304.8 is the number of millimetres in one foot, Revit's internal length unit, so 609.6
        ' gives 2.0.
        Return mm / 304.8
    End Function
    Public Shared Function mm2inch(ByVal mm As Autodesk.Revit.DB.XYZ) As Autodesk.Revit.DB.XYZ
        ' Divides each coordinate of the point by 304.8.
        Return mm / 304.8
    End Function
    ''' <summary>
    ''' '単位変換 inch -> mm
    ''' </summary>
    ''' <param name="inch">inchち値</param>
    ''' <returns>mm値</returns>
    ''' <remarks></remarks>
    Public Shared Function inch2mm(ByVal inch As Double) As Double
        Return inch * 304.8
    End Function
    Public Shared Function inch2mm(ByVal inch As Autodesk.Revit.DB.XYZ) As Autodesk.Revit.DB.XYZ
        Return inch * 304.8
    End Function

    ''' <summary>
    ''' '角度変換 Ang -> rad
    ''' </summary>
    ''' <param name="Rot">角度</param>
    ''' <returns>radian値</returns>
    ''' <remarks></remarks>
    Public Shared Function Ang2Rad(ByVal Rot As Double) As Double
        ' 90 gives π/2, about 1.5708.
        Return (Rot * (Math.PI / 180))
    End Function
    ''' <summary>
    ''' '角度変換 rad -> Ang
    ''' </summary>
    ''' <param name="Rot">radian値</param>
    ''' <returns>角度</returns>
    ''' <remarks></remarks>
    Public Shared Function Rad2Ang(ByVal Rot As Double) As Double
        ' π gives 180. No wrapping is done, so 3π gives 540.
        Return (Rot * 180 / Math.PI)
    End Function

End Class
