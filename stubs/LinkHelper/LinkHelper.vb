' Stand-in for the link helper program that the add-in starts for its menu, job picker, conversion options,
' importers and generated job files (the real one is outside code that can't be had).
' Every answer comes from the user's answer file: the path in the environment variable LINK_ANSWERS, or
' LinkAnswers.txt beside this program. One `key=value` a line:
'   menu=<action: 0 convert, 1-6 or 22 import>   job=<job folder>   options=<n1,n2,...: option lines 1..58>
'   import=<converted job folder>
' A missing answer writes nothing, which the add-in takes as a cancel. The polygon and rebar-detail files are
' not generated: the job folder holds them, and the mode only checks that the folder is there (exit 0, else 1).
Module LinkHelper

    Private Const FieldSeparator As Char = "／"c

    Function Main(ByVal args As String()) As Integer
        Dim fields As String() = String.Join(" ", args).Split(FieldSeparator)
        Dim answers As Dictionary(Of String, String) = ReadAnswers()
        Select Case fields(0)
            Case "JOB"
                Return WriteAnswer(fields(1), answers, "job")
            Case "OPT"
                Return WriteAnswer(fields(1), answers, "options")
            Case "MNU"
                Return WriteAnswer(Path.Combine(Path.GetDirectoryName(fields(1)), Path.GetFileName(fields(1)).Replace("Read.txt", "Menu.txt")), answers, "menu")
            Case "RPD", "PLY"
                Return If(Directory.Exists(fields(1)), 0, 1)
        End Select
        If fields(0).StartsWith("I") Then
            Return WriteAnswer(fields(1), answers, "import")
        End If
        Console.Error.WriteLine("unknown mode: " & fields(0))
        Return 2
    End Function

    Private Function ReadAnswers() As Dictionary(Of String, String)
        Dim file As String = Environment.GetEnvironmentVariable("LINK_ANSWERS")
        If String.IsNullOrEmpty(file) Then file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LinkAnswers.txt")
        Dim answers As New Dictionary(Of String, String)
        If IO.File.Exists(file) Then
            For Each line As String In IO.File.ReadAllLines(file)
                Dim at As Integer = line.IndexOf("="c)
                If at > 0 Then answers(line.Substring(0, at).Trim()) = line.Substring(at + 1).Trim()
            Next
        End If
        Return answers
    End Function

    ''' <summary>Writes the user's answer to the result file, the options one value a line.</summary>
    Private Function WriteAnswer(ByVal resultFile As String, ByVal answers As Dictionary(Of String, String), ByVal key As String) As Integer
        If Not answers.ContainsKey(key) Then Return 1
        Dim lines As String() = If(key = "options", answers(key).Split(","c), {answers(key)})
        IO.File.WriteAllLines(resultFile, lines)
        Return 0
    End Function

End Module
