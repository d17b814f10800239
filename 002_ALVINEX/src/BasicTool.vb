' Groups shared helpers that the conversion code calls without an instance. Accessors return the
' current job folder and job name kept in SIRCADdata, and a job extension comes from
' EncodedStringTable. A converter rewrites text one character at a time, and a helper takes the
' right end of a string. The converter builds a new string and leaves its input as it was;
' ConvertSR passes the minutes and seconds of its elapsed-time message through it before logging.
' None of these helpers keep state of their own, so they can be called in any order.
Imports App.Resources

Public Class BasicTool
#Region "Properties"
    ''' <summary>データディレクトリ</summary>
    ''' <returns>String</returns>
    Public Shared Function DataPath() As String
        ' Reads SIRCADdata.JobDataPath on each call, so callers see whatever job folder was last
        ' stored there rather than a value captured once.
        Return SIRCADdata.JobDataPath
    End Function
    ''' <summary>拡張子による振分</summary>
    ''' <param name="Dat"></param>
    ''' <returns></returns>
    Public Shared Function JobExtension(ByVal Dat As String) As String
        ' Returns one fixed entry from EncodedStringTable; the text is decoded by the call each
        ' time rather than held in a field of this class.
        Return EncodedStringTable.DecodeAt28042Len8()
    End Function
    Public Shared Function JobName() As String
        ' Like DataPath, a live read of SIRCADdata, so a job switch made elsewhere shows up on the
        ' next call.
        Return SIRCADdata.JobName
    End Function
#End Region
    ''' <summary>
    ''' '数字に変換
    ''' 全角を半角に
    ''' </summary>
    ''' <param name="StrIn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MyStrConvNarrow(ByVal StrIn As String) As String
        ' s accumulates the converted text; ss holds the current character as a one-character
        ' string, which is what Asc and the table entries are compared against.
        Dim s As String
        Dim ss As String
        ' Starting from an empty string means an empty StrIn returns an empty result; a Nothing
        ' StrIn fails on StrIn.Length with a NullReferenceException before the loop starts.
        s = ""
        ' Walks the input by index so each character is handled once and its output is appended in
        ' the same order as the input.
        For i As Integer = 0 To StrIn.Length - 1
            ss = StrIn.Substring(i, 1)
            ' Asc gives the code of the first character of its argument, so each Case compares the
            ' current character with the first character of a decoded table entry. Labels are
            ' tried top to bottom and the first match wins, so a character inside a range is never
            ' tested against the single-character cases below it, and a repeated later label is
            ' never reached. A character that matches nothing costs one decode call for every
            ' label.
            Select Case Asc(ss)

                ' The three range cases shift a run of consecutive codes onto a base character by
                ' offset: if a range starts at code X, a character with code X + 3 becomes
                ' Chr(Asc("0") + 3), which is "3". The first bound must decode to the lower code;
                ' if it were higher than the second, the range would match nothing.
                Case Asc(EncodedStringTable.DecodeAt27958Len2()) To Asc(EncodedStringTable.DecodeAt27954Len2())
                    s += Chr(Asc(ss) - Asc(EncodedStringTable.DecodeAt27958Len2()) + Asc("0"))
                ' Same offset rule with "A" as the base, so the first code of this run becomes
                ' "A", the next "B", and so on.
                Case Asc(EncodedStringTable.DecodeAt9836Len2()) To Asc(EncodedStringTable.DecodeAt27902Len2())
                    s += Chr(Asc(ss) - Asc(EncodedStringTable.DecodeAt9836Len2()) + Asc("A"))
                ' Third run, mapped the same way onto the characters counting up from "a".
                Case Asc(EncodedStringTable.DecodeAt27872Len2()) To Asc(EncodedStringTable.DecodeAt27870Len2())
                    s += Chr(Asc(ss) - Asc(EncodedStringTable.DecodeAt27872Len2()) + Asc("a"))
                ' From here each Case matches one exact character and appends the paired table
                ' entry as a whole string instead of computing a code. The replacement therefore
                ' need not have the same length as the character it replaces, nor any numeric
                ' relation to it.
                Case Asc(EncodedStringTable.DecodeAt6090Len2())
                    s += EncodedStringTable.DecodeAt27844Len2()
                Case Asc(EncodedStringTable.DecodeAt334Len2())
                    s += EncodedStringTable.DecodeAt27750Len2()
                Case Asc(EncodedStringTable.DecodeAt16Len2())
                    s += EncodedStringTable.DecodeAt27956Len2()
                Case Asc(EncodedStringTable.DecodeAt1228Len2())
                    s += EncodedStringTable.DecodeAt6602Len2()
                Case Asc(EncodedStringTable.DecodeAt6352Len2())
                    s += EncodedStringTable.DecodeAt27508Len2()
                Case Asc(EncodedStringTable.DecodeAt27482Len2())
                    s += EncodedStringTable.DecodeAt25002Len2()
                Case Asc(EncodedStringTable.DecodeAt27480Len2())
                    s += EncodedStringTable.DecodeAt24936Len2()
                Case Asc(EncodedStringTable.DecodeAt2378Len2())
                    s += EncodedStringTable.DecodeAt6156Len2()
                Case Asc(EncodedStringTable.DecodeAt3502Len2())
                    s += EncodedStringTable.DecodeAt24778Len2()
                Case Asc(EncodedStringTable.DecodeAt7874Len2())
                    s += EncodedStringTable.DecodeAt24744Len2()
                Case Asc(EncodedStringTable.DecodeAt20606Len2())
                    s += EncodedStringTable.DecodeAt4590Len2()
                Case Asc(EncodedStringTable.DecodeAt2374Len2())
                    s += EncodedStringTable.DecodeAt24588Len2()
                Case Asc(EncodedStringTable.DecodeAt338Len2())
                    s += EncodedStringTable.DecodeAt9904Len2()
                Case Asc(EncodedStringTable.DecodeAt2166Len2())
                    s += EncodedStringTable.DecodeAt24470Len2()
                Case Asc(EncodedStringTable.DecodeAt6080Len2())
                    s += EncodedStringTable.DecodeAt14450Len2()
                Case Asc(EncodedStringTable.DecodeAt340Len2())
                    s += EncodedStringTable.DecodeAt26958Len2()
                Case Asc(EncodedStringTable.DecodeAt152Len2())
                    s += EncodedStringTable.DecodeAt26948Len2()
                Case Asc(EncodedStringTable.DecodeAt2176Len2())
                    s += EncodedStringTable.DecodeAt11940Len2()
                Case Asc(EncodedStringTable.DecodeAt244Len2())
                    s += EncodedStringTable.DecodeAt24082Len2()
                Case Asc(EncodedStringTable.DecodeAt2192Len2())
                    s += EncodedStringTable.DecodeAt6128Len2()
                Case Asc(EncodedStringTable.DecodeAt6358Len2())
                    s += EncodedStringTable.DecodeAt26652Len2()
                Case Asc(EncodedStringTable.DecodeAt7664Len2())
                    s += EncodedStringTable.DecodeAt26600Len2()
                Case Asc(EncodedStringTable.DecodeAt2750Len2())
                    s += EncodedStringTable.DecodeAt26498Len2()
                Case Asc(EncodedStringTable.DecodeAt8494Len2())
                    s += EncodedStringTable.DecodeAt26478Len2()
                Case Asc(EncodedStringTable.DecodeAt26476Len2())
                    s += EncodedStringTable.DecodeAt26452Len2()
                Case Asc(EncodedStringTable.DecodeAt5628Len2())
                    s += EncodedStringTable.DecodeAt23626Len2()
                Case Asc(EncodedStringTable.DecodeAt3500Len2())
                    s += EncodedStringTable.DecodeAt23512Len2()
                Case Asc(EncodedStringTable.DecodeAt42Len2())
                    s += EncodedStringTable.DecodeAt6152Len2()
                Case Asc(EncodedStringTable.DecodeAt26286Len2())
                    s += EncodedStringTable.DecodeAt5338Len2()
                Case Asc(EncodedStringTable.DecodeAt8680Len2())
                    s += EncodedStringTable.DecodeAt23374Len2()
                Case Asc(EncodedStringTable.DecodeAt234Len2())
                    s += EncodedStringTable.DecodeAt21342Len2()
                Case Asc(EncodedStringTable.DecodeAt64Len2())
                    s += EncodedStringTable.DecodeAt26138Len2()
                Case Asc(EncodedStringTable.DecodeAt48Len2())
                    s += EncodedStringTable.DecodeAt26082Len2()
                Case Asc(EncodedStringTable.DecodeAt6454Len2())
                    s += EncodedStringTable.DecodeAt26042Len2()
                Case Asc(EncodedStringTable.DecodeAt26024Len2())
                    s += EncodedStringTable.DecodeAt25960Len2()
                Case Asc(EncodedStringTable.DecodeAt26406Len2())
                    s += EncodedStringTable.DecodeAt25950Len2()
                Case Asc(EncodedStringTable.DecodeAt2154Len2())
                    s += EncodedStringTable.DecodeAt25848Len2()
                Case Asc(EncodedStringTable.DecodeAt7872Len2())
                    s += EncodedStringTable.DecodeAt25808Len2()
                Case Asc(EncodedStringTable.DecodeAt1230Len2())
                    s += EncodedStringTable.DecodeAt25774Len2()
                Case Asc(EncodedStringTable.DecodeAt66Len2())
                    s += EncodedStringTable.DecodeAt25750Len2()
                Case Asc(EncodedStringTable.DecodeAt250Len2())
                    s += EncodedStringTable.DecodeAt23596Len2()
                Case Asc(EncodedStringTable.DecodeAt44Len2())
                    s += EncodedStringTable.DecodeAt25680Len2()
                Case Asc(EncodedStringTable.DecodeAt20Len2())
                    s += EncodedStringTable.DecodeAt25602Len2()
                Case Asc(EncodedStringTable.DecodeAt25582Len2())
                    s += EncodedStringTable.DecodeAt25566Len2()
                Case Asc(EncodedStringTable.DecodeAt25564Len2())
                    s += EncodedStringTable.DecodeAt28772Len2()
                Case Asc(EncodedStringTable.DecodeAt18Len2())
                    s += EncodedStringTable.DecodeAt25448Len2()
                Case Asc(EncodedStringTable.DecodeAt62Len2())
                    s += EncodedStringTable.DecodeAt25410Len2()
                Case Asc(EncodedStringTable.DecodeAt25384Len2())
                    s += EncodedStringTable.DecodeAt25368Len2()
                Case Asc(EncodedStringTable.DecodeAt25366Len2())
                    s += EncodedStringTable.DecodeAt4360Len2()
                Case Asc(EncodedStringTable.DecodeAt6088Len2())
                    s += EncodedStringTable.DecodeAt25308Len2()
                Case Asc(EncodedStringTable.DecodeAt8586Len2())
                    s += EncodedStringTable.DecodeAt23190Len2()
                Case Asc(EncodedStringTable.DecodeAt25262Len2())
                    s += EncodedStringTable.DecodeAt25190Len2()
                Case Asc(EncodedStringTable.DecodeAt7666Len2())
                    s += EncodedStringTable.DecodeAt25104Len2()
                Case Asc(EncodedStringTable.DecodeAt368Len2())
                    s += EncodedStringTable.DecodeAt25102Len2()
                Case Asc(EncodedStringTable.DecodeAt150Len2())
                    s += EncodedStringTable.DecodeAt6154Len2()
                ' The remaining single-character cases follow the same pattern but take their
                ' replacements from a different set of table accessors than the cases above.
                Case Asc(EncodedStringTable.DecodeAt10914Len2())
                    s += EncodedStringTable.DecodeAt25002Len4()
                Case Asc(EncodedStringTable.DecodeAt24942Len2())
                    s += EncodedStringTable.DecodeAt24936Len4()
                Case Asc(EncodedStringTable.DecodeAt242Len2())
                    s += EncodedStringTable.DecodeAt24884Len4()
                Case Asc(EncodedStringTable.DecodeAt24820Len2())
                    s += EncodedStringTable.DecodeAt24778Len4()
                Case Asc(EncodedStringTable.DecodeAt2372Len2())
                    s += EncodedStringTable.DecodeAt24744Len4()
                Case Asc(EncodedStringTable.DecodeAt2158Len2())
                    s += EncodedStringTable.DecodeAt4590Len4()
                Case Asc(EncodedStringTable.DecodeAt30Len2())
                    s += EncodedStringTable.DecodeAt24588Len4()
                Case Asc(EncodedStringTable.DecodeAt15238Len2())
                    s += EncodedStringTable.DecodeAt9904Len4()
                Case Asc(EncodedStringTable.DecodeAt24532Len2())
                    s += EncodedStringTable.DecodeAt24470Len4()
                Case Asc(EncodedStringTable.DecodeAt24432Len2())
                    s += EncodedStringTable.DecodeAt14450Len4()
                Case Asc(EncodedStringTable.DecodeAt14Len2())
                    s += EncodedStringTable.DecodeAt28408Len4()
                Case Asc(EncodedStringTable.DecodeAt24320Len2())
                    s += EncodedStringTable.DecodeAt29128Len4()
                Case Asc(EncodedStringTable.DecodeAt24182Len2())
                    s += EncodedStringTable.DecodeAt24178Len4()
                Case Asc(EncodedStringTable.DecodeAt1256Len2())
                    s += EncodedStringTable.DecodeAt24082Len4()
                Case Asc(EncodedStringTable.DecodeAt24Len2())
                    s += EncodedStringTable.DecodeAt6128Len4()
                Case Asc(EncodedStringTable.DecodeAt362Len2())
                    s += EncodedStringTable.DecodeAt23884Len4()
                Case Asc(EncodedStringTable.DecodeAt16584Len2())
                    s += EncodedStringTable.DecodeAt23852Len4()
                Case Asc(EncodedStringTable.DecodeAt248Len2())
                    s += EncodedStringTable.DecodeAt13910Len4()
                Case Asc(EncodedStringTable.DecodeAt5032Len2())
                    s += EncodedStringTable.DecodeAt5952Len4()
                Case Asc(EncodedStringTable.DecodeAt10002Len2())
                    s += EncodedStringTable.DecodeAt28596Len4()
                Case Asc(EncodedStringTable.DecodeAt8706Len2())
                    s += EncodedStringTable.DecodeAt23626Len4()
                Case Asc(EncodedStringTable.DecodeAt148Len2())
                    s += EncodedStringTable.DecodeAt23512Len4()
                Case Asc(EncodedStringTable.DecodeAt2334Len2())
                    s += EncodedStringTable.DecodeAt23484Len4()
                Case Asc(EncodedStringTable.DecodeAt26Len2())
                    s += EncodedStringTable.DecodeAt23428Len4()
                Case Asc(EncodedStringTable.DecodeAt20608Len2())
                    s += EncodedStringTable.DecodeAt23374Len4()
                ' A character outside every range and label is copied through unchanged, so such
                ' characters keep their place in the output.
                Case Else
                    s += ss
            End Select
        Next
        Return s
    End Function
    Public Shared Function Right(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Returns the last iLength characters when the string is at least that long; for example,
        ' Right("0123", 2) gives "23", and an iLength of 0 gives an empty string. A negative
        ' iLength also passes this test and makes Substring start past the end, which raises
        ' ArgumentOutOfRangeException.
        If iLength <= stTarget.Length Then Return stTarget.Substring(stTarget.Length - iLength)
        ' A string shorter than iLength is returned whole, so Right("5", 2) is "5", not a padded
        ' value.
        Return stTarget
    End Function
End Class
