' Shows a modal message dialog in one of two modes: a single message with MessageBox-style
' buttons, or a pageable list of messages read from a MessageInfoCollection. The constructors only
' store their inputs and set which extra controls are visible. The Load handler then fills in the
' title, text, icon and buttons, logs any passed exception, and centers the form on the monitor of
' the last active form. Each answer button records its DialogResult in a field and closes the
' form. The Closing handler copies that field to DialogResult and the checkbox state to
' IsCheckBox, so callers read both after ShowDialog returns.
#Region "Imports"

Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

Imports TechnicalSupport.UI

Imports System.ComponentModel

#End Region

<ClassVersionAttribute("11.0.0")> Partial Public Class frmFwkBigMessageInfo
    Inherits System.Windows.Forms.Form

#Region "メンバ"

    ''' <summary>複数メッセージ対応かどうか（True:複数,False:単数）</summary> 
    Private isMultiMessage As Boolean

    ''' <summary>現在のメッセージインデックス</summary> 
    Private myMessageIndex As Integer = 0

    ''' <summary>メッセージ情報コレクション</summary> 
    Private myMessageInfoCollection As MessageInfoCollection

    ''' <summary>テクニカルサポートで表示するメッセージのタイトル</summary> 
    Private myMessageTitle As String

    ''' <summary>テクニカルサポートで表示するメッセージの本文</summary> 
    Private myMessageText As String

    ''' <summary>メッセージボックスに表示するボタンの指定</summary> 
    Private myMessageButtons As MessageBoxButtons

    ''' <summary>メッセージボックスに表示するアイコンの指定</summary> 
    Private myMessageIcon As MessageBoxIcon

    ''' <summary>テクニカルサポートボタン表示可否</summary> 
    Private myShowSupport As Boolean

    ''' <summary>メッセージの応答ボタン</summary> 
    Private myDialogResult As DialogResult = DialogResult.Cancel


    ''' <summary>
    ''' ボタン押下時のイベントが発生するExceptionオブジェクト
    ''' </summary>
    ''' <value>Exception</value>
    ''' <remarks></remarks>
    Private myException As Exception

    ''' <summary>
    ''' 次回から表示しないチェックボックスON/OFF
    ''' </summary>
    ''' <remarks></remarks>
    Private m_IsCheckBox As Boolean = False

#End Region ' メンバ

#Region "プロパティ"

    ''' <summary>
    ''' チェックボックスがONかどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsCheckBox() As Boolean
        Get
            ' This value is filled from the checkbox only in the Closing handler, so before the
            ' form closes it holds whatever a caller set, or False.
            Return Me.m_IsCheckBox
        End Get
        Set(ByVal value As Boolean)
            ' A value set here is overwritten when the form closes, because the Closing handler
            ' assigns the checkbox state.
            m_IsCheckBox = value
        End Set
    End Property

#End Region ' プロパティ

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ（メッセージが複数の場合）
    ''' </summary>
    ''' <param name="messageInfoCollection"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal messageInfoCollection As MessageInfoCollection)

        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' This flag makes Load and the Next and Previous handlers read from the collection.
        ' myException is never set in this constructor, so no exception is logged in this mode.
        Me.isMultiMessage = True
        Me.myMessageInfoCollection = messageInfoCollection
        ' Load never changes the support button's visibility, so in this mode it stays hidden for
        ' the life of the form.
        Me.myShowSupport = False

        ' デフォルトでは表示しない
        Me.btnTechnicalSupport.Visible = False

    End Sub

    ''' <summary>
    ''' コンストラクタ（メッセージが単一で呼ぶ）
    ''' </summary>
    ''' <param name="MessageTitle">テクニカルサポートで表示するメッセージのタイトル</param> 
    ''' <param name="MessageText">メッセージの本文</param> 
    ''' <param name="messageButtons">メッセージボックスに表示するボタンの指定</param> 
    ''' <param name="MessageIcon">メッセージボックスに表示するアイコンの指定</param> 
    ''' <param name="ShowSupport">テクニカルサポートボタン表示可否</param> 
    ''' <remarks></remarks>
    ''' <history>
    '''     XXXX/XX/XX  作成
    ''' </history>
    Public Sub New(ByVal MessageTitle As String, _
                    ByVal MessageText As String, _
                    ByVal MessageButtons As MessageBoxButtons, _
                    ByVal MessageIcon As MessageBoxIcon, _
                    ByVal ShowSupport As Boolean)
        ' Delegates with no exception, so Load skips logging and the support form receives
        ' Nothing.
        Me.New(MessageTitle, MessageText, MessageButtons, MessageIcon, ShowSupport, Nothing)

    End Sub

    ''' <summary>
    ''' コンストラクタ（メッセージが単一で呼ぶ）
    ''' </summary>
    ''' <param name="MessageTitle">テクニカルサポートで表示するメッセージのタイトル</param> 
    ''' <param name="MessageText">メッセージの本文</param> 
    ''' <param name="messageButtons">メッセージボックスに表示するボタンの指定</param> 
    ''' <param name="MessageIcon">メッセージボックスに表示するアイコンの指定</param> 
    ''' <param name="ShowSupport">テクニカルサポートボタン表示可否</param> 
    ''' <param name="ex">ボタン押下時のイベントが発生するExceptionオブジェクト</param> 
    ''' <remarks></remarks>
    ''' <history>
    '''     XXXX/XX/XX  作成
    ''' </history>
    Public Sub New(ByVal MessageTitle As String, _
                    ByVal MessageText As String, _
                    ByVal MessageButtons As MessageBoxButtons, _
                    ByVal MessageIcon As MessageBoxIcon, _
                    ByVal ShowSupport As Boolean, _
                    ByVal ex As Exception)
        ' Delegates with ShowCheckBox set to False, so the support button follows ShowSupport.
        Me.New(MessageTitle, MessageText, MessageButtons, MessageIcon, ShowSupport, False, ex)

    End Sub

    ''' <summary>
    ''' The shorter single-message overloads end in this constructor. It only stores values and sets
    ''' visibility, leaving the buttons, text and icon to the Load handler.
    ''' </summary>
    Public Sub New(ByVal MessageTitle As String, _
                    ByVal MessageText As String, _
                    ByVal MessageButtons As MessageBoxButtons, _
                    ByVal MessageIcon As MessageBoxIcon, _
                    ByVal ShowSupport As Boolean, _
                    ByVal ShowCheckBox As Boolean, _
                    ByVal ex As Exception)

        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.isMultiMessage = False
        Me.myMessageTitle = MessageTitle
        Me.myMessageText = MessageText
        Me.myMessageButtons = MessageButtons
        Me.myMessageIcon = MessageIcon
        Me.myShowSupport = ShowSupport
        Me.myException = ex

        ' The checkbox takes priority: when it is shown, the support button stays hidden even if
        ' ShowSupport is True, so this constructor never shows both together.
        If ShowCheckBox Then
            Me.btnTechnicalSupport.Visible = False
            Me.chkNextNotDisplay.Visible = True
        Else
            If ShowSupport Then
                Me.btnTechnicalSupport.Visible = True
            Else
                Me.btnTechnicalSupport.Visible = False
            End If
        End If
    End Sub

#End Region ' コンストラクタ

#Region "内部関数"

    ''' <summary>
    ''' フォームロード時に初期表示処理を行います。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkBigMessageInfo_Load(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) Handles MyBase.Load

        ' Logging runs before anything is displayed. Only the single-message constructors can set
        ' the exception.
        If Not myException Is Nothing Then
            ExceptionOut(myException)
        End If

        ' This stays 0 unless the icon Select matches, so MessageBoxIcon.None or any unmatched
        ' value shows the image at index 0, the same one used for Error.
        Dim iconFormIndex As Integer

        '複数メッセージの場合
        If (isMultiMessage) Then
            'メッセージ情報取得
            Dim mesInfo As MessageInfoData

            ' The index starts at 0, so the first message in the collection is shown when the form
            ' opens.
            mesInfo = myMessageInfoCollection.GetMessageInfoData(myMessageIndex)

            Me.btnClose.Visible = True
            Me.btnPrevious.Visible = True
            Me.btnNext.Visible = True

            ' Next is enabled here only when there are two or more messages; with a single message
            ' its enabled state is not changed.
            If myMessageInfoCollection.Count > 1 Then
                Me.btnNext.Enabled = True
            End If

            'フォームのタイトル設定
            Text = mesInfo.MessageTitle
            'メッセージ表示
            Me.txtMessageShow.Text = mesInfo.MessageContents

            'アイコンを設定
            picIconShow.Image = ImageList1.Images(mesInfo.MessageLevel)

            ' Closing with the title bar button in this mode still reports OK, the same result as
            ' the Close button gives.
            myDialogResult = System.Windows.Forms.DialogResult.OK

            ' The checkbox is hidden in this mode whatever the constructor did.
            Me.chkNextNotDisplay.Visible = False
        Else
            'メッセージボタン表示設定
            Select Case myMessageButtons
                ' Each case shows the matching buttons and sets the result that is reported if the
                ' form is closed without pressing one of them, for example with the title bar
                ' button. YesNo gives No, the Cancel variants give Cancel, and AbortRetryIgnore
                ' gives Ignore.
                Case Windows.Forms.MessageBoxButtons.AbortRetryIgnore
                    Me.btnAbort.Visible = True
                    Me.btnRetry.Visible = True
                    Me.btnIgnore.Visible = True
                    myDialogResult = System.Windows.Forms.DialogResult.Ignore
                Case Windows.Forms.MessageBoxButtons.OK
                    Me.btnOK.Visible = True
                    myDialogResult = System.Windows.Forms.DialogResult.OK
                Case Windows.Forms.MessageBoxButtons.OKCancel
                    Me.btnOK.Visible = True
                    Me.btnCancel.Visible = True
                    myDialogResult = System.Windows.Forms.DialogResult.Cancel
                Case Windows.Forms.MessageBoxButtons.RetryCancel
                    Me.btnRetry.Visible = True
                    Me.btnCancel.Visible = True
                    myDialogResult = System.Windows.Forms.DialogResult.Cancel
                Case Windows.Forms.MessageBoxButtons.YesNo
                    Me.btnYes.Visible = True
                    Me.btnNo.Visible = True
                    myDialogResult = System.Windows.Forms.DialogResult.No
                Case Windows.Forms.MessageBoxButtons.YesNoCancel
                    Me.btnYes.Visible = True
                    Me.btnNo.Visible = True
                    Me.btnCancel.Visible = True
                    myDialogResult = System.Windows.Forms.DialogResult.Cancel
            End Select

            'フォームのタイトル設定
            Text = myMessageTitle

            'メッセージ表示
            Me.txtMessageShow.Text = myMessageText

            'フォームのアイコン設定
            Select Case myMessageIcon
                ' Asterisk shares its value with Information, Error with Hand and Stop, and
                ' Exclamation with Warning, so those aliases land in the same cases. Each index
                ' selects an image from ImageList1.
                Case Windows.Forms.MessageBoxIcon.Asterisk
                    iconFormIndex = 3
                Case Windows.Forms.MessageBoxIcon.Error
                    iconFormIndex = 0
                Case Windows.Forms.MessageBoxIcon.Exclamation
                    iconFormIndex = 1
                Case Windows.Forms.MessageBoxIcon.Question
                    iconFormIndex = 2
            End Select
            picIconShow.Image = ImageList1.Images(iconFormIndex)

            '効果音
            UIUtil.JalnorexBeep()
        End If

        ' 表示位置: 同一モニタのほぼ中央
        If Not FormController.LastActivateForm Is Nothing AndAlso Not FormController.LastActivateForm.IsDisposed Then
            ' The form is centered on the working area of the monitor nearest the last active
            ' form. If there is no such form or monitor, StartPosition is left unchanged.
            Dim nearestMonitor As Screen = MonitorController.GetNearestMonitor(FormController.LastActivateForm)
            If Not nearestMonitor Is Nothing Then
                StartPosition = FormStartPosition.Manual
                ' The position is the working-area midpoint minus half the form size. For example,
                ' Left 1920, Right 3840 and width 400 give (1920 + 3840 - 400) / 2 = 2680. The
                ' division yields a Double, which CInt rounds to an integer.
                Location = New Point(CInt((nearestMonitor.WorkingArea.Left + nearestMonitor.WorkingArea.Right - Size.Width) / 2), _
                                     CInt((nearestMonitor.WorkingArea.Top + nearestMonitor.WorkingArea.Bottom - Size.Height) / 2))
            End If
        End If

        ' Brings the dialog to the front after it has been filled and positioned.
        Activate()

    End Sub

    ''' <summary>
    ''' 次へボタンのハンドラ。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        'メッセージ情報取得
        Dim mesInfo As MessageInfoData

        ' This guard keeps the index within 0 to Count-1. With three messages and the index at 1,
        ' Next moves to index 2, and the check below then disables Next.
        If (myMessageIndex < myMessageInfoCollection.Count - 1) Then
            myMessageIndex = myMessageIndex + 1
            mesInfo = myMessageInfoCollection.GetMessageInfoData(myMessageIndex)

            'フォームのタイトル設定
            Text = mesInfo.MessageTitle
            'メッセージ表示
            Me.txtMessageShow.Text = mesInfo.MessageContents
            'アイコンを設定
            picIconShow.Image = ImageList1.Images(mesInfo.MessageLevel)
        End If

        '戻るボタンは常に利用可
        Me.btnPrevious.Enabled = True
        'それ以外は自信の位置により可否を決める
        If (myMessageIndex < myMessageInfoCollection.Count - 1) Then
            Me.btnNext.Enabled = True
        Else
            Me.btnNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' 前へボタンのハンドラ。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        'メッセージ情報取得
        Dim mesInfo As MessageInfoData

        ' This mirrors the Next handler: it stops at index 0, and reaching that index disables
        ' Previous while Next is re-enabled.
        If (0 < myMessageIndex) Then
            myMessageIndex = myMessageIndex - 1
            mesInfo = myMessageInfoCollection.GetMessageInfoData(myMessageIndex)

            'フォームのタイトル設定
            Text = mesInfo.MessageTitle

            'メッセージ表示
            Me.txtMessageShow.Text = mesInfo.MessageContents
            'アイコンを設定
            picIconShow.Image = ImageList1.Images(mesInfo.MessageLevel)
        End If
        '次へボタンは常に利用可
        Me.btnNext.Enabled = True
        'それ以外は自信の位置により可否を決める
        If (0 < myMessageIndex) Then
            Me.btnPrevious.Enabled = True
        Else
            Me.btnPrevious.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' 閉じるボタンのハンドラ。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' The result is set before Close because the Closing handler copies this field to
        ' DialogResult.
        myDialogResult = System.Windows.Forms.DialogResult.OK
        Close()
        'フォームを閉じる
    End Sub

    ''' <summary>
    ''' テクニカルサポートボタンのハンドラ。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnTechnicalSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTechnicalSupport.Click
        ' frm starts as Nothing, so the Finally block disposes it only when construction inside
        ' the Try succeeded.
        Dim frm As frmTechnicalSupport = Nothing

        ' Any failure while creating or showing the support form is reported with a message box
        ' and not rethrown, so this dialog stays open. The support form is disposed in Finally
        ' because a form shown with ShowDialog is not disposed when it closes.
        Try
            frm = New frmTechnicalSupport()
            frm.setException(myException)
            frm.ShowDialog(Me)
        Catch ex As Exception
            MsgBox("テクニカルサポート画面が表示できませんでした。")
        Finally
            If frm IsNot Nothing Then frm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Every answer button follows the same pattern: record the result, then call Close, which
    ''' raises Closing, where the result becomes DialogResult.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        myDialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        myDialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        myDialogResult = System.Windows.Forms.DialogResult.Abort
        Close()
    End Sub

    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        myDialogResult = System.Windows.Forms.DialogResult.Retry
        Close()
    End Sub

    Private Sub btnIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnore.Click
        myDialogResult = System.Windows.Forms.DialogResult.Ignore
        Close()
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        myDialogResult = System.Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        myDialogResult = System.Windows.Forms.DialogResult.No
        Close()
    End Sub

    ''' <summary>
    ''' This runs on every close path, including the title bar button, so DialogResult gets the last
    ''' recorded value and IsCheckBox captures the checkbox state.
    ''' </summary>
    Private Sub frmFwkBigMessageInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' フォームの戻り値を設定する()
        Me.DialogResult = myDialogResult

        ' 次回から表示しないチェックボックスON/OFF
        Me.IsCheckBox = Me.chkNextNotDisplay.Checked
    End Sub

    ''' <summary>
    ''' Writes a warning trace made of the declaring type's assembly-qualified name, the
    ''' single-message text, and the exception's full ToString output, separated by CRLF.
    ''' </summary>
    Private Sub ExceptionOut(ByVal ex As Exception)
        Dim logText As String
        Try
            ' If this lookup throws, for example when TargetSite is Nothing, the empty Catch lets
            ' logging continue without the type line.
            logText = ex.TargetSite.ReflectedType.AssemblyQualifiedName & vbCrLf
        Catch
        End Try
        logText = logText & myMessageText & vbCrLf
        logText = logText & ex.ToString
        Library.Logger.Instance.WriteTrace(LogLevel.Warn, logText)
    End Sub
#End Region ' 内部関数

End Class
