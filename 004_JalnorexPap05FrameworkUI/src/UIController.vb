''' <summary>
''' Opens a help file for a parent control, fetching it into a local cache first when the process
''' runs as EPAPCLOUD.EXE. In that mode the URL is matched to a server file record, its local copy
''' is refreshed when missing or carrying a different timestamp, and the help viewer then opens the
''' cached path. A named mutex per file name keeps processes from downloading the same file at once.
''' A shared instance also holds the delta-sign flag and the user context for callers.
''' </summary>
Public Class UIController
    ''' <summary>
    ''' Created once when the type initializes, but the constructor is public, so other instances
    ''' can still be made.
    ''' </summary>
    Private Shared singletonUIManager As New UIController()
    Private m_ShowDeltaSign As Boolean = False    ' デフォルトはデルタ記号を表示しない
    Private m_UserContext As Data.UserContextData

    Public Sub New()
    End Sub

    Public Shared ReadOnly Property Instance() As UIController
        Get
            Return singletonUIManager
        End Get
    End Property

    Public Property ShowDeltaSign() As Boolean
        Get
            Return m_ShowDeltaSign
        End Get
        Set(ByVal Value As Boolean)
            m_ShowDeltaSign = Value
        End Set
    End Property

    Public Property UserContext() As Framework.Data.UserContextData
        Get
            Return Me.m_UserContext
        End Get
        Set(ByVal Value As Framework.Data.UserContextData)
            Me.m_UserContext = Value
        End Set
    End Property

    Public Sub ShowApp2File(ByVal parent As System.Windows.Forms.Control, ByVal url As String)

        ' The last path segment becomes the cache file name.
        Dim filename As String = System.IO.Path.GetFileName(url)

        Dim mutex As System.Threading.Mutex
        Dim needCache As Boolean = False
        Dim useCacheTime As Boolean = False


        '★EPAP Cloud対応↓

        'ブラウザの場合
        If System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0)).ToUpper() = "EPAPCLOUD.EXE" Then

            'App2のUNCパス
            Dim App2Path As String = Library.RegUtil.GetSettingString("ePAPFolder", "SystemInfo")
            App2Path = System.IO.Path.Combine(App2Path, "Application2/")

            'ヘルプファイル名取得
            Dim appFilename As String = Replace(url, App2Path, "")

            'App2(サーバ)のHelpファイル情報取得
            Dim app2File As Library.Application2Files.Application2File = _
                Library.Application2Files.Instance.GetApplication2FileByName(appFilename)
            ' With no matching server record there is no timestamp to compare against, so nothing
            ' is opened.
            If IsNothing(app2File) Then
                Throw New Library.Pap05InvalidOperationException("ファイルが見つかりませんでした。")
            End If

            'キャッシュ有無を判定

            Dim subDir As String = Replace(appFilename, System.IO.Path.GetFileName(appFilename), "")

            ' The cache mirrors the server's subdirectory under the install location.
            Dim cacheDir As String = System.IO.Path.Combine(Library.RegUtil.GetSettingString("InstallPosition", "InstallInfo"), _
                                                            "ePAPCloud\Cache\Application2\" & subDir)

            '第三階層キャッシュフォルダ
            If Not System.IO.Directory.Exists(cacheDir) Then
                System.IO.Directory.CreateDirectory(cacheDir)
            End If

            'キャッシュが無い、またはキャッシュが古い場合は、最新をDL
            If Me.IsNeedCache(cacheDir & filename, app2File) Then
                ' The mutex name depends only on the file name, so same-named files in different
                ' subdirectories also wait on each other.
                mutex = New System.Threading.Mutex(False, "Download:" + filename)
                mutex.WaitOne()
                Try
                    'Mutex中に誰かがダウンロードしている可能性
                    If Me.IsNeedCache(cacheDir & filename, app2File) Then
                        'Ver4.3 (管理者権限必要なくす)
                        If System.IO.File.Exists(cacheDir & filename) Then
                            ' The stale copy is removed before the download writes a fresh one.
                            System.IO.File.Delete(cacheDir & filename)
                        End If

                        'WebClientによるダウンロード
                        Using wc As New System.Net.WebClient()
                            wc.Credentials = New System.Net.NetworkCredential("<USER_ID>", "<PASSWORD>")
                            wc.DownloadFile(url, cacheDir & filename)
                        End Using

                        'DL後にタイムスタンプ合わせないとデータが古いままになる
                        System.IO.File.SetLastWriteTime(cacheDir & filename, app2File.TimeStamp)
                    End If
                Catch ex As Exception
                    '2013/09/09 エラーログでも捕捉できるように詰め直し
                    Throw New Library.Pap05ArgumentException("ファイルのキャッシュに失敗しました。", ex)
                Finally
                    ' Released in Finally so waiting processes continue even when the download
                    ' throws.
                    mutex.ReleaseMutex()
                    mutex.Close()
                End Try
            Else
                '必要なし（UpdateTime == GetLastWriteTime）
            End If

            'Path差し替え
            url = cacheDir & filename

        End If

        ' Outside cloud mode the URL reaches the viewer unchanged.
        System.Windows.Forms.Help.ShowHelp(parent, url)

    End Sub

    Private Function IsNeedCache(ByVal path As String, ByVal application2File As Library.Application2Files.Application2File) As Boolean
        ' Any timestamp mismatch, older or newer, counts as stale; only an exact match reuses the
        ' cache.
        If Not System.IO.File.Exists(path) OrElse _
            System.IO.File.GetLastWriteTime(path) <> application2File.TimeStamp Then
            Return True
        End If
        Return False
    End Function

End Class
