Imports System.Text

Module Launcher
#Region "Field"

    ''' <summary>
    ''' These module fields hold 1 or 2. They are written only after a successful activation.
    ''' BuildModeKey reads RegistryCheckPassed straight from here instead of taking it as a
    ''' parameter.
    ''' </summary>
    Public ProductLevel As Integer
    Public NetworkCheckPassed As Integer
    Public ClockCheckPassed As Integer
    Public Revision As Integer
    Public FileCheckPassed As Integer
    Public ProcessCheckPassed As Integer
    Public RegistryCheckPassed As Integer

#End Region

#Region "Const Field"

    'モードキーのビットフラグ
    Private Const ModeFlag1 As Integer = &H1
    ''' <summary>
    ''' These flags fill the low bits under the decoded key. BuildModeKey never ORs ModeFlag1; Main
    ''' sets bit 0 itself with "Or 1".
    ''' </summary>
    Private Const ModeFlag2 As Integer = &H2
    Private Const ModeFlag4 As Integer = &H4
    Private Const ModeFlag8 As Integer = &H8
    Private Const ModeFlag16 As Integer = &H10
    Private Const ModeFlag32 As Integer = &H20
    Private Const ModeFlag64 As Integer = &H40

#End Region

#Region "Method"

    ''' <summary>
    ''' コマンドライン引数を検証し、認証結果に応じた終了コードで終了する
    ''' </summary>
    <STAThread()> _
    Public Sub Main()

        Dim strMainPath As String '実行ファイルのフォルダパス
        Dim argInfo() As String '呼び出し元から送られるパラメータ
        Dim blnCheckVer As Boolean '引数のバージョンチェックフラグ

        ' Starts True so each TryParse result can be ANDed into it.
        blnCheckVer = True

        '実行アセンブリのフルパスを取得
        strMainPath = Reflection.Assembly.GetExecutingAssembly.Location.ToString
        '実行ファイルのフォルダパスに置き換え
        strMainPath = strMainPath.Substring(0, strMainPath.LastIndexOf(StringTable.ReadTextAt132()) + 1)


        'コマンドライン引数を読込む
        argInfo = Environment.GetCommandLineArgs()

        '引数なしにて起動した場合
        If argInfo.Length = 1 Then
            ' Index 0 of GetCommandLineArgs is the executable itself, so a length of 1 means the
            ' caller sent no parameters. This returns without calling Environment.Exit.
            Exit Sub
        End If

        'アプリケーションパラメータ(カンマ区切り)
        Dim argParam() As String = argInfo(1).Split(",")

        '値を格納するパラメータ用変数
        'アプリケーションバージョン用
        Dim Major As Integer = -1
        Dim Minor As Integer = -1
        Dim Build As Integer = -1
        Dim BuildRevision As Integer = -1

        'アプリケーションバージョンを分割
        Dim argVerInfo() As String = argParam(3).Trim.Split(".")

        'アプリケーションバージョンの妥当性を確認し変換
        blnCheckVer = blnCheckVer And Integer.TryParse(argVerInfo(0), Major) And Integer.TryParse(argVerInfo(1), Minor) And Integer.TryParse(argVerInfo(2), Build) And Integer.TryParse(argVerInfo(3), BuildRevision)
        BuildRevision = Build * 100 + BuildRevision

        'バージョンの分析
        '1つでもバージョンが異常な値だった場合
        '引数のバージョンが入っていない場合引数異常として終了
        If Not blnCheckVer OrElse Not Major > 0 Then
            ' A bad version or a major of 0 or less ends with exit code 0, the same code the other
            ' non-success paths use.
            Environment.Exit(0)
        End If

        '認証処理
        Dim authResult As Integer = LicenseGate.Authorize(22101, StringTable.ReadTextAt600(), Major, Minor, BuildRevision, False, strMainPath, "", "", True)

        If authResult = -1 Then

            'オプションの登録
            LicenseGate.RegisterFeature(2, StringTable.ReadTextAt1082(), 0)
            LicenseGate.RegisterFeature(3, StringTable.ReadTextAt790(), 0)
            LicenseGate.RegisterFeature(5, StringTable.ReadTextAt1070(), 0)
            LicenseGate.RegisterFeature(6, StringTable.ReadTextAt780(), 0)
            LicenseGate.RegisterFeature(7, StringTable.ReadTextAt1850(), 0)

            If argParam(0) = StringTable.ReadTextAt1510() Then

                Dim blnExist As Boolean

                If argParam(1) = StringTable.ReadTextAt1104() Then
                    blnExist = True
                Else
                    blnExist = False
                End If

                Dim blnActive As Boolean

                ' With a local store, activation is tried with blnExist first and retried with
                ' False when LicenseManager.LastStatus is -101.
                If LicenseGate.UseLocalStore Then
                    blnActive = LicenseGate.Activate(blnExist)
                    If LicenseManager.LastStatus = -101 Then
                        blnActive = LicenseGate.Activate(False)
                    End If
                Else
                    blnActive = LicenseGate.Activate(False)
                End If

                If blnActive Then

                    ' Every value starts at 1, and each option whose CheckOption returns False
                    ' lowers its value to 2.
                    ProductLevel = 2
                    NetworkCheckPassed = 1
                    ClockCheckPassed = 1
                    Revision = 2
                    FileCheckPassed = 1
                    ProcessCheckPassed = 1
                    RegistryCheckPassed = 1

                    If Not LicenseGate.CheckOption(2, False) Then
                        NetworkCheckPassed = 2
                    End If

                    If Not LicenseGate.CheckOption(3, False) Then
                        ClockCheckPassed = 2
                    End If

                    If Not LicenseGate.CheckOption(5, False) Then
                        FileCheckPassed = 2
                    End If

                    If Not LicenseGate.CheckOption(6, False) Then
                        ProcessCheckPassed = 2
                    End If

                    If Not LicenseGate.CheckOption(7, False) Then
                        RegistryCheckPassed = 2
                    End If

                    ' The exit code carries the decoded key in the upper 16 bits and flags below.
                    ' "Or 1" keeps it nonzero, which separates success from the exit 0 paths.
                    Environment.Exit(BuildModeKey(argParam(2).ToString, ProductLevel, NetworkCheckPassed, ClockCheckPassed, FileCheckPassed, ProcessCheckPassed) Or 1)
                ElseIf LicenseManager.LastStatus = -52 Then
                    ' After this message, control falls through to exit 0.
                    MessageBox.Show(StringTable.ReadTextAt1012(), StringTable.ReadTextAt600())
                End If

            ElseIf LicenseGate.UseLocalStore Then
                ' The activation result is ignored here. TryRefresh is skipped only when the
                ' status is -101 and field 1 matches the fixed text.
                LicenseGate.Activate(True)

                If Not (LicenseManager.LastStatus = -101 And argParam(1) = StringTable.ReadTextAt1104()) Then
                    LicenseManager.TryRefresh(False)
                End If
            End If

        ElseIf authResult = 2 AndAlso argParam(1) <> StringTable.ReadTextAt1104() Then

            ' The constructor titles the dialog with the assembly name, so this formatted title
            ' replaces it.
            Dim testform As AboutDialog = New AboutDialog
            testform.Text = String.Format(StringTable.ReadTextAt0(), StringTable.ReadTextAt600())
            testform.ShowDialog()

        End If

        ' Every path that reaches this point exits with 0.
        Environment.Exit(0)

    End Sub

    ''' <summary>
    ''' モードキーの取得
    ''' </summary>
    ''' <param name="argParam">暗号化されたモードキー</param>
    ''' <returns>モードキーとフラグを合成した値</returns>
    Private Function BuildModeKey(ByVal argParam As String, ByVal argUISyncLang As Integer, ByVal argNet4 As Integer, ByVal argSscr As Integer, ByVal argWpc As Integer, ByVal argSrYYYYMM As Integer) As Integer

        'Base64文字列をバイナリデータに変換
        Dim data() As Byte = Convert.FromBase64String(argParam)

        '暗号化キー
        Dim bytesKey As Byte() = Encoding.UTF8.GetBytes(StringTable.ReadTextAt1718())

        '暗号化ベクトル
        Dim bytesIV As Byte() = Encoding.UTF8.GetBytes(StringTable.ReadTextAt666())

        'TripleDESCryptoServiceProviderオブジェクトの作成
        Dim tdes As Security.Cryptography.TripleDESCryptoServiceProvider = New Security.Cryptography.TripleDESCryptoServiceProvider

        'MemoryStreamオブジェクト
        Dim [to] As New IO.MemoryStream

        '復号化用CryptoStream(for Write)の作成
        Dim cryptStream As New Security.Cryptography.CryptoStream([to], tdes.CreateDecryptor(bytesKey, bytesIV), Security.Cryptography.CryptoStreamMode.Write)

        '書き込み
        cryptStream.Write(data, 0, data.Length)
        ' Closing the CryptoStream flushes the final decrypted block into the MemoryStream, so the
        ' stream is read only after this close.
        cryptStream.Close()

        '復号化されたデータを取得して閉じる
        Dim resultBinary() As Byte = [to].ToArray()
        [to].Close()

        '文字列を16進数として変換
        Dim resultModeKey As Integer = Convert.ToInt32(Encoding.UTF8.GetString(resultBinary), 16)

        '上位16ビットへ左にシフト
        resultModeKey <<= 16

        ' Each flag is set only when its argument is exactly 1, so a value of 2 leaves the bit
        ' clear.
        If argUISyncLang = 1 Then
            resultModeKey = resultModeKey Or (ModeFlag2)
        End If

        If argNet4 = 1 Then
            resultModeKey = resultModeKey Or (ModeFlag4)
        End If

        If argSscr = 1 Then
            resultModeKey = resultModeKey Or (ModeFlag8)
        End If

        If argWpc = 1 Then
            resultModeKey = resultModeKey Or (ModeFlag16)
        End If

        If argSrYYYYMM = 1 Then
            resultModeKey = resultModeKey Or (ModeFlag32)
        End If

        If RegistryCheckPassed = 1 Then
            resultModeKey = resultModeKey Or (ModeFlag64)
        End If

        BuildModeKey = resultModeKey
    End Function

#End Region

End Module
