Imports ALVINEX
Namespace Global.App.Resources
Friend Class MateTable
    Friend Property Type1 As Integer = CInt(0) '0=Left Rebar  1=Right Rebar
    Friend Property Direction As Integer = CInt(0) '0=Side Deformed  1=I part 2=Top bent, 3=Bottom Bent
    Friend Property FL As Integer = 0
    Friend Property Mate As New List(Of String)
    ''' <summary>
    ''' Maps b to a slot of Mate: 9→0, 10→1, 13→2 and so on up to 41→11; any other b returns "".
    ''' Only the slot for a listed b is read, so an unlisted b needs no entries, and b=41 needs
    ''' twelve entries.
    ''' </summary>
    Friend Function GetMate(b As Integer) As String
        Dim Naiyou As String = ""
        Select Case b
            Case 9
                Naiyou = Me.Mate(0)
            Case 10
                Naiyou = Me.Mate(1)
            Case 13
                Naiyou = Me.Mate(2)
            Case 16
                Naiyou = Me.Mate(3)
            Case 19
                Naiyou = Me.Mate(4)
            Case 22
                Naiyou = Me.Mate(5)
            Case 25
                Naiyou = Me.Mate(6)
            Case 29
                Naiyou = Me.Mate(7)
            Case 32
                Naiyou = Me.Mate(8)
            Case 35
                Naiyou = Me.Mate(9)
            Case 38
                Naiyou = Me.Mate(10)
            Case 41
                Naiyou = Me.Mate(11)
            Case Else
                Return ""
        End Select
        ' A Nothing or empty entry is replaced by the table text instead of being returned as is.
        If Naiyou Is Nothing OrElse Naiyou = "" Then
            Naiyou = EncodedStringTable.Φ()
        End If
        Return Naiyou
    End Function
    ''' <summary>
    ''' CInt rounds to the nearest integer, with halves going to even. So 12.7 gives 13 and reads
    ''' Mate(2), while 12.5 gives 12 and returns "".
    ''' </summary>
    Friend Function GetMate(b As Double) As String
        Return Me.GetMate(CInt(b))
    End Function
End Class
Friend Class RebarMarkInfo
    Friend Property Mark As String = ""
    Friend Property Diameter As String = ""
    Friend Property Material As String = ""
    Friend Property Area As String = ""
    Friend Property Weight As String = ""
    Friend Function GetLabel() As String
        ' No separator is added: Mark "X" with Diameter "13" gives "X13".
        Return Mark + Diameter
    End Function
    Public Overrides Function ToString() As String
        Return String.Format(EncodedStringTable.Υ(), GetLabel(), Material)
    End Function
End Class
Friend Class ConcreteGrade
    Friend Property FL1 As Integer = CInt(0)
    Friend Property FL2 As Integer = CInt(0)
    Friend Property Kind As Integer = CInt(0)
    Friend Property ConcType As String = ""
    Friend Property FC As Integer
    Friend Function GetGradeText() As String
        Dim text As String = FC.ToString
        ' In VB a Nothing string compares equal to "", so a ConcType of Nothing also leaves only
        ' the FC number, for example "24".
        If Not (ConcType = "") Then
            text = text + String.Format(EncodedStringTable.Τ(), ConcType)
        End If
        Return text
    End Function
End Class
End Namespace
