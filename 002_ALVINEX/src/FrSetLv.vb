' Loads a structured text data file named in the application's saved settings, derives per-entry
' names and green, blue and spot level texts into GlobalClass's shared arrays, and lets the user
' edit the levels in a five-column grid. On load, ReadSS2DataForm collects the settings and calls
' CheckSS2DataForm. That method has CsvDataFileChkLib parse the file into the SS2 structure, then
' either rebuilds the shared arrays or keeps those from an earlier load. Load, SetDefault and
' MoveData all map grid row r to array index RowCount - r, so index 0 is never shown. On closing,
' SetDefault compares the grid with the arrays, and only a confirmed save lets MoveData write the
' grid back.
Imports App.Resources

Public Class FrSetLv
    ''' <summary>
    ''' Parsed contents of the data file: CsvDataFileChkLib resets and fills it, and
    ''' CheckSS2DataForm reads counts, names and level adjustments from it. Being an instance field,
    ''' it starts empty for each new form.
    ''' </summary>
    Private SS2 As SS2DATATYPE
    ''' <summary>
    ''' Set True by Button2 and False by Button1 just before closing; when True, the save prompt is
    ''' prefixed with CloseCancelNotice. A Cancel answer clears it, so a later close by other means
    ''' shows the plain prompt.
    ''' </summary>
    Private CsvEndFlg As Boolean = False
    ''' <summary>
    ''' Recomputed by SetDefault at every close attempt, so it reflects the grid only as it stands
    ''' at that moment.
    ''' </summary>
    Private SetFlg As Boolean = False   '更新されたかされないかのフラグ
    Private SS2Flg As Boolean = False
    Private pDefaultobj2 As String = ""
    Private EditBox As DataGridViewTextBoxEditingControl
    Private ERow As Integer
    Private ECol As Integer
#Region "ｲﾍﾞﾝﾄ"
    ''' <summary>
    ''' Runs on every close path, including both buttons. SetDefault must run first because the
    ''' prompt appears only when it finds the grid differs from the GlobalClass arrays; with no
    ''' difference the form closes without asking and nothing is written.
    ''' </summary>
    Private Sub FrSetLv_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim ans As String

        Call SetDefault()
        If SetFlg Then
            If CsvEndFlg = True Then
                ans = EncodedStringTable.CloseCancelNotice()
            Else
                ans = ""
            End If

            ' Cancel keeps the form open. Yes copies the grid into the shared arrays and stores
            ' CSVFileReSet as False, which on the next load lets CheckSS2DataForm keep these
            ' edited arrays rather than rebuild them, if its other checks pass. No closes and
            ' drops the edits.
            Select Case MsgBox(ans + EncodedStringTable.SaveConfirmMessage(), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Commons.YearFolderName)
                Case MsgBoxResult.Cancel
                    CsvEndFlg = False
                    e.Cancel = True
                Case MsgBoxResult.Yes
                    Call MoveData()
                    GlobalClass.CSVFileReSet = False
                    SaveSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.CsvFileResetKey(), CStr(GlobalClass.CSVFileReSet))
                Case MsgBoxResult.No
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fills the grid from the GlobalClass arrays once ReadSS2DataForm has rebuilt or kept them. If
    ''' the file cannot be read or checked, the arrays shrink to one element, ZoneTicks becomes 0
    ''' and the grid's rows are left as they were.
    ''' </summary>
    Private Sub FrSetLv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DataGridView1.RowHeadersVisible = False
        DataGridView1.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If ReadSS2DataForm() = False Then
            GlobalClass.ZoneTicks = 0
            GlobalClass.ZoneCode = 1
            ReDim GlobalClass.SourceNames(0)
            ReDim GlobalClass.GreenLevels(0)
            ReDim GlobalClass.BlueLevels(0)
            ReDim GlobalClass.SpotLevels(0)
        Else
            ' RowCount equals ZoneTicks, which CheckSS2DataForm also uses as the arrays' upper
            ' bound, giving one row per index 1 to ZoneTicks.
            DataGridView1.RowCount = GlobalClass.ZoneTicks
            ' Rows are filled in descending index order: j starts one past UBound(SourceNames),
            ' the i = 0 pass only steps it down, and each later pass writes row i - 1 from index
            ' j. With ZoneTicks = 3, rows 0, 1 and 2 show indices 3, 2 and 1.
            Dim j As Integer = UBound(GlobalClass.SourceNames) + 1
            Dim i As Integer
            For i = 0 To DataGridView1.RowCount
                If i = 0 Then
                    j -= 1
                    Continue For
                End If
                DataGridView1(0, i - 1).Value = EncodedStringTable.GridNamePrefix() + CStr(j)
                ' An entry with an empty name falls back to the same generated label as column 0.
                If GlobalClass.SourceNames(j) = "" Then
                    DataGridView1(1, i - 1).Value = EncodedStringTable.GridNamePrefix() + CStr(j)
                Else
                    DataGridView1(1, i - 1).Value = GlobalClass.SourceNames(j)
                End If
                ' An entry holding UpDownMark, set when the file has a level adjustment for that
                ' index, is shown as the mark itself and changes the grid's background color, not
                ' the cell's.
                If GlobalClass.GreenLevels(j) = EncodedStringTable.UpDownMark() Then
                    DataGridView1(2, i - 1).Value = EncodedStringTable.UpDownMark()
                    DataGridView1.BackgroundColor = Color.Blue
                Else
                    Dim ss As String = ""
                    ' Other values go through Val, so non-numeric text shows as 0 and trailing
                    ' zeros drop ("1.50" shows as 1.5). The Decode3824_2 prefix is added only when
                    ' the value is positive, so zero and negatives get none.
                    If Math.Sign(Val(GlobalClass.GreenLevels(j))) = 1 Then
                        ss = EncodedStringTable.Decode3824_2()
                    End If
                    DataGridView1(2, i - 1).Value = ss + MyboxLib.NoSpc(CStr(Val(GlobalClass.GreenLevels(j))))
                End If
                ' Columns 3 and 4 follow the same Val-and-prefix formatting as column 2, without
                ' the mark case.
                Dim s As String = ""
                If Math.Sign(Val(GlobalClass.BlueLevels(j))) = 1 Then
                    s = EncodedStringTable.Decode3824_2()   '符号
                End If
                DataGridView1(3, i - 1).Value = s + MyboxLib.NoSpc(CStr(Val(GlobalClass.BlueLevels(j))))
                s = ""
                If Math.Sign(Val(GlobalClass.SpotLevels(j))) = 1 Then
                    s = EncodedStringTable.Decode3824_2()   '符号
                End If
                DataGridView1(4, i - 1).Value = s + MyboxLib.NoSpc(CStr(Val(GlobalClass.SpotLevels(j))))
                j -= 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Close raises FormClosing synchronously, so when the setting is read back here the Yes branch
    ''' may already have stored CSVFileReSet as False; the global then matches whatever the settings
    ''' now hold.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CsvEndFlg = False
        Me.Close()
        GlobalClass.CSVFileReSet = CBool(GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.CsvFileResetKey(), ""))
    End Sub
    ''' <summary>
    ''' Same as Button1 except that CsvEndFlg is True, which adds CloseCancelNotice to the save
    ''' prompt.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        CsvEndFlg = True
        Me.Close()
        GlobalClass.CSVFileReSet = CBool(GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.CsvFileResetKey(), ""))
    End Sub
    ''' <summary>
    ''' Sets SetFlg by comparing the grid's three level columns with GlobalClass's arrays, index by
    ''' index, through Load's row-to-index mapping. The comparison is on exact strings, so a value
    ''' that Load displayed in a reformatted form counts as a change even when the user did not
    ''' touch it.
    ''' </summary>
    Private Sub SetDefault()
        Dim SI1() As String
        Dim i, j As Integer
        Dim SI0() As String
        Dim SI2() As String
        Dim SI3() As String
        Dim OSI0() As String
        Dim OSI1() As String

        i = 0 : j = 0
        SetFlg = False
        ' SI3, OSI0 and OSI1 receive the grid values and are sized to the global arrays so that
        ' each index from 0 to UBound can be compared.
        ReDim SI0(UBound(GlobalClass.GreenLevels))
        ReDim SI1(UBound(GlobalClass.BlueLevels))
        ReDim SI2(UBound(GlobalClass.SpotLevels))
        ReDim SI3(UBound(GlobalClass.GreenLevels))
        ReDim OSI0(UBound(GlobalClass.BlueLevels))
        ReDim OSI1(UBound(GlobalClass.SpotLevels))

        ' Index 0 is never shown in the grid. Forcing it to "0" here and in the grid copies below
        ' makes it compare equal, and this write changes the shared arrays themselves.
        GlobalClass.GreenLevels(0) = CStr(0)
        GlobalClass.BlueLevels(0) = CStr(0)
        GlobalClass.SpotLevels(0) = CStr(0)
        ' These assignments make SI0, SI1 and SI2 refer to the global arrays rather than copies,
        ' so the ReDim calls above for them are discarded.
        SI0 = GlobalClass.GreenLevels
        SI1 = GlobalClass.BlueLevels
        SI2 = GlobalClass.SpotLevels
        '
        SI3(0) = CStr(0)
        OSI0(0) = CStr(0)
        OSI1(0) = CStr(0)
        ' Row i goes to index RowCount - i, the reverse of Load: with 3 rows, rows 0, 1 and 2 land
        ' at indices 3, 2 and 1.
        j = DataGridView1.RowCount
        For i = 0 To DataGridView1.RowCount - 1
            SI3(j) = DataGridView1(2, i).Value
            OSI0(j) = DataGridView1(3, i).Value
            OSI1(j) = DataGridView1(4, i).Value
            j -= 1
        Next
        ' The first mismatch in any column stops the scan; SetFlg stays False only if every index
        ' matches in all three columns.
        For i = 0 To UBound(SI3)
            If SI3(i) <> SI0(i) Then
                SetFlg = True
                Exit For
            End If
            If OSI0(i) <> SI1(i) Then
                SetFlg = True
                Exit For
            End If
            If OSI1(i) <> SI2(i) Then
                SetFlg = True
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Gathers the settings CheckSS2DataForm needs into SETd and returns its result. Only slots 0
    ''' and 8 to 12 are filled and slots 1 to 7 stay empty. The array's upper bound of 12 is what
    ''' sends CheckSS2DataForm into its with-settings branch.
    ''' </summary>
    Private Function ReadSS2DataForm() As Boolean
        Dim SETd(12) As String
        '
        'SS2DATA設定 & 初期設定作成
        '
        ReadSS2DataForm = True

        ' When the key is absent, CSVFileReSet defaults to True, which makes CheckSS2DataForm
        ' rebuild the arrays instead of keeping existing ones.
        GlobalClass.CSVFileReSet = CBool(GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.CsvFileResetKey(), CStr(True)))
        SETd(0) = GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.DataFileKey(), "")
        ' Slots 8 and 12 go through a Val round trip, so non-numeric settings become "0".
        SETd(8) = CStr(Val(GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.DefaultDataKey(), CStr(1))))
        SETd(9) = GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.DefaultGroundLevelKey(), EncodedStringTable.DefaultLevelText())
        SETd(10) = GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.DefaultBeamLevelKey(), EncodedStringTable.DefaultLevelText())
        SETd(11) = GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.DefaultSlabLevelKey(), EncodedStringTable.DefaultLevelText())
        SETd(12) = CStr(Val(GetSetting(Commons.YearFolderName, SystemConstants.ConvCatKey, EncodedStringTable.DefaultSetFlagKey(), CStr(0))))
        '
        'SS2データ形式チェック
        '
        If CheckSS2DataForm(SETd, GlobalClass.CSVFileReSet, True) Then
        Else
            ReadSS2DataForm = False
        End If
    End Function

    ''' <summary>
    ''' Writes only the three level columns back, using SetDefault's reverse mapping; names in
    ''' column 1 are not stored. The global arrays need an upper bound of at least RowCount, which
    ''' holds when Load set RowCount from ZoneTicks.
    ''' </summary>
    Private Sub MoveData()
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0

        k = DataGridView1.RowCount
        For i = 0 To DataGridView1.RowCount - 1
            GlobalClass.GreenLevels(k) = DataGridView1(2, i).Value
            GlobalClass.BlueLevels(k) = DataGridView1(3, i).Value
            GlobalClass.SpotLevels(k) = DataGridView1(4, i).Value
            k -= 1
        Next
    End Sub
#End Region
#Region "CSVData CHECK"
    ''' <summary>
    ''' When datchk is set, parses the data file, then either rebuilds GlobalClass's name and level
    ''' arrays from it or keeps the existing ones. Returns False only when the file is missing or
    ''' lacks nonzero X span, Y span and floor counts. The Integer SetFlg declared here shadows the
    ''' form's Boolean field and selects the mode: 0 uses file defaults, 1 uses values from
    ''' settings, 2 keeps the existing arrays.
    ''' </summary>
    Private Function CheckSS2DataForm(ByVal SS2DataFile() As String, ByVal CFlg As Boolean, Optional ByVal datchk As Boolean = False) As Boolean
        Dim FName As String
        Dim fn As String = ""
        Dim dr As String = ""
        Dim flg As Boolean
        Dim i As Long
        Dim SetFlg As Integer
        Dim FSetFlg As Boolean

        CheckSS2DataForm = True
        If datchk Then
            FName = SS2DataFile(0)
            ScadTool.SplitFullFileName(FName, dr, fn)
            ' CsvDataFileChkLib returns True when the file does not exist, so True here means
            ' failure.
            flg = CsvDataFileChkLib(FName, True, "")
            If flg Then
                MessageBox.Show(fn + EncodedStringTable.FileErrorMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                CheckSS2DataForm = False
                Exit Function
            End If
            With SS2.KihonZikou.TatemonoGaiyou
                ' The parser resets these counts to 0 before reading, so a file without those keys
                ' in its overview section fails here.
                If (.XSpanCount = 0) Or (.YSpanCount = 0) Or (.ZenKaiCount = 0) Then
                    MessageBox.Show(fn + EncodedStringTable.FileErrorMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    CheckSS2DataForm = False
                    Exit Function
                End If
            End With
        End If
        ' An upper bound of 7 or less means no stored settings; ReadSS2DataForm always passes 12,
        ' so from this form only the Else branch runs.
        If UBound(SS2DataFile) <= 7 Then
            '
            'SS2 Data無し
            '
            'Dat ファイル無し
            '
            SetFlg = 0
            ' ZoneTicks is the upper bound of zZikuMei, which the parser sizes to the floor count
            ' plus one; the four shared arrays get that same upper bound.
            GlobalClass.ZoneTicks = UBound(SS2.KihonZikou.ZikuSouKaiMei.zZikuMei)
            ReDim GlobalClass.SourceNames(GlobalClass.ZoneTicks)
            ReDim GlobalClass.GreenLevels(GlobalClass.ZoneTicks)
            ReDim GlobalClass.BlueLevels(GlobalClass.ZoneTicks)
            ReDim GlobalClass.SpotLevels(GlobalClass.ZoneTicks)
            ' ZoneCode is the first index filled: 0 when DoubleSlab matches DecodeText343,
            ' otherwise 1, which leaves index 0 empty.
            If SS2.KihonZikou.TatemonoGaiyou.DoubleSlab = EncodedStringTable.DecodeText343() Then
                GlobalClass.ZoneCode = 0
            Else
                GlobalClass.ZoneCode = 1
            End If
            For i = GlobalClass.ZoneCode To GlobalClass.ZoneTicks
                GlobalClass.SourceNames(i) = SS2.KihonZikou.ZikuSouKaiMei.zZikuMei(i)
                ' Green gets UpDownMark when either direction's level is at least 0.0001. The
                ' parser stores these values as rounded whole numbers, so a file value of 0.0004
                ' becomes 0 and keeps the default text, and negative values also count as no
                ' adjustment.
                If (SS2.KihonZikou.HariLevelTyousei.Level(i).Vx < 0.0001) And (SS2.KihonZikou.HariLevelTyousei.Level(i).Vy < 0.0001) Then
                    GlobalClass.GreenLevels(i) = EncodedStringTable.DefaultLevelText()
                Else
                    GlobalClass.GreenLevels(i) = EncodedStringTable.UpDownMark()
                End If
                GlobalClass.BlueLevels(i) = EncodedStringTable.DefaultLevelText()
                GlobalClass.SpotLevels(i) = EncodedStringTable.DefaultLevelText()
            Next
        Else
            '
            'SS2 Data有り
            '
            SetFlg = CInt(Val(SS2DataFile(8)))
            If SetFlg = 0 Then
            Else
                If Val(SS2DataFile(12)) = 1 Then
                    'SS2データ使用
                    SetFlg = 2
                End If
            End If
            If SetFlg = 2 Then
                FSetFlg = True     '応力解析用の初期設定がないなら新しく作成

                ' With CSVFileReSet True the existing arrays are never kept. Otherwise they are
                ' kept only if ZoneCode agrees with DoubleSlab, zZikuMei has ZoneTicks as its
                ' upper bound, and names 1 to ZoneTicks equal SourceNames. Any failed check jumps
                ' to EndSub0 and falls back to mode 1.
                If CFlg Then
                    FSetFlg = False
                Else
                    '
                    'SS2AとBとが違っていても使用条件が一致しない時は初期設定がないものと判断
                    '
                    If SS2.KihonZikou.TatemonoGaiyou.DoubleSlab = EncodedStringTable.DecodeText343() Then
                        If GlobalClass.ZoneCode = 0 Then
                            '初期設定データ一致
                        Else
                            FSetFlg = False
                            GoTo EndSub0
                        End If
                    Else
                        If GlobalClass.ZoneCode = 1 Then
                            '初期設定データ一致
                        Else
                            FSetFlg = False
                            GoTo EndSub0
                        End If
                    End If
                    If (UBound(SS2.KihonZikou.ZikuSouKaiMei.zZikuMei) = GlobalClass.ZoneTicks) Then
                        For i = 1 To GlobalClass.ZoneTicks
                            If GlobalClass.SourceNames(i) = SS2.KihonZikou.ZikuSouKaiMei.zZikuMei(i) Then
                            Else
                                FSetFlg = False
                                GoTo EndSub0
                            End If
                        Next
                    Else
                        FSetFlg = False
                        GoTo EndSub0
                    End If
EndSub0:

                End If
                If FSetFlg = False Then
                    SetFlg = 1
                End If
            End If
            ' Modes 0 and 1 rebuild the arrays as in the no-settings branch; any mode of 2 or more
            ' skips the rebuild and leaves the arrays from the earlier load untouched.
            If SetFlg < 2 Then
                '
                'SS2Data有り初期設定作成
                '
                GlobalClass.ZoneTicks = UBound(SS2.KihonZikou.ZikuSouKaiMei.zZikuMei)
                ReDim GlobalClass.SourceNames(GlobalClass.ZoneTicks)
                ReDim GlobalClass.GreenLevels(GlobalClass.ZoneTicks)
                ReDim GlobalClass.BlueLevels(GlobalClass.ZoneTicks)
                ReDim GlobalClass.SpotLevels(GlobalClass.ZoneTicks)
                If SS2.KihonZikou.TatemonoGaiyou.DoubleSlab = EncodedStringTable.DecodeText343() Then
                    GlobalClass.ZoneCode = 0
                Else
                    GlobalClass.ZoneCode = 1
                End If
                For i = GlobalClass.ZoneCode To GlobalClass.ZoneTicks
                    GlobalClass.SourceNames(i) = SS2.KihonZikou.ZikuSouKaiMei.zZikuMei(i)
                    Select Case SetFlg
                        Case 0
                            If (SS2.KihonZikou.HariLevelTyousei.Level(i).Vx < 0.0001) And (SS2.KihonZikou.HariLevelTyousei.Level(i).Vy < 0.0001) Then
                                GlobalClass.GreenLevels(i) = EncodedStringTable.DefaultLevelText()
                            Else
                                GlobalClass.GreenLevels(i) = EncodedStringTable.UpDownMark()
                            End If
                            GlobalClass.BlueLevels(i) = EncodedStringTable.DefaultLevelText()
                            GlobalClass.SpotLevels(i) = EncodedStringTable.DefaultLevelText()
                        ' Mode 1 takes the green, blue and spot texts from settings slots 9, 10
                        ' and 11, though a level adjustment still forces UpDownMark for green.
                        Case 1
                            If (SS2.KihonZikou.HariLevelTyousei.Level(i).Vx < 0.0001) And (SS2.KihonZikou.HariLevelTyousei.Level(i).Vy < 0.0001) Then
                                GlobalClass.GreenLevels(i) = SS2DataFile(9)
                            Else
                                GlobalClass.GreenLevels(i) = EncodedStringTable.UpDownMark()
                            End If
                            GlobalClass.BlueLevels(i) = SS2DataFile(10)
                            GlobalClass.SpotLevels(i) = SS2DataFile(11)
                    End Select
                Next
            End If

        End If
    End Function
#End Region
#Region "Lib"
    ''' <summary>
    ''' Reads file s into SS2 line by line. Returns True only when the file does not exist, and
    ''' False after a completed read. The header part runs until the first line whose first item
    ''' equals SectionMarker. After that, each marker line selects a block number, and the lines
    ''' that follow are parsed by that block's rules until the next marker or the end block.
    ''' </summary>
    Private Function CsvDataFileChkLib(ByVal s As String, Optional ByVal Gaiyou As Boolean = True, Optional ByVal flg As String = "") As Boolean
        Dim BlockNo As Long
        Dim KisoType As String = ""
        Dim dat1 As String = ""
        Dim chkdat1 As String
        Dim dat2 As String = ""
        Dim chkdat2 As String = ""
        Dim buf As String = ""
        Dim x, y As Long
        Dim icnt, kaisi, owari, jcnt As Integer
        Dim xkaisi As Integer = 0
        Dim ykaisi As Integer = 0
        Dim zkaisi As Integer = 0
        Dim ZikuMei As String = ""

        CsvDataFileChkLib = True
        ' These counts are cleared first so that CheckSS2DataForm can detect a file that never set
        ' them.
        With SS2.KihonZikou.TatemonoGaiyou
            .XSpanCount = 0
            .YSpanCount = 0
            .ZenKaiCount = 0
            .TikaKaiCount = 0
            .PHKaiCount = 0
            .SyutaiKouzou = 0
            .GLToF1FlorHeight = 0.0#
            .ParapetHeight = 0
            .KisoType = ""
            .DoubleSlab = ""
        End With
        If System.IO.File.Exists(s) Then
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(s, System.Text.Encoding.GetEncoding(EncodedStringTable.FileEncodingName()))
            ' The header loop stops with buf still on the first marker line, and the section loop
            ' handles buf before reading the next line, so that marker is not lost.
            Do While Not buf Is Nothing
                buf = sr.ReadLine()
                dat1 = UCase(ScadTool.GetOneData(buf, EncodedStringTable.ItemSeparator(), True, True, True))
                If dat1 = EncodedStringTable.SectionMarker() Then Exit Do
                dat2 = ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)
                Select Case dat2
                    Case EncodedStringTable.ProjectNameKey()
                        SS2.Header.KouziMei = buf
                    ' The short-name key fills KouziMei only when the full-name key has not
                    ' already done so.
                    Case EncodedStringTable.ProjectShortNameKey()
                        If (Len(SS2.Header.KouziMei) = 0) Then
                            SS2.Header.KouziMei = buf
                        End If
                    Case EncodedStringTable.TimeStampKey()
                        SS2.Header.TimeStamp = buf
                    Case EncodedStringTable.AuthorNameKey()
                        SS2.Header.AuthorName = buf
                End Select
            Loop
            Do While Not buf Is Nothing
                dat1 = UCase(ScadTool.GetOneData(buf, EncodedStringTable.ItemSeparator(), True, True, True))
                ' A line with an empty first item sets BlockNo 0, which no case handles, so the
                ' lines after it are ignored until the next marker.
                If dat1 = "" Then
                    BlockNo = 0
                End If
                If dat1 = EncodedStringTable.SectionMarker() Then
                    dat1 = UCase(ScadTool.GetOneData(buf, EncodedStringTable.ItemSeparator(), False, True, True))
                    chkdat1 = TrimUCase(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True))
                    ' Unknown section names give -1, so their lines are skipped.
                    Select Case chkdat1
                        Case EncodedStringTable.GaiyouSection()
                            BlockNo = 1
                        Case EncodedStringTable.SyutaiKouzouSection()
                            BlockNo = 2
                        Case EncodedStringTable.DecodeText101()
                            BlockNo = 3
                        Case EncodedStringTable.DecodeText103()
                            BlockNo = 4
                        Case EncodedStringTable.SkipSection()
                            BlockNo = 5
                        Case EncodedStringTable.ZureSection()
                            BlockNo = 6
                        Case EncodedStringTable.YoriSection()
                            BlockNo = 7
                        Case EncodedStringTable.HariLevelSection()
                            BlockNo = 8
                            ZikuMei = ""
                            ' For this section the rest of the marker line is scanned for
                            ' DirectionKey. Its value is kept in ZikuMei and decides whether block
                            ' 8 lines fill Vy or Vx; without that key, ZikuMei stays empty and the
                            ' lines go to Vx.
                            Do While Len(buf) <> 0
                                chkdat2 = ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)
                                dat2 = UCase(ScadTool.GetOneData(chkdat2, EncodedStringTable.ItemSeparator(), False, True, True))
                                If dat2 = EncodedStringTable.DirectionKey() Then
                                    ZikuMei = UCase(ScadTool.GetOneData(chkdat2, EncodedStringTable.ValueSeparator(), False, True, True))
                                    Exit Do
                                End If
                            Loop
                        Case EncodedStringTable.XyZikuMeiSection()
                            BlockNo = 9
                        Case EncodedStringTable.ZZikuMeiSection()
                            BlockNo = 10
                        Case EncodedStringTable.FZikuMeiSection()
                            BlockNo = 11
                        Case EncodedStringTable.EndSection()
                            BlockNo = 12
                        Case Else
                            BlockNo = -1
                    End Select
                Else
                    ' Block 1 has to come before the data blocks: it sizes the arrays they index,
                    ' and a later occurrence would ReDim and clear them.
                    Select Case BlockNo
                        Case 1
                            dat1 = TrimUCase(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True))
                            Select Case dat1
                                Case EncodedStringTable.XSpanKey()                  ' Ｘ Span 数
                                    ' A span count y gives SpanX an upper bound of y and the frame
                                    ' and name arrays an upper bound of y + 1.
                                    y = CLng(Val(buf))
                                    SS2.KihonZikou.TatemonoGaiyou.XSpanCount = CInt(y)
                                    ReDim SS2.KihonZikou.TatemonoGaiyou.SpanX(y)
                                    ReDim SS2.KihonZikou.BuzainoYori.xFrame(y + 1)
                                    ReDim SS2.KihonZikou.KouzousintonoZure.xFrame(y + 1)
                                    ReDim SS2.KihonZikou.ZikuSouKaiMei.xZikuMei(y + 1)
                                    xkaisi = CInt(y + 1)
                                Case EncodedStringTable.YSpanKey()                  ' Ｙ Span 数
                                    y = CLng(Val(buf))
                                    SS2.KihonZikou.TatemonoGaiyou.YSpanCount = CInt(y)
                                    ReDim SS2.KihonZikou.TatemonoGaiyou.SpanY(y)
                                    ReDim SS2.KihonZikou.BuzainoYori.yFrame(y + 1)
                                    ReDim SS2.KihonZikou.KouzousintonoZure.yFrame(y + 1)
                                    ReDim SS2.KihonZikou.ZikuSouKaiMei.yZikuMei(y + 1)
                                    ykaisi = CInt(y + 1)
                                Case EncodedStringTable.FloorCountKey()
                                    ' A floor count y sizes the per-floor arrays to y + 1, so
                                    ' Level and zZikuMei span indices 0 to y + 1, and that bound
                                    ' later becomes ZoneTicks. Example: 5 floors give ZoneTicks 6.
                                    y = CLng(Val(buf))
                                    SS2.KihonZikou.TatemonoGaiyou.ZenKaiCount = CInt(y)
                                    zkaisi = CInt(y + 1)
                                    ReDim SS2.KihonZikou.KakusouSyutaiKouzou.SouSyutaiKouzou(zkaisi)
                                    ReDim SS2.KihonZikou.TatemonoGaiyou.SpanZ(y)
                                    ReDim SS2.KihonZikou.HariLevelTyousei.Level(zkaisi)
                                    ReDim SS2.KihonZikou.ZikuSouKaiMei.zZikuMei(zkaisi)
                                    ReDim SS2.KihonZikou.ZikuSouKaiMei.fZikuMei(y)
                                    ReDim SS2.KihonZikou.KakuSouSlabAtu.ATU(zkaisi)
                                Case EncodedStringTable.BasementCountKey()
                                    SS2.KihonZikou.TatemonoGaiyou.TikaKaiCount = Val(buf)
                                Case EncodedStringTable.PenthouseCountKey()
                                    SS2.KihonZikou.TatemonoGaiyou.PHKaiCount = Val(buf)
                                Case EncodedStringTable.StructureTypeKey()
                                    SS2.KihonZikou.TatemonoGaiyou.SyutaiKouzou = Val(buf)
                                Case EncodedStringTable.GroundHeightKey()
                                    SS2.KihonZikou.TatemonoGaiyou.GLToF1FlorHeight = Val(buf)
                                Case EncodedStringTable.ParapetHeightKey()
                                    SS2.KihonZikou.TatemonoGaiyou.ParapetHeight = Val(buf)
                                Case EncodedStringTable.FoundationTypeKey()
                                    SS2.KihonZikou.TatemonoGaiyou.KisoType = CStr(Val(buf))
                                Case EncodedStringTable.DoubleSlabKey()
                                    ' Stored after Val, so any text becomes its numeric string,
                                    ' e.g. "1.0" becomes "1".
                                    SS2.KihonZikou.TatemonoGaiyou.DoubleSlab = CStr(Val(buf))
                            End Select
                        Case 2
                            ' This case reads another line before parsing, so the line that
                            ' selected it is discarded and the next line is stored under index y.
                            buf = sr.ReadLine()
                            y = CLng(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                            SS2.KihonZikou.KakusouSyutaiKouzou.SouSyutaiKouzou(y) = buf
                        Case 3
                            'Span 長さ配列 メートル
                            dat2 = ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)
                            ' Indices above 100 are X spans stored at index minus 100, and the
                            ' others are Y spans. Lengths are multiplied by 1000 and rounded to
                            ' whole numbers, e.g. index 103 with 6.5 stores 6500 in SpanX(3). If
                            ' owari works out to 0 or less, only kaisi is written.
                            kaisi = CInt(Val(ScadTool.GetOneData(dat2, EncodedStringTable.RangeSeparator(), False, True, True)))
                            owari = CInt(Val(dat2) - 1)
                            If owari <= 0 Then
                                owari = kaisi
                            End If
                            x = CLng(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000)
                            For icnt = kaisi To owari
                                If icnt > 100 Then
                                    SS2.KihonZikou.TatemonoGaiyou.SpanX(icnt - 100) = x
                                Else
                                    SS2.KihonZikou.TatemonoGaiyou.SpanY(icnt) = x
                                End If
                            Next
                        Case 4
                            ' Floor span lengths use the same times-1000 rounding and are indexed
                            ' directly by the first field.
                            icnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                            x = CLng(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000)
                            SS2.KihonZikou.TatemonoGaiyou.SpanZ(icnt) = x
                        Case 5
                        Case 6
                            ' Re-dimensioning from the span counts clears any earlier offsets.
                            ' This case then reads the following lines itself, up to the two upper
                            ' bounds combined, and stops early on an empty line; the line that
                            ' selected this case is not parsed. BlockNo -1 then ignores the rest
                            ' until the next marker.
                            SS2.KihonZikou.KouzousintonoZure.DorAFlag = True
                            With SS2.KihonZikou.KouzousintonoZure
                                ReDim .xFrame(SS2.KihonZikou.TatemonoGaiyou.XSpanCount + 1)
                                ReDim .yFrame(SS2.KihonZikou.TatemonoGaiyou.YSpanCount + 1)
                                For icnt = 1 To UBound(.xFrame) + UBound(.yFrame)
                                    If buf = "" Then Exit For
                                    buf = sr.ReadLine()
                                    icnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                                    x = CLng(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000)    'メートル > ミリメートル
                                    If icnt > 100 Then
                                        .xFrame(icnt - 100) = x
                                    Else
                                        .yFrame(icnt) = x
                                    End If
                                Next
                            End With
                            BlockNo = -1
                        Case 7
                            'Buzai-no-yori
                            With SS2.KihonZikou.BuzainoYori
                                ' The first two fields are the frame index (above 100 for X,
                                ' offset by 100) and Osae. The next three are the Hasira, Hari and
                                ' Kabe values times 1000, and each is flagged only when Osae is
                                ' positive and the value is nonzero.
                                icnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                                jcnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                                If icnt > 100 Then
                                    With .xFrame(icnt - 100)
                                        .Osae = jcnt
                                        .Hasira.Yori = Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000
                                        If (jcnt > 0) And (.Hasira.Yori <> 0) Then .Hasira.DorAFlag = True
                                        .Hari.Yori = Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000
                                        If (jcnt > 0) And (.Hari.Yori <> 0) Then .Hari.DorAFlag = True
                                        .Kabe.Yori = Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000
                                        If (jcnt > 0) And (.Kabe.Yori <> 0) Then .Kabe.DorAFlag = True
                                    End With

                                Else
                                    With .yFrame(icnt)
                                        .Osae = jcnt
                                        .Hasira.Yori = Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000
                                        If (jcnt > 0) And (.Hasira.Yori <> 0) Then .Hasira.DorAFlag = True
                                        .Hari.Yori = Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000
                                        If (jcnt > 0) And (.Hari.Yori <> 0) Then .Hari.DorAFlag = True
                                        .Kabe.Yori = Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000
                                        If (jcnt > 0) And (.Kabe.Yori <> 0) Then .Kabe.DorAFlag = True
                                    End With
                                End If
                            End With
                        Case 8
                            '梁天端調整
                            SS2.KihonZikou.HariLevelTyousei.DorAFlag = True
                            ' Level values are scaled by 1000 and rounded; they feed the 0.0001
                            ' test in CheckSS2DataForm.
                            icnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                            x = CLng(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)) * 1000)
                            With SS2.KihonZikou.HariLevelTyousei
                                If ZikuMei = EncodedStringTable.VyMark() Then
                                    .Level(icnt).Vy = x
                                Else
                                    .Level(icnt).Vx = x
                                End If
                            End With
                        Case 9
                            ' For name lines, quote marks are stripped, full-width characters are
                            ' narrowed by StrConv, and each ValueSeparator becomes RangeSeparator;
                            ' X names use index minus 100 as above.
                            icnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                            dat2 = StripQuotes(buf, True)
                            dat2 = StrConv(dat2, vbNarrow)
                            dat2 = Replace(dat2, EncodedStringTable.ValueSeparator(), EncodedStringTable.RangeSeparator())
                            If icnt > 100 Then
                                SS2.KihonZikou.ZikuSouKaiMei.xZikuMei(icnt - 100) = dat2
                            Else
                                SS2.KihonZikou.ZikuSouKaiMei.yZikuMei(icnt) = dat2
                            End If
                        Case 10
                            icnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                            dat2 = StripQuotes(buf, True)
                            dat2 = StrConv(dat2, vbNarrow)
                            dat2 = Replace(dat2, EncodedStringTable.ValueSeparator(), EncodedStringTable.RangeSeparator())
                            ' Floor names go straight to zZikuMei(icnt), and CheckSS2DataForm
                            ' copies them into SourceNames.
                            SS2.KihonZikou.ZikuSouKaiMei.zZikuMei(icnt) = dat2
                        Case 11
                            icnt = CInt(Val(ScadTool.GetOneData(buf, EncodedStringTable.ValueSeparator(), False, True, True)))
                            dat2 = StripQuotes(buf, True)
                            dat2 = StrConv(dat2, vbNarrow)
                            dat2 = Replace(dat2, EncodedStringTable.ValueSeparator(), EncodedStringTable.RangeSeparator())
                            SS2.KihonZikou.ZikuSouKaiMei.fZikuMei(icnt) = dat2
                        ' The end section, 12, stops reading; the -1 and 0 states fall through
                        ' without action.
                        Case Is > 11
                            Exit Do
                    End Select
                End If
                buf = sr.ReadLine()
            Loop
            CsvDataFileChkLib = False
            sr.Close()
        Else
            CsvDataFileChkLib = True
        End If
    End Function

    Private Function TrimUCase(ByVal itm1 As String) As String
        TrimUCase = Trim(itm1)
        TrimUCase = UCase(TrimUCase)
    End Function

    ''' <summary>
    ''' Removes one QuoteMark at each end, optionally trims, and replaces every remaining QuoteMark
    ''' with QuoteReplacement; the loop ends only if QuoteReplacement holds no QuoteMark. The
    ''' warning shows on the first replacement only, because the Static msg keeps its value for the
    ''' life of this form instance.
    ''' </summary>
    Private Function StripQuotes(ByVal itm As String, Optional ByVal Trm As Boolean = True) As String
        'Ｘ軸通り名　抜き　先頭″;″最終″;″スペース削除処理フォーム用
        Dim itm1 As String
        Dim MsgTitle As String

        Static msg As Boolean      'メッセージ更新の確認
        If Strings.Left(itm, 1) = EncodedStringTable.QuoteMark() Or Strings.Right(itm, 1) = EncodedStringTable.QuoteMark() Then
            If Strings.Left(itm, 1) = EncodedStringTable.QuoteMark() Then
                itm = Mid(itm, 2)
            End If
            If Strings.Right(itm, 1) = EncodedStringTable.QuoteMark() Then
                itm = Strings.Left(itm, Len(itm) - 1)
            End If
        End If
        If Trm Then
            itm1 = Trim(itm)
        Else
            itm1 = itm
        End If
        If InStr(itm1, EncodedStringTable.QuoteMark()) Then
            Do While InStr(itm1, EncodedStringTable.QuoteMark())
                itm1 = Strings.Left(itm1, InStr(itm1, EncodedStringTable.QuoteMark()) - 1) + EncodedStringTable.QuoteReplacement() + Mid(itm1, InStr(itm1, EncodedStringTable.QuoteMark()) + 1)
            Loop
            If msg = False Then
                MsgTitle = EncodedStringTable.QuoteWarningTitle()
                MessageBox.Show(EncodedStringTable.QuoteWarningMessage(), MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            msg = True
        End If
        StripQuotes = itm1
    End Function

#End Region

#Region "DataGridtextboxのcheck"
    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing
    End Sub
    ''' <summary>
    ''' Normalizes whichever cell was edited to a whole number. Val reads the text and the Long
    ''' assignment rounds it, so "2.6" becomes 3 and non-numeric text becomes 0; positive results
    ''' get the Decode3824_2 prefix. Values that Load showed with decimals keep them until edited.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        Dim dat As Long = 0
        Dim s As String = ""

        dat = Val(DataGridView1(e.ColumnIndex, e.RowIndex).Value)
        s = ""
        If Math.Sign(dat) = 1 Then s = EncodedStringTable.Decode3824_2()   '符号
        DataGridView1(e.ColumnIndex, e.RowIndex).Value = s + CStr(dat)
    End Sub
#End Region

    ''' <summary>
    ''' Per-frame values parsed in block 7, indexed by frame number; the file gives X frames as
    ''' index plus 100.
    ''' </summary>
    Private Structure BUZAINOYORITYPE
        Public xFrame() As BUZAINOYORITYPESEC
        Public yFrame() As BUZAINOYORITYPESEC
    End Structure

    Private Structure BUZAINOYORITYPESEC
        Public Osae As Integer
        Public Hasira As BUZAINOYORITYPETHR
        Public Hari As BUZAINOYORITYPETHR
        Public Kabe As BUZAINOYORITYPETHR
    End Structure

    Private Structure BUZAINOYORITYPETHR
        Public DorAFlag As Boolean
        Public Yori As Double
    End Structure

    Private Structure HARILEVELTYOUSEITYPE
        Public DorAFlag As Boolean
        Public Level() As HARILEVELTYOUSEITYPESEC
    End Structure

    ''' <summary>
    ''' Level adjustment per floor index in each direction, stored as the file value times 1000 and
    ''' rounded.
    ''' </summary>
    Private Structure HARILEVELTYOUSEITYPESEC
        Public Vx As Double
        Public Vy As Double
    End Structure

    Private Structure HEADERTYPE
        Public KouziMei As String
        Public KouziMeiShort As String
        Public TimeStamp As String
        Public AuthorName As String
    End Structure

    Private Structure KAKUSOUSLABATUTYPE
        Public ATU() As Long
    End Structure

    Private Structure KAKUSOUSYUTAIKOUZOUTYPE
        Public DorAFlag As Boolean
        Public SouSyutaiKouzou() As String
    End Structure

    ''' <summary>
    ''' Groups everything the parser fills; the counts in TatemonoGaiyou decide the sizes of the
    ''' arrays in the other members.
    ''' </summary>
    Private Structure KIHONZIKOUTYPE
        Public TatemonoGaiyou As TATEMONOGAIYOUTYPE
        Public KakusouSyutaiKouzou As KAKUSOUSYUTAIKOUZOUTYPE
        Public SpanTyou As SPANTYOUTYPE
        Public KouzousintonoZure As KOUZOUSINTONOZURETYPE
        Public BuzainoYori As BUZAINOYORITYPE
        Public HariLevelTyousei As HARILEVELTYOUSEITYPE
        Public ZikuSouKaiMei As ZIKUSOUKAIMEITYPE
        Public KakuSouSlabAtu As KAKUSOUSLABATUTYPE
    End Structure

    ''' <summary>
    ''' Offsets from block 6 by frame, re-dimensioned from the span counts when that block starts.
    ''' </summary>
    Private Structure KOUZOUSINTONOZURETYPE
        Public DorAFlag As Boolean
        Public xFrame() As Long
        Public yFrame() As Long
    End Structure

    Private Structure SPANTYOUTYPE
        Public xSpanTyou() As Double
        Public ySpanTyou() As Double
        Public zSpanTyou() As Double
    End Structure

    Private Structure SS2DATATYPE
        Public Header As HEADERTYPE
        Public KihonZikou As KIHONZIKOUTYPE
    End Structure

    ''' <summary>
    ''' Counts and sizes from the overview block; the parser resets the scalar members at the start
    ''' of each read. SpanX and SpanY take the span counts as their upper bounds, and SpanZ takes
    ''' the floor count.
    ''' </summary>
    Private Structure TATEMONOGAIYOUTYPE
        Public XSpanCount As Integer
        Public YSpanCount As Integer
        Public ZenKaiCount As Integer
        Public TikaKaiCount As Integer
        Public PHKaiCount As Integer
        Public SyutaiKouzou As Integer
        Public GLToF1FlorHeight As Double
        Public ParapetHeight As Integer
        Public KisoType As String
        Public DoubleSlab As String
        Public SpanX() As Long
        Public SpanY() As Long
        Public SpanZ() As Long
    End Structure

    ''' <summary>
    ''' Axis and floor names from blocks 9 to 11; zZikuMei's upper bound, the floor count plus one,
    ''' becomes GlobalClass.ZoneTicks.
    ''' </summary>
    Private Structure ZIKUSOUKAIMEITYPE
        Public xZikuMei() As String
        Public yZikuMei() As String
        Public zZikuMei() As String
        Public fZikuMei() As String
    End Structure

End Class
