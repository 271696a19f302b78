''' <summary>
''' e-PAP のフォルダの場所。どれも区切り文字で終わります。
''' 端末のインストール先は InstallInfo\InstallPosition &amp; "ePAP\"、サーバの共有フォルダは SystemInfo\ePAPFolder です。
''' クラウドではサーバのファイルは CloudUtil.FilesUrl の下の URL です。
''' </summary>
Public Class PathInfo

    Friend Shared Function IsCloud() As Boolean
        Return IO.Path.GetFileName(Environment.GetCommandLineArgs(0)).ToUpper() = "EPAPCLOUD.EXE" OrElse CloudUtil.ForceCloud
    End Function

    ''' <summary>電子申告 (Dss) のサーバフォルダ: ePAPFolder &amp; "Dss\"</summary>
    Public Shared Function GetDssServerRootPath() As String
        Return RegUtil.GetSettingString("ePAPFolder", "SystemInfo") & "Dss\"
    End Function

    ''' <summary>
    ''' ヘルプファイルのフォルダ。isSystem なら端末にインストールされた InstallPosition &amp; "ePAP\Help\"、
    ''' そうでなければサーバの ePAPFolder &amp; "Help\"。クラウドではサーバの Help/ の URL です。
    ''' </summary>
    Public Shared Function GetHelpChmPath(ByVal isSystem As Boolean) As String
        If IsCloud() Then Return CloudUtil.FilesUrl & "Help/"
        If isSystem Then Return RegUtil.GetSettingString("InstallPosition", "InstallInfo") & "ePAP\Help\"
        Return RegUtil.GetSettingString("ePAPFolder", "SystemInfo") & "Help\"
    End Function

    ''' <summary>画面のアセンブリのフォルダ (実行中のアプリケーションのフォルダ)</summary>
    Public Shared Function GetUIAssemblyPath(ByVal isSystem As Boolean) As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' 画面サイズ調整ファイル (crf) のフォルダ: InstallPosition &amp; "ePAP\Crf\&lt;名前&gt;\"。
    ''' 名前は isFwk なら "Fwk"、そうでなければ subSystemID で、forceFwk でなければ version を後ろに付けます。
    ''' クラウドではサーバの Crf/&lt;名前&gt;/ の URL です。
    ''' </summary>
    Public Shared Function GetCrfFilePath(ByVal isFwk As Boolean, ByVal subSystemID As String, ByVal version As Integer, ByVal forceFwk As Boolean) As String
        Dim name As String = If(isFwk, "Fwk", subSystemID) & If(forceFwk, "", version.ToString())
        If IsCloud() Then Return CloudUtil.FilesUrl & "Crf/" & name & "/"
        Return RegUtil.GetSettingString("InstallPosition", "InstallInfo") & "ePAP\Crf\" & name & "\"
    End Function

End Class
