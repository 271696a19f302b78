' Shows a message dialog in one of two modes, chosen by the constructor: paging through a
' MessageInfoCollection with Previous, Next and Close, or a MessageBox-style dialog with a button
' set, an icon, and an optional technical support button or "do not display next time" check box.
' The constructors only record state. The Load handler then reads it to lay out buttons, text and
' icon, logs any attached exception, beeps in dialog mode, and centres the form on the monitor of
' the last active form. Each button handler stores its result in myDialogResult and closes. The
' Closing handler copies that result to DialogResult and the check box state to IsCheckBox, so
' callers read both after ShowDialog returns.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Resources
Imports System.ComponentModel
Imports GrapeCity.Win.Input
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("11.0.0")> Public Class frmFwkMessageInfo

    ''' <summary>
    ''' True selects collection paging mode; Load branches on it, and only the paging path uses
    ''' myMessageIndex and myMessageInfoCollection.
    ''' </summary>
    Private isMultiMessage As Boolean      '<--フォーム表示モード
    ''' <summary>
    ''' Index of the collection entry currently shown; it starts at 0, and the Next and Previous
    ''' guards keep it within 0 to Count-1.
    ''' </summary>
    Private myMessageIndex As Integer = 0   '<--複数メッセージ表示用！
    Private myMessageInfoCollection As MessageInfoCollection    '<--複数メッセージ表示用！
    Private myMessageTitle As String        '<--ダイアログ表示用！
    Private myMessageText As String         '<--ダイアログ表示用！
    Private myMessageButtons As MessageBoxButtons   '<--ダイアログ表示用！
    Private myMessageIcon As MessageBoxIcon      '<--ダイアログ表示用！
    Private myShowSupport As Boolean        '<--ダイアログ表示用！
    ''' <summary>
    ''' Handed to DialogResult on closing. Load replaces this default with a mode-specific value, so
    ''' closing without a button click (e.g. the title bar close box) returns that value: Cancel for
    ''' OKCancel, No for YesNo, Ignore for AbortRetryIgnore.
    ''' </summary>
    Private myDialogResult As DialogResult = Windows.Forms.DialogResult.Cancel '<--ダイアログ表示用！
    Private myException As Exception
    Private m_IsCheckBox As Boolean = False
    ''' <summary>
    ''' Holds the "do not display next time" check box state, which the Closing handler copies, so
    ''' read it only after the form has closed.
    ''' </summary>
    Public Property IsCheckBox() As Boolean
        Get
            Return Me.m_IsCheckBox
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsCheckBox = Value
        End Set
    End Property

    '<--フォーム表示モード１！
    'コンストラクタ
    '   MessageInfoCollectionは呼び出し元で作成してセットして下さい！
    'Designer無く作成したコンストラクタなので特に注意！
    '   必ず変数初期化をしておいて下さいネ！　
    Public Sub New(ByVal messageInfoCollection As MessageInfoCollection)

        MyBase.New()

        'このコードエディタで生成、編集しないでください
        InitializeComponent()

        'コンストラクタの修正
        Me.isMultiMessage = True    '<--フォーム表示モード
        ' Load and the paging handlers call GetMessageInfoData and Count on this collection, so it
        ' has to be set before the form is shown.
        Me.myMessageInfoCollection = messageInfoCollection
        Me.myShowSupport = False
        Me.btnTechnicalSupport.Visible = False
    End Sub

    '<--フォーム表示モード２！
    'コンストラクタ
    Public Sub New(ByVal MessageTitle As String, ByVal MessageText As String, ByVal MessageButtons As MessageBoxButtons, ByVal MessageIcon As MessageBoxIcon, ByVal ShowSupport As Boolean)

        ' Passes no exception, so Load logs nothing and the support form receives Nothing.
        Me.New(MessageTitle, MessageText, MessageButtons, MessageIcon, ShowSupport, Nothing)

    End Sub

    Public Sub New(ByVal MessageTitle As String, ByVal MessageText As String, ByVal MessageButtons As MessageBoxButtons, ByVal MessageIcon As MessageBoxIcon, ByVal ShowSupport As Boolean, ByVal ex As Exception)
        ' With ShowCheckBox False, the support button's visibility follows ShowSupport alone.
        Me.New(MessageTitle, MessageText, MessageButtons, MessageIcon, ShowSupport, False, ex)
    End Sub


    Public Sub New(ByVal MessageTitle As String, ByVal MessageText As String, ByVal MessageButtons As MessageBoxButtons, ByVal MessageIcon As MessageBoxIcon, ByVal ShowSupport As Boolean, ByVal ShowCheckBox As Boolean, ByVal ex As Exception)

        MyBase.New()

        'このコードエディタで生成、編集しないでください
        InitializeComponent()

        'コンストラクタの修正
        Me.isMultiMessage = False   '<--フォーム表示モード
        Me.myMessageTitle = MessageTitle
        Me.myMessageText = MessageText
        Me.myMessageButtons = MessageButtons
        Me.myMessageIcon = MessageIcon
        Me.myShowSupport = ShowSupport
        ' Kept for Load, which logs it, and for the technical support form.
        myException = ex
        ' The check box takes precedence: with both flags True, the support button is hidden and
        ' only the check box is shown.
        If ShowCheckBox Then
            btnTechnicalSupport.Visible = False
            chkNextNotDisplay.Visible = True
        ElseIf ShowSupport Then
            btnTechnicalSupport.Visible = True
        Else
            btnTechnicalSupport.Visible = False
        End If
    End Sub

#Region "イベントハンドル"

    '
    '   イベントハンドル：frmFwkMessageInfoLoad
    '
    Private Sub frmFwkMessageInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Logging happens on every Load, before any layout, in either mode.
        If Not Me.myException Is Nothing Then
            ExceptionOut(myException)
        End If
        '<--フォーム表示モード
        If Me.isMultiMessage Then

            '<--複数メッセージ表示の場合
            'インデックスは０指定！
            Dim _messageInfoData As MessageInfoData = myMessageInfoCollection.GetMessageInfoData(Me.myMessageIndex)

            '閉じるボタン表示
            Me.btnClose.Visible = True
            '前へボタン表示
            Me.btnPrevious.Visible = True
            '次へボタン表示
            Me.btnNext.Visible = True

            ' Next is enabled here only when a second entry exists to move to.
            If 1 < Me.myMessageInfoCollection.Count Then
                Me.btnNext.Enabled = True
            End If

            ' MessageLevel is used directly as the ImageList index, so a level outside the list's
            ' image count makes the Images indexer throw.
            Me.Text = _messageInfoData.MessageTitle
            Me.txtMessageShow.Text = _messageInfoData.MessageContents
            '<--アイコンインデックスをイメージリストと紐付く様に直してある
            Me.picIconShow.Image = Me.ImageList1.Images(_messageInfoData.MessageLevel)

            ' The paging mode default result is OK, matching the Close button.
            Me.myDialogResult = DialogResult.OK

            ' The check box is used only in dialog mode.
            Me.chkNextNotDisplay.Visible = False

        Else

            '<--ダイアログ表示の場合
            '
            '   ボタン制御

            Dim _buttonsType As MessageBoxButtons = Me.myMessageButtons

            ' Each case shows only its own buttons and sets the result used if the form is closed
            ' without pressing one of them.
            Select Case _buttonsType
                Case MessageBoxButtons.AbortRetryIgnore
                    Me.btnAbort.Visible = True
                    Me.btnRetry.Visible = True
                    Me.btnIgnore.Visible = True
                    Me.myDialogResult = DialogResult.Ignore
                Case MessageBoxButtons.OK
                    Me.btnOK.Visible = True
                    Me.myDialogResult = DialogResult.OK
                Case MessageBoxButtons.OKCancel
                    Me.btnOK.Visible = True
                    Me.btnCancel.Visible = True
                    Me.myDialogResult = DialogResult.Cancel
                Case MessageBoxButtons.RetryCancel
                    Me.btnRetry.Visible = True
                    Me.btnCancel.Visible = True
                    Me.myDialogResult = DialogResult.Cancel
                Case MessageBoxButtons.YesNo
                    Me.btnYes.Visible = True
                    Me.btnNo.Visible = True
                    Me.myDialogResult = DialogResult.No
                Case MessageBoxButtons.YesNoCancel
                    Me.btnYes.Visible = True
                    Me.btnNo.Visible = True
                    Me.btnCancel.Visible = True
                    Me.myDialogResult = DialogResult.Cancel
            End Select

            Me.Text = Me.myMessageTitle
            Me.txtMessageShow.Text = Me.myMessageText

            '
            '   アイコン制御
            '

            Dim _iconIndex As Integer

            ' Error and Stop share Hand's value, Warning shares Exclamation's and Information
            ' shares Asterisk's, so they land on the same slots. None matches no case and leaves
            ' _iconIndex at 0, the same image as Hand.
            Select Case Me.myMessageIcon
                Case MessageBoxIcon.Asterisk
                    _iconIndex = 3
                Case MessageBoxIcon.Hand
                    _iconIndex = 0
                Case MessageBoxIcon.Exclamation
                    _iconIndex = 1
                Case MessageBoxIcon.Question
                    _iconIndex = 2
            End Select

            Me.picIconShow.Image = Me.ImageList1.Images(_iconIndex)

            'エラー音
            UIUtil.JalnorexBeep()

        End If

        'Lastのアクティブから表示
        If FormController.LastActivateForm IsNot Nothing AndAlso FormController.LastActivateForm.IsDisposed = False Then

            ' Centres the form in the working area of the monitor nearest the last active form.
            ' StartPosition has to be Manual, or WinForms ignores the assigned Location.
            Dim s As Screen = MonitorController.GetNearestMonitor(FormController.LastActivateForm)
            If s IsNot Nothing Then
                Me.StartPosition = FormStartPosition.Manual
                ' Example: a working area spanning x 1920 to 3840 with a 400-wide form gives X =
                ' (1920 + 3840 - 400) / 2 = 2680.
                Me.Location = New Point(CInt((s.WorkingArea.Left + s.WorkingArea.Right - Me.Size.Width) / 2), CInt((s.WorkingArea.Top + s.WorkingArea.Bottom - Me.Size.Height) / 2))
            End If
        End If
        ' Brings the dialog to the foreground after it has been positioned.
        Me.Activate()

    End Sub

    '
    '   イベントハンドル（次へ）
    '
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        '==日付4.1追加
        If Me.myMessageIndex < Me.myMessageInfoCollection.Count - 1 Then

            ' Advances only while another entry follows, and Next is re-evaluated below, e.g. with
            ' Count 3 the index moves from 1 to 2 and Next is disabled.
            Me.myMessageIndex += 1

            Dim _messageInfoData As MessageInfoData = Me.myMessageInfoCollection.GetMessageInfoData(Me.myMessageIndex)
            Me.Text = _messageInfoData.MessageTitle
            Me.txtMessageShow.Text = _messageInfoData.MessageContents
            '<--アイコンインデックスをイメージリストと紐付く様に直してある
            Me.picIconShow.Image = Me.ImageList1.Images(_messageInfoData.MessageLevel)

        End If

        '前ボタン制御
        Me.btnPrevious.Enabled = True

        '次へボタン制御
        If Me.myMessageIndex < Me.myMessageInfoCollection.Count - 1 Then
            Me.btnNext.Enabled = True
        Else
            Me.btnNext.Enabled = False
        End If

    End Sub

    '
    '   イベントハンドル（前へ）
    '
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        '==日付4.1追加
        If 0 < Me.myMessageIndex Then

            ' Mirrors Next: steps back only while above 0. Reaching 0 disables Previous, and Next
            ' is always re-enabled because an entry now follows.
            Me.myMessageIndex -= 1

            Dim _messageInfoData As MessageInfoData = Me.myMessageInfoCollection.GetMessageInfoData(Me.myMessageIndex)

            Me.Text = _messageInfoData.MessageTitle
            Me.txtMessageShow.Text = _messageInfoData.MessageContents
            '<--アイコンインデックスをイメージリストと紐付く様に直してある
            Me.picIconShow.Image = Me.ImageList1.Images(_messageInfoData.MessageLevel)

        End If

        '次へボタン制御
        Me.btnNext.Enabled = True

        If 0 < Me.myMessageIndex Then
            Me.btnPrevious.Enabled = True
        Else
            Me.btnPrevious.Enabled = False
        End If

    End Sub

    '
    '   イベントハンドル（閉じる）
    '
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closing through this button in paging mode always yields OK.
        Me.myDialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '
    '   イベントハンドル（テクニカルサポート）
    '
    Private Sub btnTechnicalSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTechnicalSupport.Click
        ' Declared outside Try so that Finally can dispose it whether construction, setException
        ' or ShowDialog fails.
        Dim sup As TechnicalSupport.UI.frmTechnicalSupport = Nothing
        Try
            sup = New TechnicalSupport.UI.frmTechnicalSupport

            sup.setException(myException)
            sup.ShowDialog(Me)

        Catch exp As Exception
            ' Any failure becomes a fixed notice that the technical support screen could not be
            ' shown, and the message dialog stays open.
            MsgBox("テクニカルサポート画面が表示できませんでした。")
        Finally
            If sup IsNot Nothing Then sup.Dispose()
        End Try

    End Sub

    '
    '   イベントハンドル（OK）
    '
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The OK, Cancel, Abort, Retry, Ignore, Yes and No handlers each only record their result
        ' and close; the Closing handler publishes that result.
        Me.myDialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '
    '   イベントハンドル（キャンセル）
    '
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.myDialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '
    '   イベントハンドル（中止）
    '
    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        Me.myDialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    '
    '   イベントハンドル（再試行）
    '
    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        Me.myDialogResult = Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub

    '
    '   イベントハンドル（無視）
    '
    Private Sub btnIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnore.Click
        Me.myDialogResult = Windows.Forms.DialogResult.Ignore
        Me.Close()
    End Sub

    '
    '   イベントハンドル（はい）
    '
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Me.myDialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    '
    '   イベントハンドル（いいえ）
    '
    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.myDialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub


    Private Sub frmFwkMessageInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing runs for button clicks and for any other way of closing, so the result and the
        ' check box state are published here rather than in each handler.
        Me.DialogResult = Me.myDialogResult
        Me.IsCheckBox = chkNextNotDisplay.Checked
    End Sub
#End Region

#Region "パブリックメソッド"

    ''' <summary>
    ''' Sets the anchors first, so that when Height and Width change below, the text box stretches
    ''' with the form. The panel follows the bottom-right corner, and the check box and support
    ''' button stay at the bottom-left.
    ''' </summary>
    Public Sub SetWindowSize(ByVal width As Integer, ByVal height As Integer)

        'リサイズ設定を保存
        Me.pnlMessageInfo.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
        Me.txtMessageShow.Anchor = AnchorStyles.Right Or AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.chkNextNotDisplay.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Me.btnTechnicalSupport.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom

        '画面サイズ設定
        Me.Height = height
        Me.Width = width
    End Sub
#End Region

#Region "privateメソッド"
    ''' <summary>
    ''' Builds a Fatal trace entry from three parts, each on its own line: the type that declares
    ''' the failing method, the dialog text, and the full exception text.
    ''' </summary>
    Private Sub ExceptionOut(ByVal ex As Exception)
        Dim str As String
        ' TargetSite can be Nothing (e.g. for an exception that was never thrown), so the lookup
        ' is guarded. On failure str stays Nothing, the += below treats it as an empty string, and
        ' the entry starts with the message text.
        Try
            str = ex.TargetSite.ReflectedType.AssemblyQualifiedName & vbCrLf
        Catch exp As Exception
            '無視
        End Try
        str += myMessageText & vbCrLf
        str += ex.ToString
        Framework.Library.Logger.Instance.WriteTrace(LogLevel.Fatal, str)
    End Sub
#End Region

End Class
