' Shows a message either as a web page or as plain text, then steers any link the user clicks away
' from the embedded browser. Load picks the view from the data holder's MessageIsHTML flag and
' falls back to plain text when the browser view cannot be shown. The Navigating handler does
' nothing until the Shown event has set isShown, so the form's own first navigation goes through.
' After that, web links open in the system browser, while help and application documents are
' handed to the help or UI controller with the in-page navigation cancelled. HTMLDispKbn decides
' whether web content may be opened at all.
Imports System.IO
Imports Jalnorex.Pap05.Framework.Library
Imports Infragistics.Win.Printing
Imports Infragistics.Win
Public Class frmFwkMsgOutput

#Region " 共通処理 "

#End Region

#Region " メンバー変数 "
    ''' <summary>
    ''' Taken from DataHolder on Load. The browser event handlers read it, so they rely on Load
    ''' having set it.
    ''' </summary>
    Private myData As MessageBoxDataHolder
    ''' <summary>
    ''' Stays False through Load's initial Navigate, so that first navigation is not intercepted.
    ''' Set to True only in the Shown handler.
    ''' </summary>
    Private isShown As Boolean = False

#End Region

#Region " システムイベント "

    ''' <summary>
    ''' システムイベントProcを設定します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmFwkMsgOutput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DesignMode Then Exit Sub
        Try
            myData = DataHolder

            If myData.MessageIsHTML Then
                txtBrowserText.Visible = True
                txtText.Visible = False
                txtBrowserText.Navigate(myData.MsgFilePath)
                ' If the browser view is unusable, the text box shows the file's contents after
                ' they pass through HtmlToText.
                If CannotShow(txtBrowserText) Then
                    txtBrowserText.Visible = False
                    txtText.Visible = True
                    txtText.Text = HtmlToText(System.IO.File.ReadAllText(myData.MsgFilePath))
                End If
            Else
                txtBrowserText.Visible = False
                txtText.Visible = True
                txtText.Text = myData.MsgText
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' フォームクロージング前の処理
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">e</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub frmFwkMsgOutput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' ブラウザコントロールでの画面遷移前に呼ばれます。
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">e</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub WebBrowser1_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles txtBrowserText.Navigating

        'PG_var<K001D-No1>
        '' ステータスバー（タイトルタグの中身のみ入る）が"http"から始まる場合は表示を禁止する

        If CType(sender, JalnorexBrowser).StatusText.ToLower.StartsWith("http") AndAlso _
            Not myData.HTMLDispKbn Then
            MsgBox("RS顧問先ユーザでは表示できません。", MsgBoxStyle.Information, "情報")
            e.Cancel = True
        Else

            ' HTMLヘルプ用チェック
            '（HTMLヘルプの場合はステータスバーに#IDSTR_XXXの文字列のみが入る）

            If isShown Then
                Dim chmFileName() As String
                Dim statusText As String
                statusText = CType(sender, JalnorexBrowser).StatusText
                If statusText.ToLower.StartsWith("file:///") And statusText.IndexOf(".chm") > 0 Then
                    chmFileName = CType(sender, JalnorexBrowser).StatusText.Split("*"c)
                End If

                ' Covers both cases where there is no '*' marker: no split happened, or the split
                ' found no '*'. The target URL is then taken from e.Url.
                If chmFileName Is Nothing OrElse chmFileName.Length = 1 Then  'ステータスバー（タイトルタグの中身のみ入る）が"#IDSTR_～"以外の場合
                    Dim str As String = e.Url.AbsoluteUri
                    ' ステータスバーに文章が入っているとき、つまり汎用のMsgBoxの時の処理
                    ' ステータスバー（タイトルタグの中身のみ入る）が"http"から始まっていたらブラウザ起動
                    If str.ToLower.StartsWith("http") Then
                        ' The navigation is cancelled even when the URL fails the http/https
                        ' check, so the embedded browser never loads it.
                        If IsWebUrl(str) Then
                            System.Diagnostics.Process.Start(str)
                        End If
                        e.Cancel = True
                    ElseIf str.IndexOf("Application2") > 0 Then
                        If System.IO.Path.GetFileName(Environment.GetCommandLineArgs()(0)).ToUpper = "EPAPCLOUD.EXE" Then
                            Dim bc As String = Path.Combine(RegUtil.GetSettingString("ePAPFolder", "SystemInfo"), "Application2/")
                            str = Replace(Replace(Replace(System.Uri.UnescapeDataString(str), "file:///", ""), "/", "\"), Replace(Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud/Cache/Application2/"), "/", "\"), bc)
                        End If
                        ' e-Plusのアプリケーション2のドキュメントはe-Plus下の特定フォルダより参照
                        UIController.Instance.ShowApp2File(Me, str)
                        e.Cancel = True
                    Else
                        If System.IO.Path.GetFileName(Environment.GetCommandLineArgs()(0)).ToUpper = "EPAPCLOUD.EXE" Then
                            Dim bc As String = PathInfo.GetHelpChmPath(False)
                            ' Same rewrite as for Application2, but the Help cache prefix is
                            ' replaced with the help chm path from PathInfo.
                            str = Replace(Replace(Replace(System.Uri.UnescapeDataString(str), "file:///", ""), "/", "\"), Replace(Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud/Cache/Help/"), "/", "\"), bc)
                        End If
                        ' e-Plusのアプリケーション3以降のヘルプはe-Plus下の特定フォルダより参照
                        HelpController.Instance.ShowHelp(Me, str, Nothing)
                        e.Cancel = True
                    End If
                Else
                    If System.IO.Path.GetFileName(Environment.GetCommandLineArgs()(0)).ToUpper = "EPAPCLOUD.EXE" Then
                        Dim bc As String = PathInfo.GetHelpChmPath(False)
                        ' Unlike the URL branches, the chm path is not unescaped before the prefix
                        ' is replaced.
                        chmFileName(0) = Replace(Replace(Replace(chmFileName(0), "file:///", ""), "/", "\"), Replace(Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud/Cache/Help/"), "/", "\"), bc)
                    End If
                    HelpController.Instance.ShowHelp(Me, chmFileName(0), chmFileName(1))
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' ブラウザコントロールで新しいウィンドウを表示する時に呼ばれます。
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">e</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub WebBrowser1_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBrowserText.NewWindow
        ' New windows are blocked only when HTMLDispKbn is False.
        If Not myData.HTMLDispKbn Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' 子ウィンドウからブラウザコントロールに向けてナビゲートする時に呼ばれます。
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">e</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub WebBrowser1_NewWindow3(ByVal sender As Object, ByVal e As WebBrowserNewWindow3EventArgs) Handles txtBrowserText.NewWindow3
        ' 新しいウィンドウが"http"から始まっていたらブラウザ起動
        If e.bstrUrl.ToLower.StartsWith("http") AndAlso Not myData.HTMLDispKbn Then
            MsgBox("RS顧問先ユーザでは表示できません。")
        Else
            If IsWebUrl(e.bstrUrl) Then
                System.Diagnostics.Process.Start(e.bstrUrl)
            End If
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' URLがhttpまたはhttpsの絶対URLかどうかを判定します。
    ''' </summary>
    Private Shared Function IsWebUrl(ByVal url As String) As Boolean
        Dim parsed As System.Uri = Nothing
        Return System.Uri.TryCreate(url, System.UriKind.Absolute, parsed) AndAlso _
            (parsed.Scheme = System.Uri.UriSchemeHttp OrElse parsed.Scheme = System.Uri.UriSchemeHttps)
    End Function

    Private Sub frmFwkMsgOutput_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        isShown = True
    End Sub

#End Region

End Class
