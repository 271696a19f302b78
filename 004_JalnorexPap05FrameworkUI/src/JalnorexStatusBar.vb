' Provides a status bar user control for the bottom of a form, built on an Infragistics
' UltraStatusBar whose panels are addressed by index. Panel 0 holds status or scrolling
' message-board text, 1 holds progress or memory use, 2 and 3 hold trial and mobile labels, 4 is
' the urgent-notice button, 5 and 6 are the message-board and remote-control buttons, and 7 holds
' an icon. On Load the control remembers its parent form and starts timers. The parent's Load,
' Activated and Deactivate events then lay out panels by form size and remote or cloud mode, and
' refresh the urgent notice. Timer callbacks run on the UI thread; Dispose stops every timer and
' releases the parent.
Imports Infragistics.Win.UltraWinStatusBar
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library

Public Class JalnorexStatusBar
    Inherits System.Windows.Forms.UserControl
    Implements IJalnorexHelpControl


    '<======================================================>
    '<                                                      >
    '< 宣 言 部                                            >
    '<                                                      >
    '<======================================================>

    '<<変数部>>
#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Backing flags for the StatusPanel properties. The trial, mobile and progress-visibility
    ''' setters also rewrite panels 2, 3 and 1.
    ''' </summary>
    Private m_StatusPanelTrial As Boolean = False      '"体験版"表示フォーマットフラグ
    Private m_StatusPanelMobile As Boolean = False      '"モバイル"表示フォーマットフラグ
    Private m_StatusPanelProgressVisible As Boolean = False    'プログレスバーの表示フラグ
    Private m_StatusPanelVersion As Boolean = False    'バーション(6.00)表示フォーマットフラグ
    Private m_StatusPanelMessageBord As Boolean = False '伝言板の表示フラグ

    ''' <summary>
    ''' Samples managed heap size every second. It is created in Load only when the MemoryTest
    ''' setting is "Y", so it stays Nothing otherwise, and the Disposed handler checks for that.
    ''' </summary>
    Private WithEvents MemoryCounter As System.Timers.Timer

    ''' <summary>
    ''' Polls the message board once a minute while the marquee is on. Display_Marquee creates it
    ''' lazily, and turning the marquee off only stops it.
    ''' </summary>
    Private WithEvents MessageTimer As System.Timers.Timer

    ''' <summary>
    ''' Fires every minute after Load and refreshes the urgent-notice panel, but only while the
    ''' parent form is the active form.
    ''' </summary>
    Private WithEvents MyTimer As System.Timers.Timer
    ''' <summary>
    ''' Declared WithEvents, so assigning it in Load attaches the parent's Load, Activated and
    ''' Deactivate handlers below, and setting it to Nothing in Disposed detaches them. The timer
    ''' handlers treat Nothing as not yet loaded or already disposed.
    ''' </summary>
    Private WithEvents m_MyParentForm As Form
    ''' <summary>
    ''' Cursor saved by SetHelpCursor and put back by ClearHelpCursor.
    ''' </summary>
    Private holdCursor As System.Windows.Forms.Cursor
    Private m_HelpControl As Control
    ''' <summary>
    ''' Last message-board text fetched from the gateway. Polling compares against it so the marquee
    ''' restarts only when the text changes, and Display_Marquee shows it again when the marquee
    ''' turns on.
    ''' </summary>
    Private svMessage As String

    ''' <summary>
    ''' True while StatusPanelLoad was last given empty text. The parent's activate and deactivate
    ''' handlers act on panel 0 only while it is set.
    ''' </summary>
    Private marqueeStatus As Boolean = False

    ''' <summary>
    ''' Parent form size captured once in the parent's Load. Later width checks use this snapshot,
    ''' so resizing the form afterwards does not change which panels are shown or refreshed.
    ''' </summary>
    Private loadSize As New Drawing.Size()
    Private Event Activate As EventHandler '親画面のActivate時
    Private Event DeActivate As EventHandler '親画面のDeActivate時

    ''' <summary>
    ''' Shared by every instance and read only when a parent form loads in cloud mode, so a later
    ''' assignment shows only on forms loaded after it.
    ''' </summary>
    Private Shared m_LoginGroupName As String
    Public Shared WriteOnly Property LoginGroupName() As String
        Set(value As String)
            m_LoginGroupName = value
        End Set
    End Property

#End Region

#Region "Ovverride"

    ''' <summary>
    ''' The DefaultValue attributes on these overrides tell the designer which values need not be
    ''' serialized. They do not set the values themselves; the constructor assigns Cursor and
    ''' TabStop.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.Cursor), "Arrow")> _
    Public Overrides Property Cursor As System.Windows.Forms.Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            MyBase.Cursor = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Overloads Property TabStop As Boolean
        Get
            Return MyBase.TabStop
        End Get
        Set(ByVal Value As Boolean)
            MyBase.TabStop = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.DockStyle), "Bottom")> _
    Public Overloads Overrides Property Dock As System.Windows.Forms.DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(ByVal Value As System.Windows.Forms.DockStyle)
            MyBase.Dock = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes panel 0's text and switches its mode. Empty text turns on the scrolling message-board
    ''' marquee and its polling timer in remote mode. Any other text stops polling and shows the
    ''' text in black.
    ''' </summary>
    <System.ComponentModel.Description("表示する文字列を指定してください。"), _
     System.ComponentModel.Category("Jalnorex")> _
    Public Property StatusPanelLoad As String
        Get
            Return UltraStatusBar1.Panels(0).Text
        End Get
        Set(ByVal Value As String)
            UltraStatusBar1.Panels(0).Text = Value
            If Value = "" Then
                marqueeStatus = True
                Display_Marquee(marqueeStatus)
            Else
                marqueeStatus = False
                Display_Marquee(marqueeStatus)
            End If
        End Set
    End Property

    ''' <summary>
    ''' These three properties pass straight through to panel 1's progress info. The bar is drawn
    ''' only once StatusPanelProgressVisible switches the panel to progress style.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), _
     System.ComponentModel.Description("プログレスバーの現在の値を指定します。"), _
     System.ComponentModel.Category("Jalnorex")> _
    Public Property StatusPanelProgressValue As Integer
        Get
            Return UltraStatusBar1.Panels(1).ProgressBarInfo.Value
        End Get
        Set(ByVal Value As Integer)
            UltraStatusBar1.Panels(1).ProgressBarInfo.Value = Value
        End Set
    End Property

    <System.ComponentModel.Description("プログレスバーの最大値。"), _
     System.ComponentModel.DefaultValue(100), _
     System.ComponentModel.Category("Jalnorex")> _
    Public Property StatusPanelProgressMax As Integer
        Get
            Return UltraStatusBar1.Panels(1).ProgressBarInfo.Maximum
        End Get
        Set(ByVal Value As Integer)
            UltraStatusBar1.Panels(1).ProgressBarInfo.Maximum = Value
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.DefaultValue(0), _
     System.ComponentModel.Description("プログレスバーの最小値。")> _
    Public Property StatusPanelProgressMin As Integer
        Get
            Return UltraStatusBar1.Panels(1).ProgressBarInfo.Minimum
        End Get
        Set(ByVal Value As Integer)
            UltraStatusBar1.Panels(1).ProgressBarInfo.Minimum = Value
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.Description("プログレスバーを表示する場合はTrue、表示しない場合はFalse。"), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property StatusPanelProgressVisible As Boolean
        Get
            Return m_StatusPanelProgressVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Only the panel style changes here; the progress values keep being written to the
            ' same panel whichever style is active.
            m_StatusPanelProgressVisible = Value
            If Value Then
                UltraStatusBar1.Panels(1).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Progress
            Else
                UltraStatusBar1.Panels(1).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Text
            End If
        End Set
    End Property

    <System.ComponentModel.Description("体験版と表示する場合はTrue、表示しない場合はFalse。"), _
     System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property StatusPanelTrial As Boolean
        Get
            Return m_StatusPanelTrial
        End Get
        Set(ByVal Value As Boolean)
            ' Panel 2 gets the trial label or empty text; the flag records only the last
            ' assignment.
            m_StatusPanelTrial = Value
            If Value Then
                UltraStatusBar1.Panels(2).Text = "体験版"
            Else
                UltraStatusBar1.Panels(2).Text = ""
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.Description("モバイルと表示する場合はTrue、表示しない場合はFalse。"), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property StatusPanelMobile As Boolean
        Get
            Return m_StatusPanelMobile
        End Get
        Set(ByVal Value As Boolean)
            ' Panel 3 gets the mobile label or empty text, mirroring the trial property.
            m_StatusPanelMobile = Value
            If Value Then
                UltraStatusBar1.Panels(3).Text = "モバイル"
            Else
                UltraStatusBar1.Panels(3).Text = ""
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.Description("バージョンを表示する場合はTrue、表示しない場合はFalse。"), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property StatusPanelVersion As Boolean
        Get
            Return m_StatusPanelVersion
        End Get
        Set(ByVal Value As Boolean)
            m_StatusPanelVersion = Value
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.DefaultValue(False), _
     System.ComponentModel.Description("伝言板機能を表示する場合はTrue、表示しない場合はFalse。")> _
    Public Property StatusPanelMessageBord As Boolean
        Get
            Return m_StatusPanelMessageBord
        End Get
        Set(ByVal Value As Boolean)
            m_StatusPanelMessageBord = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        Me.Cursor = System.Windows.Forms.Cursors.Arrow

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'フォーカスを取らない
        Me.TabStop = False
        ' Removing the Selectable style, together with TabStop False, keeps the status bar from
        ' taking focus.
        Me.SetStyle(ControlStyles.Selectable, False)

        ' When the LocalType setting in the SystemInfo section reads "3", panel 3 shows the mobile
        ' label from construction on.
        If Not Me.DesignMode AndAlso RegUtil.GetSettingString("LocalType", "SystemInfo") = "3" Then
            Me.StatusPanelMobile = True
        End If

        '# デザイナ－で初期設定できない項目を初期設定するのみ。
        '初期設定は、デザイナだけで行う。
    End Sub

    ''' <summary>
    ''' クリックイベントをオーバライドする場合にはオーバライドして使用してください。
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' In item-help mode the click is swallowed, so Click subscribers never see it.
        If HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' マウスダウンイベントをオーバーライドする場合、オーバーライドして使用してください。
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode a mouse press shows help for the control registered through
        ' SetHelpControl, or for this bar when none was registered. The press is then not passed
        ' on.
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                '通常His4000では対象コントロール側もShowItemHelpを呼び出すためここで表示することはない
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
            Exit Sub
        End If
        MyBase.OnMouseDown(e)
    End Sub
#End Region
    '<<イベント処理部>>

    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Registers the control whose help is shown when this bar is pressed in item-help mode;
        ' Nothing makes the bar show its own help.
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' The current cursor is saved only when item-help mode is not on yet. ClearHelpCursor
        ' restores it only while the mode is on.
        If HelpController.Instance.IsItemHelp Then Exit Sub

        holdCursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.Help
    End Sub

    '<概要>
    'ステータスバーのヘルプカーソル状態を一旦解除します。
    '<機能>
    '<備考>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If Not HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If
        Me.Cursor = holdCursor

    End Sub

    '<概要>
    '画面が呼ばれた時に行う処理を記述します。
    '<両部品用共通処理>
    'ユーザー情報、アクセス制御情報などのグローバルクラスから情報を取得し、
    'メンバー変数へコピーしてください。
    '<機能>
    '<備考>
    Private Sub JalnorexStatusBar_Load( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        ) Handles MyBase.Load
        ' The designer also raises Load; exiting here keeps timers and parent hooks out of design
        ' time.
        If Me.DesignMode() Then
            Exit Sub
        End If
        ' Assigning the WithEvents field here is what attaches the parent-form handlers further
        ' down.
        m_MyParentForm = Me.ParentForm
        ' 60 * 1000 ms gives a one-minute interval, and AutoReset repeats it. SynchronizingObject
        ' = Me marshals Elapsed onto the control's UI thread, so the handlers can touch panels
        ' directly.
        Me.MyTimer = New System.Timers.Timer(60 * 1000)
        Me.MyTimer.AutoReset = True
        Me.MyTimer.SynchronizingObject = Me
        Me.MyTimer.Start()
        ' Memory display is opt-in. Only the exact value "Y" starts the one-second sampler, whose
        ' output overwrites panel 1's text.
        Dim svFlg As String = RegUtil.GetSettingString("MemoryTest", Nothing)
        If svFlg = "Y" Then
            Me.MemoryCounter = New System.Timers.Timer(1000)   '20210727 参考:サブストリーム01.vb
            Me.MemoryCounter.AutoReset = True
            Me.MemoryCounter.SynchronizingObject = Me
            Me.MemoryCounter.Start()
        End If
    End Sub
    '<概要>
    '表示されている画面が破棄されるときに行う処理を記述します。
    '<両部品用共通処理>
    '<機能>
    '<備考>
    Private Sub JalnorexStatusBar_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Each timer is stopped before disposal and set to Nothing, so the Nothing checks
        ' elsewhere treat it as gone. Clearing m_MyParentForm at the end also detaches its
        ' WithEvents handlers.
        If Not MessageTimer Is Nothing Then
            MessageTimer.Stop()
            MessageTimer.Dispose()
            MessageTimer = Nothing
        End If

        If Not MemoryCounter Is Nothing Then
            MemoryCounter.Stop()
            MemoryCounter.Dispose()
            MemoryCounter = Nothing
        End If

        If Not MyTimer Is Nothing Then
            MyTimer.Stop()
            MyTimer.Dispose()
            MyTimer = Nothing
        End If

        m_MyParentForm = Nothing
    End Sub

    Private Sub MessageTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MessageTimer.Elapsed
        ' Nothing here means Load has not run yet or Disposed already has.
        If m_MyParentForm Is Nothing Then Exit Sub

        Try
            ' Message-board polling applies only in remote mode.
            If Not AccessController.Instance.isRemote Then Exit Sub

            Dim NewMessage As String = String.Empty
            ' The parent is converted to FormBase to reach its user context. Any failure here or
            ' in the gateway call is swallowed by the catch, and the next tick tries again.
            Dim fwk As FormBase = Me.ParentForm
            Dim gw As New Jalnorex.Pap05.Framework.UI.ServiceGateway.FwkMessageBoardLogicGW
            NewMessage = gw.GetDataForStatusBar(fwk.UserContext)

            ' An unchanged text leaves the running marquee untouched. A changed text is shown from
            ' the left with a restarted marquee and remembered for the next comparison.
            If svMessage <> NewMessage Then
                '新しいメッセージがある場合は一旦停止する
                '停止しないと新しいメッセージが表示されないことがある
                UltraStatusBar1.Panels(0).MarqueeInfo.Stop()

                '左側から
                UltraStatusBar1.Panels(0).MarqueeInfo.MarqueeDirection = Direction.Left
                '変更があった
                UltraStatusBar1.Panels(0).Text = NewMessage
                UltraStatusBar1.Panels(0).MarqueeInfo.Start()
                svMessage = NewMessage
            End If
        Catch ex As Exception
            '失敗しても何もしない
        End Try

    End Sub

    '20210727 参考:サブストリーム01.vb/MemoryTimer_Elapsedメソッド補正
    ''' <summary>
    ''' タイマーイベント　メモリーカウンタ
    ''' </summary>
    ''' <param name="sender">タイマーオブジェクト</param>
    ''' <param name="e">画面オブジェクト</param>
    ''' <remarks></remarks>
    Private Sub MemoryCounter_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MemoryCounter.Elapsed
        ' Skips sampling unless this bar's parent is the application's active form, so with
        ' several forms open only the focused one updates.
        If m_MyParentForm Is Nothing Then Exit Sub
        '最後にアクティブになったフォームと自身が所属するフォームを確認する
        If Not Form.ActiveForm Is m_MyParentForm Then
            Exit Sub
        End If
        ' GetTotalMemory(False) returns bytes without forcing a collection. Dividing by 1,000,000
        ' gives decimal megabytes, so 152,000,000 bytes reads as "152 MB".
        Dim MemoryUse As Single = GC.GetTotalMemory(False) / 1000000

        Me.UltraStatusBar1.Panels(1).Text = MemoryUse.ToString + " MB"

        ' Cases are tested top down, so each band is 100 MB wide. For example, 152 lands in the "<
        ' 200" case and turns the whole bar's text blue; 500 or more turns it red.
        Select Case MemoryUse
            Case Is < 100
                Me.UltraStatusBar1.ForeColor = Color.Black
            Case Is < 200
                Me.UltraStatusBar1.ForeColor = Color.Blue
            Case Is < 300
                Me.UltraStatusBar1.ForeColor = Color.Green
            Case Is < 400
                Me.UltraStatusBar1.ForeColor = Color.DarkGoldenrod
            Case Is < 500
                Me.UltraStatusBar1.ForeColor = Color.Orange
            Case Else
                Me.UltraStatusBar1.ForeColor = Color.Red
        End Select
    End Sub
    ''' <summary>
    ''' タイマーイベント　緊急ニュース
    ''' </summary>
    ''' <param name="sender">タイマーオブジェクト</param>
    ''' <param name="e">画面オブジェクト</param>
    ''' <remarks></remarks>
    Private Sub MyTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MyTimer.Elapsed
        Try
            ' Uses the same active-form check as the memory sampler. Exceptions are logged instead
            ' of escaping to the timer, so the next minute's tick still runs.
            If m_MyParentForm Is Nothing Then Exit Sub
            '最後にアクティブになったフォームと自身が所属するフォームを確認する
            If Not Form.ActiveForm Is m_MyParentForm Then
                Exit Sub
            End If
            RefreshJuyoInfo()
        Catch ex As Exception
            '失敗しても何もしない
            Logger.Instance.WriteLine(LogLevel.Caution, "ステータスバーのタイマー監視で例外が発生しました。" & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' ステータスバー パネルリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UltraStatusBar1_PanelClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinStatusBar.PanelClickEventArgs) Handles UltraStatusBar1.PanelClick
        ' A left click on any panel forces a full garbage collection.
        If DirectCast(e, System.Windows.Forms.MouseEventArgs).Button = MouseButtons.Left Then
            GC.Collect()
        End If
    End Sub

    ''' <summary>
    ''' Panel 4, the urgent-notice button, is tested before the remote-mode check, so it works in
    ''' every mode, and it exits before the other panels are tested. Panels 5 and 6 respond only in
    ''' remote mode.
    ''' </summary>
    Private Sub UltraStatusBar1_ButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinStatusBar.PanelEventArgs) Handles UltraStatusBar1.ButtonClick
        '緊急のお知らせ
        If e.Panel Is UltraStatusBar1.Panels.Item(4) Then
            Try
                ' The update-info dialog receives the user ID and context, any download news the
                ' watcher already holds, and the urgent info only when CheckJuyo reports something
                ' other than None. Using disposes the dialog after it closes.
                Dim fwk As FormBase = Me.ParentForm
                Using frm As New frmFwkUpdateInfo
                    '引き渡す情報を設定します。
                    frm.UserID = fwk.UserContext.User.UserID
                    frm.UserContext = fwk.UserContext
                    '既に取得済のダウンロード情報があれば渡す
                    If JuyoInfoWatcher.Instance.DwldNewsInfo IsNot Nothing Then
                        frm.DwldInfo = JuyoInfoWatcher.Instance.DwldNewsInfo.DwldInfo
                    End If
                    frm.IsStatusbarOpen = True 'ステータスバーの障害・緊急のお知らせから開かれたかを表すフラグ
                    If JuyoInfoWatcher.Instance.CheckJuyo() <> JuyoInfoWatcher.JuyoStatus.None Then
                        frm.JuyoInfo = JuyoInfoWatcher.Instance.JuyoInfo
                    End If
                    'クラウドでニュースが無く新着があった場合はメニュー上のニュースボタンを有効へ

                    frm.ShowDialog(Me)
                    ' In cloud mode, if news was opened from the dialog, the news screen is opened
                    ' as an additional form once the dialog closes.
                    If (AccessController.Instance.isCloud AndAlso frm.IsNewsOpen) Then
                        FormController.Instance.OpenAppend("frmCmmInfo", Nothing, Nothing)
                    End If
                End Using
            Catch ex As Exception
                UIUtil.ShowErrorMessage("緊急のお知らせクリック時に例外が発生しました。" & vbCrLf & ex.Message, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            End Try
            Exit Sub
        End If

        '## 2012/08/02 伝言板 Start

        If Not AccessController.Instance.isRemote Then Exit Sub

        If e.Panel Is UltraStatusBar1.Panels.Item(5) Then
            Dim parent As FormBase = Me.ParentForm
            ' This is not in a Using block, so the Finally below disposes it even when
            ' ShowDialog or the refresh throws. Such exceptions are reported in an error message.
            Dim messageBoard As New frmFwkMessageBoard
            Try
                messageBoard.StartPosition = FormStartPosition.CenterParent
                ' The message board opens modally, centred on the parent. The board text is
                ' fetched again right after it closes, so changes made in the dialog reach the
                ' marquee without waiting for the next timer tick.
                FormController.Instance.ShowDialog(messageBoard, parent, Nothing)

                Dim NewMessage As String = String.Empty
                Dim fwk As FormBase = Me.ParentForm
                Dim gw As New Jalnorex.Pap05.Framework.UI.ServiceGateway.FwkMessageBoardLogicGW
                NewMessage = gw.GetDataForStatusBar(fwk.UserContext)

                If svMessage <> NewMessage Then
                    '新しいメッセージがある場合は一旦停止する
                    '停止しないと新しいメッセージが表示されないことがある
                    Me.UltraStatusBar1.Panels(0).MarqueeInfo.Stop()

                    '左側から
                    Me.UltraStatusBar1.Panels(0).MarqueeInfo.MarqueeDirection = Direction.Left
                    '変更があった
                    UltraStatusBar1.Panels(0).Text = NewMessage
                    UltraStatusBar1.Panels(0).MarqueeInfo.Start()
                    svMessage = NewMessage
                End If
            Catch ex As Exception
                UIUtil.ShowErrorMessage("伝言板クリック時に例外が発生しました。" & vbCrLf & ex.Message, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            Finally
                messageBoard.Dispose()
            End Try
        End If
        '## 2012/08/02 伝言板 End

        '## 2012/08/31 招待 Start
        If e.Panel Is UltraStatusBar1.Panels.Item(6) Then
            Dim parent As FormBase = Me.ParentForm
            ' Panel 6 opens the remote-control invitation dialog modally over the parent and
            ' disposes it in Finally, whatever the outcome.
            Dim invitation As New frmFwkInvitation
            Try
                FormController.Instance.ShowDialog(invitation, parent, Nothing)
            Catch ex As Exception
                UIUtil.ShowErrorMessage("リモートコントロールクリック時に例外が発生しました。" & vbCrLf & ex.Message, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            Finally
                invitation.Dispose()
            End Try
        End If
        '## 2012/08/31 招待 End

    End Sub

    ' 画面最大化⇔戻す：完了
    '初回時にステータスバーのパネルの初期設定を行う
    Private Sub m_MyParentForm_Load(sender As Object, e As EventArgs) Handles m_MyParentForm.Load
        ' Runs when the parent form loads. It lays out panels for remote mode, then cloud mode,
        ' then refreshes the urgent notice; any exception ends the layout silently because the
        ' catch is empty.
        Dim str As String
        Try
            ' Returns early when the control is not sited on a form.
            If Me.ParentForm Is Nothing Then
                Exit Sub
            End If
            If UltraStatusBar1 Is Nothing Then
                Exit Sub
            End If

            'フォームのサイズ初期設定
            loadSize.Width = m_MyParentForm.Width
            loadSize.Height = m_MyParentForm.Height

            ' In remote mode the width snapshot picks between transparent message text with panels
            ' 5 to 7 hidden and red text with them shown; 830 pixels is the dividing width.
            If AccessController.Instance.isRemote Then
                'サイズの幅より小さい場合、伝言板、リモートメンテナンス以下の文字表示を隠す
                If loadSize.Width < 830 Then
                    UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Transparent
                    UltraStatusBar1.Panels(5).Visible = False
                    UltraStatusBar1.Panels(6).Visible = False
                    UltraStatusBar1.Panels(7).Visible = False
                Else
                    UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Red
                    UltraStatusBar1.Panels(5).Visible = True
                    UltraStatusBar1.Panels(6).Visible = True
                    UltraStatusBar1.Panels(7).Visible = True
                End If
                ' For the form names listed in IsMatchFormChangedHeight, the bar is fixed at 23
                ' pixels high.
                If IsMatchFormChangedHeight(m_MyParentForm.Name) Then
                    Me.Height = 23
                End If
                Me.Font = New Font("MS UI Gothic", 9)
                Me.ForeColor = Color.Black

                'リモートメンテナンス表示設定(非表示)
                UltraStatusBar1.Panels(6).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
                UltraStatusBar1.Panels(6).Text = "リモートコントロール"
                UltraStatusBar1.Panels(6).Appearance.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.Invitation.bmp"))
                UltraStatusBar1.Panels(6).Appearance.FontData.Name = "MS UI Gothic"
                UltraStatusBar1.Panels(6).Appearance.FontData.SizeInPoints = 9
                UltraStatusBar1.Panels(6).Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                UltraStatusBar1.Panels(6).Width = 115
                UltraStatusBar1.Panels(6).Visible = True


                '招待がエラーになることが無いよう
                '稼働できないコントロールは使用不可とする
                '以下のレジストリ値が0,もしくは存在しない場合招待機能は使用不可とする
                'LocalMachine\CurrentControlSet\Control\remoteAssistance\fAllowToGetHelp
                'LocalMachine\CurrentControlSet\Control\remoteAssistance\fAllowFullControl
                Dim rKeyWriteTest As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Remote Assistance", False)
                ' OpenSubKey returns Nothing when the Remote Assistance key is absent, which
                ' disables panel 6. Otherwise both values must equal 1. A missing value comes back
                ' as Nothing, which CInt turns into 0, so fAllowToGetHelp = 1 without
                ' fAllowFullControl also disables the panel.
                If rKeyWriteTest Is Nothing Then
                    UltraStatusBar1.Panels(6).Enabled = False
                Else
                    Dim help As Integer = CInt(rKeyWriteTest.GetValue("fAllowToGetHelp"))
                    Dim fControl As Integer = CInt(rKeyWriteTest.GetValue("fAllowFullControl"))
                    If help = 1 AndAlso fControl = 1 Then
                        UltraStatusBar1.Panels(6).Enabled = True
                    Else
                        UltraStatusBar1.Panels(6).Enabled = False
                    End If
                    rKeyWriteTest.Close()
                End If


                'JalnorexIcon
                'JalnorexIcon
                'UserControl Jalnorex Icon
                Dim pic As New System.Windows.Forms.PictureBox
                ' Panel 7 becomes a 65-pixel container hosting a PictureBox that stretches the
                ' embedded icon.
                pic.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.ePAPRS_StatusBar.BMP"))
                pic.SizeMode = PictureBoxSizeMode.StretchImage
                UltraStatusBar1.Panels(7).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.ControlContainer
                UltraStatusBar1.Panels(7).Width = 65
                UltraStatusBar1.Panels(7).Control = pic
                UltraStatusBar1.Panels(7).Visible = True

                UltraStatusBar1.Panels(2).Width = 70
                UltraStatusBar1.Panels(3).Width = 70
                UltraStatusBar1.Panels(4).Width = 130

                '伝言板
                UltraStatusBar1.Panels(5).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
                UltraStatusBar1.Panels(5).Text = "伝言板"
                UltraStatusBar1.Panels(5).Appearance.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.MessageBoad.bmp"))
                UltraStatusBar1.Panels(5).Appearance.FontData.Name = "MS UI Gothic"
                UltraStatusBar1.Panels(5).Appearance.FontData.SizeInPoints = 9
                UltraStatusBar1.Panels(5).Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                UltraStatusBar1.Panels(5).Width = 65
                UltraStatusBar1.Panels(5).Visible = True

                ' The first message-board fetch happens here. It seeds svMessage, so the minute
                ' poll restarts the marquee only on a later change.
                Dim fwk As FormBase = Me.ParentForm
                Dim gw As New Jalnorex.Pap05.Framework.UI.ServiceGateway.FwkMessageBoardLogicGW
                str = gw.GetDataForStatusBar(fwk.UserContext)
                UltraStatusBar1.Panels(0).Text = str
                UltraStatusBar1.Panels(0).MarqueeInfo.Start()
                svMessage = str
                '伝言板、リモートメンテナンス、JalnorexIcon、緊急のお知らせ、ステータスの文字削除
                If Me.Height < 11 Then
                    UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Transparent
                    UltraStatusBar1.Panels(5).Visible = False
                    UltraStatusBar1.Panels(6).Visible = False
                    UltraStatusBar1.Panels(7).Visible = False
                End If
            End If

            '■■2012/11/07 ステータスバーのクラウド表示  Start
            'クラウドで起動の場合、ユーザコントロールにてEssamIconとサインイングループ名を表示する
            If AccessController.Instance.isCloud Then
                'ステータスバーのユーザコントロールのクラウド設定(表示)
                If m_MyParentForm.Width < 1024 Then
                    ' Cloud layout needs a parent at least 1024 pixels wide and a bar at least 11
                    ' pixels high. Both early exits also skip the RefreshJuyoInfo call at the end.
                    Exit Sub
                End If
                'Start 2013/07/18　激的画面再設計
                If Me.Height < 11 Then
                    Exit Sub
                End If
                'End 2013/07/18　激的画面再設計

                UltraStatusBar1.Panels(0).Text = String.Format("{0}のデータを使用中", m_LoginGroupName)
                UltraStatusBar1.Panels(0).Appearance.FontData.SizeInPoints = 9.75
                UltraStatusBar1.Panels(0).Appearance.FontData.Name = "MS UI Gothic"
                Dim pic As New System.Windows.Forms.PictureBox
                pic.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.ePAPCloud_StatusBar.BMP"))
                pic.SizeMode = PictureBoxSizeMode.StretchImage
                UltraStatusBar1.Panels(7).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.ControlContainer
                UltraStatusBar1.Panels(7).Width = 65
                UltraStatusBar1.Panels(7).Control = pic
                UltraStatusBar1.Panels(7).Visible = True
            End If

            ' Reached after the remote or plain layout, and after the cloud layout when neither of
            ' its exits was taken.
            RefreshJuyoInfo()
        Catch ex As Exception
        End Try
    End Sub

    '画面の幅と高さがステータスバー上で文字を表示する制限以下とならない画面をチェックする
    Private Function IsMatchFormChangedHeight(formClassName As String) As Boolean
        ' Compares the trimmed form Name against a fixed list; any name not listed returns False.
        Dim retFlg As Boolean = False

        Select Case formClassName.Trim
            Case "frmHtsJigyoshoInfoInyo", "frmHtsGskInyo"
                retFlg = True
            Case "frmCmmUserPasswordSettei"
                retFlg = True
            Case "frmZaiXBRLMapping"
                retFlg = True
            Case Else
                retFlg = False
        End Select

        Return retFlg
    End Function

    Private Sub Display_Marquee(ByVal isDisplay As Boolean)
        Try
            ' The marquee and its polling exist only in remote mode. Elsewhere the call does
            ' nothing, although StatusPanelLoad has already stored marqueeStatus.
            If Not AccessController.Instance.isRemote Then Exit Sub

            Select Case isDisplay
                Case True
                    ' The timer is created once and reused, so repeated calls only restart it.
                    If MessageTimer Is Nothing Then
                        Me.MessageTimer = New System.Timers.Timer(60 * 1000)
                        Me.MessageTimer.AutoReset = True
                        Me.MessageTimer.SynchronizingObject = Me
                    End If

                    '伝言板の取り込みも一分おきにしておく
                    Me.MessageTimer.Start()

                    '起動中の処理により伝言板の文字が赤になる可能性があるため毎回設定する点に注意
                    UltraStatusBar1.Panels(0).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Marquee
                    UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Red
                    ' Shows the last fetched message rather than the empty text just assigned;
                    ' before the first fetch svMessage is still Nothing.
                    UltraStatusBar1.Panels(0).Text = svMessage
                    Me.UltraStatusBar1.Panels(0).MarqueeInfo.MarqueeStyle = Infragistics.Win.UltraWinStatusBar.MarqueeStyle.Continuous
                    Me.UltraStatusBar1.Panels(0).MarqueeInfo.MarqueeDirection = Direction.Left
                    Me.UltraStatusBar1.Panels(0).MarqueeInfo.IsActive = True
                    Me.UltraStatusBar1.Panels(0).MarqueeInfo.MarqueeScrollAmount = 3
                    Me.UltraStatusBar1.Panels(0).MarqueeInfo.Start()
                Case False
                    ' Turning off only stops the timer. It stays allocated for a later restart and
                    ' is released in the Disposed handler.
                    If Not MessageTimer Is Nothing Then
                        Me.MessageTimer.Stop()
                    End If
                    UltraStatusBar1.Panels(0).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Text
                    UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Black
            End Select
        Catch ex As Exception
            '失敗しても何もしない
        End Try
    End Sub

    Private Sub formActivate(sender As Object, e As EventArgs) Handles m_MyParentForm.Activated
        Try
            ' Runs each time the parent gains focus. While the marquee is on in remote mode, the
            ' load-time width decides whether the message and panels 5 to 7 are shown. A bar under
            ' 11 pixels exits before showing them and so also skips RefreshJuyoInfo.
            If AccessController.Instance.isRemote And marqueeStatus Then

                If loadSize.Width < 830 Then
                    'サイズの幅より小さい場合、伝言了きな領域得の最新の件名非表示
                    UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Transparent
                    UltraStatusBar1.Panels(5).Visible = False
                    UltraStatusBar1.Panels(6).Visible = False
                    UltraStatusBar1.Panels(7).Visible = False
                Else
                    If Me.Height < 11 Then
                        Exit Sub
                    End If
                    '最新の件名を表示するとき
                    UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Red
                    UltraStatusBar1.Panels(5).Visible = True
                    UltraStatusBar1.Panels(6).Visible = True
                    UltraStatusBar1.Panels(7).Visible = True
                End If
            End If
            ' Returning to a form updates its urgent notice without waiting for the minute timer.
            RefreshJuyoInfo()

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Caution, ex.ToString)
        End Try
    End Sub

    Private Sub formDeactivate(sender As Object, e As EventArgs) Handles m_MyParentForm.Deactivate
        Try
            If AccessController.Instance.isRemote And marqueeStatus Then
                ' Hides the scrolling text while the parent is inactive; formActivate turns it red
                ' again when the form is activated.
                UltraStatusBar1.Panels(0).Appearance.ForeColor = Color.Transparent
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 緊急のお知らせを更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshJuyoInfo()
        '20210728 高さが小さすぎたら非表示
        If Me.Height < 18 Then
            ' Bars under 18 pixels high leave panel 4 as it is.
            Exit Sub
        End If
        ' Width limits use the load-time snapshot: remote mode needs 830 pixels, other modes 1010.
        ' For example, a 1000-pixel form updates the notice in remote mode but not otherwise.
        If AccessController.Instance.isRemote Then
            If loadSize.Width < 830 Then

                Exit Sub
            End If
        Else
            If loadSize.Width < 1010 Then

                Exit Sub
            End If
        End If

        ' CheckJuyo decides the panel. None turns it back into an empty text panel without an
        ' icon. Any other status makes it a button labelled as an urgent notice, with one icon for
        ' TodaySystemShogai, another for Today, and no icon for other statuses.
        Dim juyoStatus As JuyoInfoWatcher.JuyoStatus = JuyoInfoWatcher.Instance.CheckJuyo()
        If juyoStatus = JuyoInfoWatcher.JuyoStatus.None Then
            'ステータスバーの緊急のお知らせ設定(非表示)
            UltraStatusBar1.Panels(4).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Text
            UltraStatusBar1.Panels(4).Text = ""

            'icon非表示
            UltraStatusBar1.Panels(4).Appearance.Image = Nothing

        Else
            'ステータスバーの緊急のお知らせ設定(表示)
            UltraStatusBar1.Panels(4).Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
            UltraStatusBar1.Panels(4).Text = "緊急のお知らせ"

            ' The previous icon is captured before the new one is assigned and disposed
            ' afterwards, so each refresh releases the old Bitmap instead of leaving it allocated.
            Dim oldImage As Image = TryCast(UltraStatusBar1.Panels(4).Appearance.Image, Image)
            If juyoStatus = JuyoInfoWatcher.JuyoStatus.TodaySystemShogai Then
                'iconを表示
                UltraStatusBar1.Panels(4).Appearance.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.JuyoIcon1.png"))
            ElseIf juyoStatus = JuyoInfoWatcher.JuyoStatus.Today Then
                'iconを表示
                UltraStatusBar1.Panels(4).Appearance.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.JuyoIcon2.png"))
            Else
                'icon非表示
                UltraStatusBar1.Panels(4).Appearance.Image = Nothing
            End If
            If oldImage IsNot Nothing Then
                oldImage.Dispose()
            End If
            UltraStatusBar1.Panels(4).Appearance.FontData.Name = "MS UI Gothic"
            UltraStatusBar1.Panels(4).Appearance.FontData.SizeInPoints = 9
            UltraStatusBar1.Panels(4).Appearance.TextHAlign = Infragistics.Win.HAlign.Center
        End If
    End Sub
End Class
