' Loads three kinds of equipment data from fixed-layout binary files into shared arrays on
' SIRCADdata, sized from its grid counts Nspx, Nspy and Nspz: FCC piping entries per grid cell,
' pipe bend lists per level, and steam generator entries with optional joint data. Each function
' gets a path from DataIO.ReadIn, opens the file in binary mode only if it exists, and reads
' records at computed 1-based byte positions. It then closes the file in Finally and calls
' DataIO.ReadOut with the same key. The grid counts must be set before any of these run, because
' record positions come from IndToriz and GhiRec for the grid arrays and from a header table in
' the bend file. Each returns True when reading ended without an exception, which includes the
' case where the named file did not exist, and False when ReadIn gave an empty name.
Option Strict Off
Option Explicit On

Imports MyboxLib
Imports SCTool
Partial Public Class SIRCADReadHAI

    '-----------------------------------------------------------------
    '   当該データのデータアクセス関数（FCC以外）
    '   　◇冷却設備配管（設備）　アクセス関数
    '   　SUB ACCESS_3(FCChai, PPhai(), SGhai())
    '   　・FCChai : FCC配管設備構造体
    '   　・PPhai() : パイプベンド構造体
    '   　◇　蒸気発生器（設備）　アクセス関数
    '   　SUB ACCESS_3S(SGhai())
    '   　・SGhai() : 蒸気発生器構造体
    '  備考）蒸発器(熱交換器)については、熱流動スタート時にすでに読み込んでいる
    '-----------------------------------------------------------------
    '-----------------------------------------------------------------
    '　◇冷却設備配管（設備）　アクセス関数
    '　SUB ACCESS_3C(FCChai, PPhai(), SGhai())
    '　・FCChai : FCC設備構造体
    '　・PPhai() : パイプベンド構造体
    '-----------------------------------------------------------------
    Public Shared Function Access3FCChai() As Boolean

        '---内部変数----------------
        Dim Success As Boolean = False
        Dim FILNAM As String = ""  'アクセスファイル名
        Dim FILNUM As Integer = 0   'ファイル番号

        Dim ID, JD, KD As Integer
        Dim IERR As Boolean = False

        ' The array is reset to a single (0,0) element first, so a missing name or missing file
        ' leaves a minimal array rather than data from an earlier call.
        ReDim SIRCADdata.FCChai(0, 0)

        FILNAM = DataIO.ReadIn(FNAME.FA_FCCHAI_DAT)
        ' An empty name from ReadIn skips opening, reading and ReadOut, and the function returns
        ' False.
        If FILNAM <> "" Then
            Try
                ' Dir returns an empty string when the file does not exist; FILNUM then stays 0,
                ' no records are read, and Success still becomes True.
                If Dir(FILNAM) <> "" Then
                    FILNUM = FreeFile()
                    FileOpen(FILNUM, FILNAM, OpenMode.Binary)
                End If

                ' FILNUM above 0 is the only sign that the file was opened, so all reading is
                ' gated on it.
                If FILNUM > 0 Then

                    ' Index 0 in both dimensions is allocated but never filled; the loops cover
                    ' cells 1..Nspx+1 by 1..Nspy+1, with ID varying fastest.
                    ReDim SIRCADdata.FCChai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1)
                    For JD = 1 To SIRCADdata.Nspy + 1
                        For ID = 1 To SIRCADdata.Nspx + 1

                            ' Records are 96 bytes and IndToriz gives a 1-based record index, so
                            ' the byte position is (index-1)*96+1: index 1 gives byte 1, index 4
                            ' gives byte 289. KD is not assigned in this method, so IndToriz
                            ' receives 0 for it.
                            Dim FRECNUM As Long = (((IndToriz(ID, JD, KD) - 1) * 96) + 1)
                            ' String fields are read at fixed lengths (32, 1, 9 and 8 characters
                            ' in this record) and passed through NoSpc; numeric reads are wrapped
                            ' in Val, which Option Strict Off allows.
                            SIRCADdata.FCChai(ID, JD).Fugo = MyboxLib.NoSpc(FileGetString(FILNUM, 32, FRECNUM, True))   ''機器符号
                            SIRCADdata.FCChai(ID, JD).Yori = MyboxLib.NoSpc(FileGetString(FILNUM, 1, FRECNUM, True))   ''流源
                            SIRCADdata.FCChai(ID, JD).YORIX = Val(FileGetSingle(FILNUM, FRECNUM))    ''要素中心座標
                            SIRCADdata.FCChai(ID, JD).YORIY = Val(FileGetSingle(FILNUM, FRECNUM))    ''要素中心座標
                            SIRCADdata.FCChai(ID, JD).Rotate = Val(FileGetSingle(FILNUM, FRECNUM))     ''配管配管回転角
                            SIRCADdata.FCChai(ID, JD).KKAI = Val(FileGetInteger(FILNUM, FRECNUM))
                            SIRCADdata.FCChai(ID, JD).KLVL = Val(FileGetSingle(FILNUM, FRECNUM))     ''設置標高
                            SIRCADdata.FCChai(ID, JD).KLVL2 = Val(FileGetSingle(FILNUM, FRECNUM))     ''格子反映高さ
                            SIRCADdata.FCChai(ID, JD).Dummy = MyboxLib.NoSpc(FileGetString(FILNUM, 9, FRECNUM, True))
                            SIRCADdata.FCChai(ID, JD).Fks_L = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路断面積
                            SIRCADdata.FCChai(ID, JD).Fks_D = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路相当直径
                            SIRCADdata.FCChai(ID, JD).Fks_R = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路奥行断面積
                            SIRCADdata.FCChai(ID, JD).Fks_U = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路幅断面積
                            SIRCADdata.FCChai(ID, JD).Fks_M = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路相当直径
                            SIRCADdata.FCChai(ID, JD).Kbr_L = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路断面積
                            SIRCADdata.FCChai(ID, JD).Kbr_D = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路相当直径
                            SIRCADdata.FCChai(ID, JD).Kbr_R = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路奥行断面積
                            SIRCADdata.FCChai(ID, JD).Kbr_U = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路幅断面積
                            SIRCADdata.FCChai(ID, JD).Kbr_M = Val(FileGetInteger(FILNUM, FRECNUM))     ''流路相当直径
                            SIRCADdata.FCChai(ID, JD).Space = MyboxLib.NoSpc(FileGetString(FILNUM, 8, FRECNUM, True))   ''

                            ' Each Kbr_ value read as 0 is replaced by MSParam.P35, so a record
                            ' with Kbr_U = 0 ends up holding P35 while a nonzero value such as 12
                            ' is kept; the Fks_ fields get no such default.
                            If (SIRCADdata.FCChai(ID, JD).Kbr_U = 0) Then
                                SIRCADdata.FCChai(ID, JD).Kbr_U = SIRCADdata.MSParam.P35
                            End If
                            If (SIRCADdata.FCChai(ID, JD).Kbr_D = 0) Then
                                SIRCADdata.FCChai(ID, JD).Kbr_D = SIRCADdata.MSParam.P35
                            End If
                            If (SIRCADdata.FCChai(ID, JD).Kbr_L = 0) Then
                                SIRCADdata.FCChai(ID, JD).Kbr_L = SIRCADdata.MSParam.P35
                            End If
                            If (SIRCADdata.FCChai(ID, JD).Kbr_R = 0) Then
                                SIRCADdata.FCChai(ID, JD).Kbr_R = SIRCADdata.MSParam.P35
                            End If
                            If (SIRCADdata.FCChai(ID, JD).Kbr_M = 0) Then
                                SIRCADdata.FCChai(ID, JD).Kbr_M = SIRCADdata.MSParam.P35
                            End If

                        Next ID
                    Next JD
                End If


                ' Reached only when no exception occurred, including the case where the file was
                ' absent and nothing was read.
                Success = True

            Catch
                ' An exception while opening or reading leaves Success False, and cells filled
                ' before the failure keep their values.
                IERR = True
            Finally
                ' Closes the number whenever one was taken from FreeFile, whether reading finished
                ' or failed.
                If FILNUM > 0 Then FileClose(FILNUM)
            End Try

            ' Called with the same key as ReadIn whenever ReadIn returned a name, after the file
            ' has been closed.
            DataIO.ReadOut(FNAME.FA_FCCHAI_DAT)

        End If

        Return (Success)

    End Function

    '-----------------------------------------------------------------
    '　◇パイプベンドデータ（設備）
    '-----------------------------------------------------------------
    Public Shared Function Access3PPhai() As Boolean
        '---内部変数----------------
        Dim Success As Boolean = False
        Dim FILNAM As String = ""  'アクセスファイル名
        Dim FILNUM As Integer = 0   'ファイル番号
        Dim IZ As Integer
        Dim IERR As Boolean = False

        Dim secHAI As ScadHAIStructure.KORECxHAITI
        ' LPS becomes the upper bound of the second dimension of PPhai; it starts at 1 and only
        ' grows, to the largest bend count in the header.
        Dim LPS As Long = 1
        ' These allocations stand if the file is missing: PPhai is (Nspz,1), and PPnum and headRec
        ' hold zeros over 0..Nspz.
        ReDim SIRCADdata.PPhai(SIRCADdata.Nspz, LPS)
        ReDim SIRCADdata.PPnum(SIRCADdata.Nspz)
        Dim headRec(SIRCADdata.Nspz) As Long '各ベンドデータのヘッダーレコードデータ格納変数
        FILNAM = DataIO.ReadIn(FNAME.FA_PPHAI_DAT)
        If FILNAM <> "" Then

            Try

                If Dir(FILNAM) <> "" Then
                    FILNUM = FreeFile()
                    FileOpen(FILNUM, FILNAM, OpenMode.Binary)
                End If

                If FILNUM > 0 Then

                    'FC01の配管本数を取得。ファイル前半の配管概要データから取得する
                    For IZ = 0 To SIRCADdata.Nspz
                        ' The header is a table of 6-byte entries, one per level IZ from 0 to
                        ' Nspz, each a bend count followed by a first-record index; level 0 starts
                        ' at byte 1 and level 2 at byte 13.
                        Dim FRECNUM As Long = ((IZ * 6L) + 1)
                        ' The count and the first-record index pass through secHAI and are copied
                        ' into PPnum and headRec for the second loop.
                        secHAI.RecNum = Val(FileGetInteger(FILNUM, FRECNUM))  '各ベンドデータの本数を格納
                        secHAI.HeadRec = Val(FileGetLong(FILNUM, FRECNUM))
                        SIRCADdata.PPnum(IZ) = secHAI.RecNum
                        headRec(IZ) = secHAI.HeadRec
                        ' Keeps the largest count seen, so that every level's bends fit in the
                        ' second dimension.
                        If (LPS < SIRCADdata.PPnum(IZ)) Then
                            LPS = SIRCADdata.PPnum(IZ)
                        End If
                    Next IZ

                    ' Re-allocated once the largest count is known, without Preserve, so the
                    ' earlier allocation is discarded; the first dimension gets a slot Nspz+1 that
                    ' no loop fills.
                    ReDim SIRCADdata.PPhai(SIRCADdata.Nspz + 1, LPS)
                    ' Bends 1..PPnum(IZ) are read for each level; a count of 0 or less reads
                    ' nothing for that level.
                    For IZ = 0 To SIRCADdata.Nspz
                        'FC01のデータを取得
                        For J As Long = 1 To SIRCADdata.PPnum(IZ)
                            ' Bend records are 96 bytes placed after byte 606, and headRec(IZ) is
                            ' used as the 1-based record index of the level's first bend, so bend
                            ' J is record headRec+J-1. With headRec = 1 and J = 1 the position is
                            ' 606 + 0 + 1 = 607; with headRec = 5 and J = 3 it is 606 + 6*96 + 1 =
                            ' 1183.
                            Dim FRECNUM As Long = 606 + (((headRec(IZ) + J) - 2) * 96 + 1)
                            SIRCADdata.PPhai(IZ, J).FUGO = MyboxLib.NoSpc(FileGetString(FILNUM, 32, FRECNUM, True)) ''配管機器符号
                            SIRCADdata.PPhai(IZ, J).STX = Val(FileGetInteger(FILNUM, FRECNUM))                            ''配管一番目節点番号
                            SIRCADdata.PPhai(IZ, J).STY = Val(FileGetInteger(FILNUM, FRECNUM))                            ''配管二番目節点番号
                            SIRCADdata.PPhai(IZ, J).YORIX = Val(FileGetSingle(FILNUM, FRECNUM))                          ''要素中心座標
                            SIRCADdata.PPhai(IZ, J).YORIY = Val(FileGetSingle(FILNUM, FRECNUM))                          ''要素中心座標
                            SIRCADdata.PPhai(IZ, J).Angle = Val(FileGetSingle(FILNUM, FRECNUM))                          ''bend 用　入射角度
                            SIRCADdata.PPhai(IZ, J).PUP = MyboxLib.NoSpc(FileGetString(FILNUM, 1, FRECNUM, True))                       ''配管向き上下判定用記号 (available only for the piping)
                            SIRCADdata.PPhai(IZ, J).PDW = MyboxLib.NoSpc(FileGetString(FILNUM, 1, FRECNUM, True))                       ''配管向き上下判定用記号 (available only for the piping)
                            SIRCADdata.PPhai(IZ, J).TKai = Val(FileGetInteger(FILNUM, FRECNUM))                          ''配管始端階層情報
                            SIRCADdata.PPhai(IZ, J).BKai = Val(FileGetInteger(FILNUM, FRECNUM))                          ''配管終端階層情報
                            ' The inlet and outlet mode flags are read with FileGetChar instead of
                            ' a fixed-length string read.
                            SIRCADdata.PPhai(IZ, J).TOFSETF = MyboxLib.NoSpc(FileGetChar(FILNUM, FRECNUM))                        ''入口寸法入力モード  yes=オリフィス　NO=スタブレングス (available only for the piping)
                            SIRCADdata.PPhai(IZ, J).TOFSETX = Val(FileGetSingle(FILNUM, FRECNUM))                        ''オリフィス直径                  （配管用）
                            SIRCADdata.PPhai(IZ, J).TOFSETY = Val(FileGetSingle(FILNUM, FRECNUM))                        ''オリフィス厚さ(width)           （オリフィス用）
                            SIRCADdata.PPhai(IZ, J).TOFSETZ = Val(FileGetSingle(FILNUM, FRECNUM))                        ''オリフィスバイパスフロー (%)    （配管用）
                            SIRCADdata.PPhai(IZ, J).BOFSETF = MyboxLib.NoSpc(FileGetChar(FILNUM, FRECNUM))                        ''出口寸法入力モード  yes=オリフィス　NO=スタブレングス (available only for the piping)
                            SIRCADdata.PPhai(IZ, J).BOFSETX = Val(FileGetSingle(FILNUM, FRECNUM))                        ''オリフィス直径                  （配管用）
                            SIRCADdata.PPhai(IZ, J).BOFSETY = Val(FileGetSingle(FILNUM, FRECNUM))                        ''オリフィス厚さ(width)           （オリフィス用）
                            SIRCADdata.PPhai(IZ, J).BOFSETZ = Val(FileGetSingle(FILNUM, FRECNUM))                        ''オリフィスバイパスフロー (%)    （配管用）
                            SIRCADdata.PPhai(IZ, J).Space = MyboxLib.NoSpc(FileGetString(FILNUM, 16, FRECNUM, True))                  ''
                        Next J
                    Next IZ
                End If

                ' With the file absent, PPnum stays all zero and PPhai keeps its (Nspz,1) shape,
                ' yet True is returned.
                Success = True

            Catch
                ' Levels and bends read before a failure stay in place, and the function returns
                ' False.
                IERR = True
            Finally
                If FILNUM > 0 Then FileClose(FILNUM)
            End Try

            DataIO.ReadOut(FNAME.FA_PPHAI_DAT)

        End If

        Return (Success)
    End Function
    '-----------------------------------------------------------------
    '　◇蒸気発生器（設備）　アクセス関数
    '　SUB ACCESS_3S(SGhai())
    '　・SGhai() : 蒸気発生器構造体
    '　備考）蒸発器(熱交換器)については、熱流動スタート時にすでに読み込んでいる
    '-----------------------------------------------------------------
    Public Shared Function Access3SGhai() As Boolean

        '---内部変数----------------
        Dim Success As Boolean = False
        Dim FILNAM1 As String = ""  'アクセスファイル名
        Dim FILNAM2 As String = ""
        Dim FILNUM1 As Integer = 0   'ファイル番号
        Dim FILNUM2 As Integer = 0
        Dim IX, JY, IZ, INO As Integer
        Dim IERR As Boolean = False

        ' Both arrays share one shape, 0..Nspx+1 by 0..Nspy+1 by 0..Nspz+1 by 0..1, where the last
        ' index INO selects one of two entry sets read in separate passes below.
        ReDim SIRCADdata.SGhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)
        ReDim SIRCADdata.SGjoi(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)

        FILNAM1 = DataIO.ReadIn(FNAME.FA_SGHAI_DAT)
        ' Both names are requested up front, but only the main name decides whether anything is
        ' read.
        FILNAM2 = DataIO.ReadIn(FNAME.FA_SGJNT_DAT)
        ' An empty main name skips all reading and returns False, even when a joint-file name was
        ' returned.
        If FILNAM1 <> "" Then
            Try
                If Dir(FILNAM1) <> "" Then
                    FILNUM1 = FreeFile()
                    FileOpen(FILNUM1, FILNAM1, OpenMode.Binary)
                End If

                ' The joint file is optional: it is opened only when its name is nonempty and the
                ' file exists; otherwise SGjoi keeps the default values from its ReDim.
                If FILNAM2 <> "" AndAlso Dir(FILNAM2) <> "" Then
                    FILNUM2 = FreeFile()
                    FileOpen(FILNUM2, FILNAM2, OpenMode.Binary)
                End If

                ' Reading depends only on the main file being open; the joint reads below are each
                ' gated separately on FILNUM2.
                If FILNUM1 > 0 Then

                    ' Levels run 1..Nspz+1, so the IZ = 0 slot of both arrays is never filled.
                    For IZ = 1 To SIRCADdata.Nspz + 1

                        ' First pass, INO = 0: JY runs from 1 and IX from 0, with IX varying
                        ' fastest.
                        INO = 0
                        For JY = 1 To SIRCADdata.Nspy + 1
                            For IX = 0 To SIRCADdata.Nspx + 1
                                ' Main records are 128 bytes at the 1-based index
                                ' GhiRec(IX,JY,IZ,INO), so GhiRec = 3 gives byte 257.
                                Dim FRECNUM As Long = (((GhiRec(IX, JY, IZ, INO)) - 1) * 128) + 1
                                With SIRCADdata.SGhai(IX, JY, IZ, INO)
                                    .FUGO = MyboxLib.NoSpc(FileGetString(FILNUM1, 32, FRECNUM, True))     ''機器符号
                                    .Osae = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))     ''オサエ
                                    .YORI = Val(FileGetSingle(FILNUM1, FRECNUM))      ''設置標高
                                    .LSUIHEI = Val(FileGetSingle(FILNUM1, FRECNUM))      ''二次側水頭※水平座標軸B-End側標高からの水頭
                                    .RSUIHEI = Val(FileGetSingle(FILNUM1, FRECNUM))      ''一次側水頭※水平座標軸A-End側標高からの水頭
                                    .Level = Val(FileGetSingle(FILNUM1, FRECNUM))      ''流量制限部読み込みレベル(自然循環考慮)
                                    .STLCR = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))     '' Ｘ軸に水平(Y) ,又は垂直(Z)か
                                    .STX = Val(FileGetInteger(FILNUM1, FRECNUM))      ''1'始点格子座標（Ｘ軸方向）'Pipe No^(レない)
                                    .STY = Val(FileGetInteger(FILNUM1, FRECNUM))      ''1'始点格子座標（Ｙ軸方向）'Pipe No^(レない)
                                    .ENLCR = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))     ''Ｘ軸に水平(Y) ,又は垂直(Z)か
                                    .ENX = Val(FileGetInteger(FILNUM1, FRECNUM))      ''2'終点格子座標（Ｘ軸方向）
                                    .ENY = Val(FileGetInteger(FILNUM1, FRECNUM))      ''2'終点格子座標（Ｙ軸方向）
                                    .DELNG = Val(FileGetSingle(FILNUM1, FRECNUM))      ''総延長（ヘリカルコイルのパイプ長）
                                    .Space = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))     ''
                                    .DESIN = Val(FileGetSingle(FILNUM1, FRECNUM))      ''流路入口管内径。開口幅(m)オリフィス開口幅
                                    .DEATU = Val(FileGetSingle(FILNUM1, FRECNUM))      ''流路厚さ(m)　オリフィス厚さ
                                    .SOFSETF = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))     ''入口寸法入力モード  yes=オリフィス　NO=スタブレングス
                                    .SOFSETX = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィス直径                  （配管用）
                                    .SOFSETY = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィス厚さ(width)           （オリフィス用）
                                    .SOFSETZ = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィスバイパスフロー (%)    （配管用）
                                    .EOFSETF = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))     ''出口寸法入力モード  yes=オリフィス　NO=スタブレングス
                                    .EOFSETX = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィス直径                  （配管用）
                                    .EOFSETY = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィス厚さ(width)           （オリフィス用）
                                    .EOFSETZ = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィスバイパスフロー (%)    （配管用）
                                    .SCUTOFF = Val(FileGetSingle(FILNUM1, FRECNUM))      ''始端流動軸節点オフセット量(熱構造体）
                                    .ECUTOFF = Val(FileGetSingle(FILNUM1, FRECNUM))      ''終端流動軸節点オフセット量(熱構造体）
                                    .SOutIn = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))     ''皿の位置 N:内側接続 W:外側接続
                                    .EOutIn = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))     ''皿の位置 N:内側接続 W:外側接続
                                    .Space = MyboxLib.NoSpc(FileGetString(FILNUM1, 28, FRECNUM, True))     ''
                                End With
                                ' The joint record uses the same GhiRec index with 12-byte
                                ' records, so GhiRec = 3 gives byte 25; the two files therefore
                                ' correspond record by record.
                                If (FILNUM2 > 0) Then
                                    Dim FRECNUM2 As Long = (((GhiRec(IX, JY, IZ, INO)) - 1) * 12) + 1
                                    With SIRCADdata.SGjoi(IX, JY, IZ, INO)
                                        .JOLF = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''左継手結合モード
                                        .JOLL = Val(FileGetSingle(FILNUM2, FRECNUM2))      ''左継手長さ
                                        .JORF = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''右継手結合モード
                                        .JORL = Val(FileGetSingle(FILNUM2, FRECNUM2))      ''右継手長さ
                                        .SIGL = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''左継手結合モード
                                        .SIGR = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''右継手結合モード
                                    End With
                                End If
                            Next IX
                        Next JY

                        ' Second pass, INO = 1: the ranges swap, with IX from 1 and JY from 0, and
                        ' JY now varies fastest. The field reads match the first pass, so a layout
                        ' change in one block must be copied to the other.
                        INO = 1
                        For IX = 1 To SIRCADdata.Nspx + 1
                            For JY = 0 To SIRCADdata.Nspy + 1
                                Dim FRECNUM As Long = (((GhiRec(IX, JY, IZ, INO)) - 1) * 128) + 1
                                With SIRCADdata.SGhai(IX, JY, IZ, INO)
                                    .FUGO = MyboxLib.NoSpc(FileGetString(FILNUM1, 32, FRECNUM, True))    ''機器符号
                                    .Osae = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))    ''オサエ
                                    .YORI = Val(FileGetSingle(FILNUM1, FRECNUM))      ''設置標高
                                    .LSUIHEI = Val(FileGetSingle(FILNUM1, FRECNUM))       ''二次側水頭※水平座標軸B-End側標高からの水頭
                                    .RSUIHEI = Val(FileGetSingle(FILNUM1, FRECNUM))       ''一次側水頭※水平座標軸A-End側標高からの水頭
                                    .Level = Val(FileGetSingle(FILNUM1, FRECNUM))       ''流量制限部読み込みレベル(自然循環考慮)
                                    .STLCR = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))      '' Ｘ軸に水平(Y) ,又は垂直(Z)か
                                    .STX = Val(FileGetInteger(FILNUM1, FRECNUM))       ''1'始点格子座標（Ｘ軸方向）'Pipe No^(レない)
                                    .STY = Val(FileGetInteger(FILNUM1, FRECNUM))       ''1'始点格子座標（Ｙ軸方向）'Pipe No^(レない)
                                    .ENLCR = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))      ''Ｘ軸に水平(Y) ,又は垂直(Z)か
                                    .ENX = Val(FileGetInteger(FILNUM1, FRECNUM))       ''2'終点格子座標（Ｘ軸方向）
                                    .ENY = Val(FileGetInteger(FILNUM1, FRECNUM))       ''2'終点格子座標（Ｙ軸方向）
                                    .DELNG = Val(FileGetSingle(FILNUM1, FRECNUM))       ''総延長（ヘリカルコイルのパイプ長）
                                    .Space = MyboxLib.NoSpc(FileGetString(FILNUM1, 1, FRECNUM, True))      ''
                                    .DESIN = Val(FileGetSingle(FILNUM1, FRECNUM))       ''流路入口管内径。開口幅(m)オリフィス開口幅
                                    .DEATU = Val(FileGetSingle(FILNUM1, FRECNUM))       ''流路厚さ(m)　オリフィス厚さ
                                    .SOFSETF = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))      ''入口寸法入力モード  yes=オリフィス　NO=スタブレングス
                                    .SOFSETX = Val(FileGetSingle(FILNUM1, FRECNUM))       ''オリフィス直径                  （配管用）
                                    .SOFSETY = Val(FileGetSingle(FILNUM1, FRECNUM))       ''オリフィス厚さ(width)           （オリフィス用）
                                    .SOFSETZ = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィスバイパスフロー (%)    （配管用）
                                    .EOFSETF = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))      ''出口寸法入力モード  yes=オリフィス　NO=スタブレングス
                                    .EOFSETX = Val(FileGetSingle(FILNUM1, FRECNUM))       ''オリフィス直径                  （配管用）
                                    .EOFSETY = Val(FileGetSingle(FILNUM1, FRECNUM))       ''オリフィス厚さ(width)           （オリフィス用）
                                    .EOFSETZ = Val(FileGetSingle(FILNUM1, FRECNUM))      ''オリフィスバイパスフロー (%)    （配管用）
                                    .SCUTOFF = Val(FileGetSingle(FILNUM1, FRECNUM))       ''始端流動軸節点オフセット量(熱構造体）
                                    .ECUTOFF = Val(FileGetSingle(FILNUM1, FRECNUM))       ''終端流動軸節点オフセット量(熱構造体）
                                    .SOutIn = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))      ''皿の位置 N:内側接続 W:外側接続
                                    .EOutIn = MyboxLib.NoSpc(FileGetChar(FILNUM1, FRECNUM))      ''皿の位置 N:内側接続 W:外側接続
                                    .Space = MyboxLib.NoSpc(FileGetString(FILNUM1, 28, FRECNUM, True))      ''
                                End With
                                If (FILNUM2 > 0) Then
                                    Dim FRECNUM2 As Long = ((GhiRec(IX, JY, IZ, INO) - 1) * 12) + 1
                                    With SIRCADdata.SGjoi(IX, JY, IZ, INO)
                                        .JOLF = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''左継手結合モード
                                        .JOLL = Val(FileGetSingle(FILNUM2, FRECNUM2))      ''左継手長さ
                                        .JORF = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''右継手結合モード
                                        .JORL = Val(FileGetSingle(FILNUM2, FRECNUM2))      ''右継手長さ
                                        .SIGL = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''左継手結合モード
                                        .SIGR = MyboxLib.NoSpc(FileGetString(FILNUM2, 1, FRECNUM2, True))     ''右継手結合モード
                                    End With
                                End If
                            Next JY
                        Next IX


                    Next IZ

                End If

                ' True even if the main file was absent, in which case both arrays hold only their
                ' ReDim defaults.
                Success = True

            Catch
                ' Entries read before a failure in either file stay in place, and the function
                ' returns False.
                IERR = True
            Finally
                ' Each file is closed on its own condition, so a joint file that was never opened
                ' does not affect closing the main one.
                If FILNUM1 > 0 Then FileClose(FILNUM1)
                If FILNUM2 > 0 Then FileClose(FILNUM2)
            End Try

            ' Both keys are passed to ReadOut here, the joint key included even when that file was
            ' not opened.
            DataIO.ReadOut(FNAME.FA_SGHAI_DAT)
            DataIO.ReadOut(FNAME.FA_SGJNT_DAT)

        End If
        Return (Success)

    End Function


End Class
