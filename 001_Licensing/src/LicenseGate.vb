''' <summary>
''' 認証の窓口：ライセンスツール(LicenseManager)とプロテクトキー(LicenseChecker)をまとめる
''' </summary>
Friend NotInheritable Class LicenseGate

    ''' <summary>ライセンスツールのローカル保存ライセンスを使うか</summary>
    Friend Shared UseLocalStore As Boolean

    ''' <summary>
    ''' 認証の初期化。ライセンスツールが無い場合はその状態(2)を返し、初期化できた場合は True(-1)
    ''' </summary>
    Friend Shared Function Authorize(ByVal appId As Long, ByVal title As String, ByVal major As Integer, ByVal minor As Integer, ByVal revision As Integer, ByVal isTrial As Boolean, ByVal folder As String, ByVal server As String, ByVal user As String, ByVal localStore As Boolean) As Integer
        ' LicenseManager.Open runs first. Any nonzero status it returns goes back to the caller
        ' unchanged, and the key session below is then never started.
        Dim toolStatus As Integer = LicenseManager.Open(appId, server, user)
        If toolStatus <> 0 Then
            Return toolStatus
        End If
        ' UseLocalStore is set only after Open succeeds. Activate reads it to choose where the
        ' licence is asked for, so Authorize must run before Activate.
        UseLocalStore = localStore
        Return CInt(LicenseChecker.InitializeSession(appId, title, major, minor, revision, isTrial, folder))
    End Function

    Friend Shared Function RegisterFeature(ByVal featureId As Long, ByVal featureName As String, ByVal kind As Integer) As Boolean
        ' kind is not used here; only the id and the name are registered.
        Return LicenseChecker.RegisterKey(featureId, featureName)
    End Function

    ''' <summary>
    ''' ライセンスの取得。ローカル保存を使う場合はライセンスツールに、それ以外はプロテクトキーに問い合わせる
    ''' </summary>
    Friend Shared Function Activate(ByVal useStored As Boolean) As Boolean
        If UseLocalStore Then
            Return LicenseManager.Acquire(useStored)
        End If
        Return LicenseChecker.CheckLicense(useStored)
    End Function

    Friend Shared Function CheckOption(ByVal featureId As Integer, ByVal showMessage As Boolean) As Boolean
        ' showMessage is passed to IsKeyRegistered unchanged.
        Return LicenseChecker.IsKeyRegistered(featureId, showMessage)
    End Function

End Class
