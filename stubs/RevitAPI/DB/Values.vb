' Stand-in for Autodesk Revit's API (not Revit), written from the calls of the ALVINEX add-in.
' Value types of Autodesk.Revit.DB: XYZ, ElementId, ForgeTypeId, SpecTypeId, Color, Outline, Options.

Namespace Autodesk.Revit.DB

    Public Class XYZ
        Private ReadOnly _x, _y, _z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            _x = x : _y = y : _z = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return _x
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return _y
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return _z
            End Get
        End Property

        Public Shared ReadOnly Property BasisX As New XYZ(1, 0, 0)
        Public Shared ReadOnly Property BasisY As New XYZ(0, 1, 0)
        Public Shared ReadOnly Property BasisZ As New XYZ(0, 0, 1)

        Public Function CrossProduct(source As XYZ) As XYZ
            Return New XYZ(_y * source._z - _z * source._y, _z * source._x - _x * source._z, _x * source._y - _y * source._x)
        End Function

        Public Function DotProduct(source As XYZ) As Double
            Return _x * source._x + _y * source._y + _z * source._z
        End Function

        Public Function DistanceTo(source As XYZ) As Double
            Return (Me - source).GetLength()
        End Function

        Public Function GetLength() As Double
            Return Math.Sqrt(DotProduct(Me))
        End Function

        Public Function IsAlmostEqualTo(source As XYZ) As Boolean
            Return DistanceTo(source) <= 0.000000001
        End Function

        Public Function IsZeroLength() As Boolean
            Return GetLength() = 0
        End Function

        Public Function Normalize() As XYZ
            Dim l As Double = GetLength()
            Return If(l = 0, New XYZ(0, 0, 0), Me / l)
        End Function

        ' Angle between the two vectors, 0 to pi.
        Public Function AngleTo(source As XYZ) As Double
            Return Math.Atan2(CrossProduct(source).GetLength(), DotProduct(source))
        End Function

        ' Angle from this vector to 'right', counter-clockwise about 'normal', 0 to 2*pi.
        Public Function AngleOnPlaneTo(right As XYZ, normal As XYZ) As Double
            Dim n As XYZ = normal.Normalize()
            Dim a As XYZ = Me - n * DotProduct(n)
            Dim b As XYZ = right - n * right.DotProduct(n)
            Dim ang As Double = Math.Atan2(n.DotProduct(a.CrossProduct(b)), a.DotProduct(b))
            Return If(ang < 0, ang + 2 * Math.PI, ang)
        End Function

        Public Shared Operator +(a As XYZ, b As XYZ) As XYZ
            Return New XYZ(a._x + b._x, a._y + b._y, a._z + b._z)
        End Operator
        Public Shared Operator -(a As XYZ, b As XYZ) As XYZ
            Return New XYZ(a._x - b._x, a._y - b._y, a._z - b._z)
        End Operator
        Public Shared Operator *(a As XYZ, value As Double) As XYZ
            Return New XYZ(a._x * value, a._y * value, a._z * value)
        End Operator
        Public Shared Operator /(a As XYZ, value As Double) As XYZ
            Return New XYZ(a._x / value, a._y / value, a._z / value)
        End Operator

        ' Rotation of this point about the axis through 'origin' along 'axis' (Rodrigues' formula).
        Friend Function RotatedAbout(origin As XYZ, axis As XYZ, angle As Double) As XYZ
            Dim k As XYZ = axis.Normalize()
            Dim v As XYZ = Me - origin
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle)
            Return origin + v * c + k.CrossProduct(v) * s + k * (k.DotProduct(v) * (1 - c))
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0:0.######}, {1:0.######}, {2:0.######})", _x, _y, _z)
        End Function
    End Class

    Public Class ElementId
        Private ReadOnly _value As Integer

        Public Sub New(id As Integer)
            _value = id
        End Sub

        Public ReadOnly Property IntegerValue As Integer
            Get
                Return _value
            End Get
        End Property

        Public Shared Operator =(a As ElementId, b As ElementId) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a._value = b._value
        End Operator
        Public Shared Operator <>(a As ElementId, b As ElementId) As Boolean
            Return Not (a = b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o As ElementId = TryCast(obj, ElementId)
            Return o IsNot Nothing AndAlso o._value = _value
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _value
        End Function

        Public Overrides Function ToString() As String
            Return _value.ToString()
        End Function
    End Class

    Public Class ForgeTypeId
        Friend ReadOnly TypeIdText As String

        ''' <summary>
        ''' The constructor is Friend and the type id text is a Friend field, so add-in code cannot
        ''' build a ForgeTypeId from a string or read its text, unlike Revit, whose ForgeTypeId has
        ''' a public constructor taking a type id string and a public TypeId property.
        ''' </summary>
        Friend Sub New(typeId As String)
            TypeIdText = If(typeId, "")
        End Sub

        Public Shared Operator =(a As ForgeTypeId, b As ForgeTypeId) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.TypeIdText = b.TypeIdText
        End Operator
        Public Shared Operator <>(a As ForgeTypeId, b As ForgeTypeId) As Boolean
            Return Not (a = b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o As ForgeTypeId = TryCast(obj, ForgeTypeId)
            Return o IsNot Nothing AndAlso o.TypeIdText = TypeIdText
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return TypeIdText.GetHashCode()
        End Function
    End Class

    Public Class SpecTypeId
        Public Shared ReadOnly Property Length As New ForgeTypeId("autodesk.spec.aec:length-2.0.0")
        Public Shared ReadOnly Property Number As New ForgeTypeId("autodesk.spec:spec.double-2.0.0")

        Public Class [Boolean]
            Public Shared ReadOnly Property YesNo As New ForgeTypeId("autodesk.spec:spec.bool-1.0.0")
        End Class

        Public Class Int
            Public Shared ReadOnly Property [Integer] As New ForgeTypeId("autodesk.spec:spec.int64-2.0.0")
        End Class

        Public Class [String]
            Public Shared ReadOnly Property Text As New ForgeTypeId("autodesk.spec:spec.string-2.0.0")
        End Class

        ' Storage that values of a spec take; no spec (empty id) means an element id.
        Friend Shared Function StorageOf(spec As ForgeTypeId) As StorageType
            If spec = [String].Text Then Return StorageType.String
            If spec = Int.Integer OrElse spec = [Boolean].YesNo Then Return StorageType.Integer
            If spec Is Nothing OrElse spec.TypeIdText = "" Then Return StorageType.ElementId
            Return StorageType.Double
        End Function

        ' Names used by shared parameter files and family files.
        Friend Shared Function FromName(name As String) As ForgeTypeId
            Select Case UCase(Trim(name))
                Case "LENGTH" : Return Length
                Case "NUMBER" : Return Number
                Case "INTEGER" : Return Int.Integer
                Case "YESNO" : Return [Boolean].YesNo
                Case "TEXT" : Return [String].Text
            End Select
            Return Nothing
        End Function

        Friend Shared Function SpecName(spec As ForgeTypeId) As String
            For Each n In {"LENGTH", "NUMBER", "INTEGER", "YESNO", "TEXT"}
                If FromName(n) = spec Then Return n
            Next
            Return "TEXT"
        End Function
    End Class

    Public Class Color
        ''' <summary>
        ''' Red, green and blue are Friend fields here, with no public Red, Green and Blue
        ''' properties as Revit's Color has, so the add-in can set a colour but not read it back.
        ''' </summary>
        Friend ReadOnly R, G, B As Byte

        Public Sub New(red As Byte, green As Byte, blue As Byte)
            R = red : G = green : B = blue
        End Sub

        Friend Function ToRgb() As Integer
            Return (CInt(R) << 16) Or (CInt(G) << 8) Or B
        End Function
    End Class

    Public Class Outline
        ''' <summary>
        ''' The corners are Friend fields here, so the add-in cannot read them, unlike Revit's
        ''' Outline, which has public MinimumPoint and MaximumPoint properties.
        ''' </summary>
        Friend ReadOnly MinimumPoint, MaximumPoint As XYZ

        Public Sub New(minimumPoint As XYZ, maximumPoint As XYZ)
            Me.MinimumPoint = minimumPoint
            Me.MaximumPoint = maximumPoint
        End Sub
    End Class

    Public Class Options
        Public Property ComputeReferences As Boolean
    End Class

End Namespace
