' Shows a modal progress window on a background thread while the caller keeps working on its own
' thread. JalnorexProgressDialog is the class callers use: its properties are kept in fields until
' Show starts a thread whose Run method builds a JalnorexProgressForm, copies those values onto
' it, centres it over an optional owner and calls ShowDialog, and Show waits until the form is
' activated or shown. After that, the dialog's setters pass values to the form's Friend
' properties, whose helpers move the work to the form's thread through Invoke. The form runs in
' one of three modes: a bar moved by the caller, a bar moved by a timer that keeps looping, or an
' animated image with the message painted beside it. Close, Dispose and the owner's events end the
' dialog, and the Cancel button disables itself, stops the timer and raises Cancel.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' Each Friend property stores its value in a field and then calls a Set helper. The helper writes
''' the value to the controls, going through Invoke when it is called off the form's thread.
''' </summary>
Public Class JalnorexProgressForm

#Region " プロパティ "
    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the form's UI thread. Load starts it only when
    ''' UseTimer is set, and Closed, DoCancel and myDispose stop it.
    ''' </summary>
    Friend WithEvents LoopTime As New Timer
    Private m_UseTimer As Boolean = False       'タイマーを使用するか
    Private m_UseWaitMessage As Boolean = False '待機メッセージを使用するか
    Private m_ownerForm As Form                 '親フォーム
    ''' <summary>
    ''' When False, the Closed handler leaves the bar at its maximum for one second before the form
    ''' is disposed.
    ''' </summary>
    Private m_NotClosedSleep As Boolean = False 'プログレスバーの完了後フォームを閉じるまでのスリープを無効にする
    ''' <summary>
    ''' Set only in wait-message mode. It stays Nothing otherwise, and ImageDispose checks for that.
    ''' </summary>
    Private bmpAnime As Bitmap                  'アニメーション画像格納変数
#End Region

#Region " 子プロパティ公開 "
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown. If both this and
    ''' UseWaitMessage are True, the timer mode wins.
    ''' </summary>
    Public Property UseTimer() As Boolean
        Get
            Return Me.m_UseTimer
        End Get
        Set(ByVal Value As Boolean)
            Me.m_UseTimer = Value
        End Set
    End Property
    Public Property UseWaitMessage() As Boolean
        Get
            Return Me.m_UseWaitMessage
        End Get
        Set(ByVal Value As Boolean)
            Me.m_UseWaitMessage = Value
        End Set
    End Property
    Public Property ownerForm() As Form
        Get
            Return Me.m_ownerForm
        End Get
        Set(ByVal Value As Form)
            Me.m_ownerForm = Value
        End Set
    End Property
    Public Property NotClosedSleep() As Boolean
        Get
            Return Me.m_NotClosedSleep
        End Get
        Set(ByVal Value As Boolean)
            Me.m_NotClosedSleep = Value
        End Set
    End Property
#End Region

#Region " 公開プロパティ "
    Private m_minimum As Integer = 0
    ''' <summary>
    ''' No check against maximum is made here. Run sets minimum before maximum and value so that the
    ''' value is clamped against the final range.
    ''' </summary>
    Friend Property minimum() As Integer
        Get
            Return Me.m_minimum
        End Get
        Set(ByVal Value As Integer)
            Me.m_minimum = Value
            Me.SetProgressMinimum()
        End Set
    End Property
    Private m_maximum As Integer = 100
    ''' <summary>
    ''' Also fills the total-page label when IsShowMaxPage is already True, so that flag has to be
    ''' set first.
    ''' </summary>
    Friend Property maximum() As Integer
        Get
            Return Me.m_maximum
        End Get
        Set(ByVal Value As Integer)
            Me.m_maximum = Value
            Me.SetProgressMaximun()
        End Set
    End Property
    Private m_value As Integer = 0
    ''' <summary>
    ''' SetProgressValue clamps the value to maximum and writes the result back to m_value, so the
    ''' getter returns the clamped figure. For example, with maximum 100, setting 150 gives 100.
    ''' Values below minimum are not clamped here.
    ''' </summary>
    Friend Property value() As Integer
        Get
            Return Me.m_value
        End Get
        Set(ByVal Value As Integer)
            Me.m_value = Value
            Me.SetProgressValue()
        End Set
    End Property
    Private m_title As String
    Friend Property title() As String
        Get
            Return Me.m_title
        End Get
        Set(ByVal Value As String)
            Me.m_title = Value
            Me.SetTitle()
        End Set
    End Property
    Private m_message As String
    Friend Property message() As String
        Get
            Return Me.m_message
        End Get
        Set(ByVal Value As String)
            Me.m_message = Value
            Me.SetMessage()
        End Set
    End Property
#End Region

#Region " その他 "
    '****************
    ' タイマー関係 *
    '****************
    Private Sub LoopTime_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoopTime.Tick

        ' Runs every 130 ms in timer mode. Each tick also sleeps 20–500 ms on the UI thread, so
        ' the real pace is slower and uneven.
        Dim iAddValue As Integer = 0                                        '1回のタイマーで増加する数値
        Dim iTempValue As Integer = 0                                       '最終的に変更する値
        Dim iMaxValue As Integer = Me.prgProgress.Maximum                   '最大値
        Dim iMinValue As Integer = Me.prgProgress.Minimum                   '最小値

        Dim rd As Random = New Random     '乱数作成
        Dim iAddTemp As Integer = 0       '増加する数値(テンポラリ)
        iAddValue = 0                     '初期化
        iTempValue = 0

        ' Sets the upper bound of the random step from 20% of the range. For 0–100 that is 20
        ' before rounding, so rd.Next returns a value from 0 to 19.
        iAddTemp = CInt(Library.Math.RoundUp((iMaxValue - iMinValue) * 0.2, 0))


        'タイマー実行毎にバーが進む値を設定
        iAddValue = rd.Next(iAddTemp)

        '最低1つは進まないとおかしいよね。
        If iAddValue < 1 Then
            ' For a range of 0–4, iAddTemp is at most 1 and rd.Next returns 0. Forcing 1 keeps the
            ' bar moving.
            iAddValue = 1
        End If

        '人間っぽさを上げるため、スリープかけちゃう。
        System.Threading.Thread.Sleep(rd.Next(20, 500))

        '変更する値を設定する
        iTempValue = Me.prgProgress.Value + iAddValue

        '準備した値をプログレスバーにセットします。
        If iTempValue < iMaxValue Then
            'タイマー実行時の値が最大値を超えなければ、そのまま適用
            Me.prgProgress.Value = iTempValue
        Else
            '超えたら、最大値に設定。一度描画を更新する（見た目の為）
            Me.prgProgress.Value = iMaxValue
            ' The UI thread is blocked during the next Sleep and would not paint, so Refresh draws
            ' the full bar first.
            Me.Refresh()
            '最大値まで設定したのを見せるのも不自然なので、最小値に戻す。
            'スリープは、描画更新完了を見せるための待ち
            System.Threading.Thread.Sleep(400)
            ' Wrapping back to minimum makes the bar loop until the timer is stopped.
            Me.prgProgress.Value = iMinValue
        End If
    End Sub

    '********************************
    ' フォーム読込＆閉じる＆破棄処理 *
    '********************************
    Private Sub JalnorexProgressForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Sets the whole window to 318x120, replacing any earlier size. The cancel-button layout
        ' below depends on this size.
        Me.Size = New Size(318, 120)

        ' UseCancel is read only here. With a cancel button, the bar stops 5 px short of it.
        ' Without one, the bar runs to the button's right edge.
        If Me.UseCancel Then
            Me.prgProgress.Width = CType((Me.btnCancel.Left - 5) - Me.prgProgress.Left, Integer)
            Me.btnCancel.Visible = True
        Else
            Me.prgProgress.Width = CType((Me.btnCancel.Left + Me.btnCancel.Width) - Me.prgProgress.Left, Integer)
            Me.btnCancel.Visible = False
        End If

        'タイマー仕様時
        If Me.m_UseTimer = True Then
            Me.LoopTime.Interval = 130
            Me.LoopTime.Start()

            '待機メッセージ仕様時
        ElseIf Me.m_UseWaitMessage = True Then


            ' The label is hidden, but the Paint handler still draws its Text as the message next
            ' to the animation.
            Me.lblProgress.Visible = False
            Me.prgProgress.Visible = False


            ' GIFアニメ仕様
            Me.SetStyle( _
                ControlStyles.AllPaintingInWmPaint _
                Or ControlStyles.UserPaint _
                Or ControlStyles.DoubleBuffer,
                True)
            ' The custom paint styles and this handler are set up only in wait-message mode.
            ' ImageDispose removes the handler again.
            AddHandler Me.Paint, AddressOf JalnorexProgressForm_Paint

            Dim asm As Reflection.Assembly = Me.GetType.Assembly
            ' Loads the animation from an embedded resource in this assembly by its full manifest
            ' name. A renamed or moved resource breaks this lookup.
            bmpAnime = New Bitmap(asm.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.Haguruma.gif"))

            'アニメーションスタート
            ImageAnimator.Animate( _
                bmpAnime, _
                AddressOf Image_FrameChanged)
        End If
    End Sub

    ''' <summary>
    ''' Runs after the form has closed. It shows the bar at maximum, stops the timer and the
    ''' animation, pauses one second unless NotClosedSleep is set, resets the bar and then disposes
    ''' the form. Run later checks IsDisposed so it does not dispose the form a second time.
    ''' </summary>
    Private Sub JalnorexProgressForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        '最大方向に動かした上で閉じましょう
        Me.prgProgress.Value = Me.prgProgress.Maximum               '最大値ドーン
        Me.Refresh()                                                '描画更新
        Me.LoopTime.Stop()                                          'タイマー停止
        Me.ImageDispose()                                           'アニメーション解放
        If Me.m_NotClosedSleep = False Then
            System.Threading.Thread.Sleep(1000)                  '閉じる寸前にスリープをかます。
        End If
        Me.prgProgress.Value = Me.prgProgress.Minimum                  '最小値ドーン
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Covers disposal that bypasses Closed, such as myDispose. ImageDispose is a no-op when Closed
    ''' has already released the image.
    ''' </summary>
    Private Sub JalnorexProgressForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Me.ImageDispose()
    End Sub

    '***************
    ' フォーム操作 *
    '***************
    Private Sub ImageDispose()
        ' Clearing bmpAnime below makes repeated calls from Closed and Disposed do nothing.
        If Not bmpAnime Is Nothing Then
            ' A new delegate for the same method and instance matches the one added in Load, so
            ' RemoveHandler detaches it.
            RemoveHandler Me.Paint, New PaintEventHandler(AddressOf JalnorexProgressForm_Paint)
            ' The animator is stopped before the bitmap is disposed, so no later frame callback
            ' refers to a freed image.
            ImageAnimator.StopAnimate(bmpAnime, New EventHandler(AddressOf Image_FrameChanged))
            bmpAnime.Dispose()
            bmpAnime = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Called by the dialog's Close before DoClose. Dropping the owner, the border and the size
    ''' makes the window vanish at once, even though Closed may still pause for a second.
    ''' </summary>
    Public Sub BeforeClose()
        ' Invoke runs the same method on the form's thread and blocks the caller until it
        ' finishes. The same pattern is used by every marshalling helper below.
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf BeforeClose))
        Else
            Me.Owner = Nothing
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            Me.Height = 0
            Me.Width = 0
        End If
    End Sub

    ''' <summary>
    ''' The dialog's Dispose uses this. It stops and releases the timer and then disposes the form
    ''' on the form's own thread.
    ''' </summary>
    Public Sub myDispose()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf myDispose))
        Else
            Me.LoopTime.Stop()
            Me.LoopTime.Dispose()
            Me.Dispose()
        End If
    End Sub

#Region " 実質的「WaitMessage」メソッド "
    ''' <summary>
    ''' Invalidates the whole form on each frame change, so the Paint handler redraws with the next
    ''' frame.
    ''' </summary>
    Private Sub Image_FrameChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.Invalidate()
    End Sub
#End Region

#Region " 実質的「WaitMessage」メソッド "
    ''' <summary>
    ''' Draws the current frame 30 px from the left edge and the message 5 px to its right, both
    ''' centred vertically. The text wraps within the remaining width. For example, with a client
    ''' height of 81 and an image 32 high, the top is CInt(24.5), which rounds to the even 24.
    ''' </summary>
    Private Sub JalnorexProgressForm_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.PixelOffsetMode = PixelOffsetMode.Half
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' Advances bmpAnime to the frame that is due, so DrawImage shows the current frame rather
        ' than the first one.
        ImageAnimator.UpdateFrames(bmpAnime)

        '画像ファイルを表示する位置を指定して、レクタングルオブジェクトを作成する
        'この場合の表示位置は、フォームの左端と垂直方向の中央
        Dim r As New Rectangle( _
            30, _
            CInt((Me.ClientSize.Height - Me.bmpAnime.Height) / 2), _
            Me.bmpAnime.Width, _
            Me.bmpAnime.Height)

        ' A new font is created on every paint and disposed at the end of the handler.
        g.DrawImage(Me.bmpAnime, r)

        '表示するテキスト
        Dim str As String = Me.lblProgress.Text
        '表示フォント
        Dim ft As New Font("MS UI Gothic", 11.0F, FontStyle.Regular)
        'テキスト情報の表示開始位置（横方向）
        Dim iLeft As Integer = r.Left + r.Width + 5
        'テキスト情報の表示サイズを計測
        Dim sz As SizeF = g.MeasureString(str, ft, New SizeF(Me.ClientSize.Width - iLeft, Me.ClientSize.Height))
        'テキスト情報を表示する四角い範囲を指定（垂直方向の中央）
        Dim rct As New RectangleF(iLeft, CInt((Me.ClientSize.Height - sz.Height) / 2), sz.Width, sz.Height)
        'テキスト情報を表示
        g.DrawString(str, ft, Brushes.Black, rct)

        'フォント情報解放
        ft.Dispose()
    End Sub

#End Region

#End Region

#Region " - 公開メソッド - "
    ''' <summary>
    ''' Each Set helper reads its field when it runs on the UI thread. That is why Invoke needs no
    ''' arguments: the property setter has already stored the value.
    ''' </summary>
    Private Sub SetProgressMinimum()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf SetProgressMinimum))
        Else
            Me.prgProgress.Minimum = Me.m_minimum
        End If
    End Sub
    ''' <summary>
    ''' For example, a maximum of 1234 is shown as "1,234" pages. The label is only made visible
    ''' here and is not hidden again.
    ''' </summary>
    Private Sub SetProgressMaximun()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf SetProgressMaximun))
        Else
            Me.prgProgress.Maximum = Me.m_maximum
            If Me.IsShowMaxPage Then
                Me.lblMaxPage.Text = String.Format("総頁数：{0:#,###}頁", Me.m_maximum)
                If Not Me.lblMaxPage.Visible Then
                    Me.lblMaxPage.Visible = True
                End If
            End If
        End If
    End Sub
    Private Sub SetProgressValue()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf SetProgressValue))
        Else
            ' Clamping here keeps the control's Value within its Maximum.
            If Me.m_value > Me.m_maximum Then
                Me.m_value = Me.m_maximum
            End If
            Me.prgProgress.Value = Me.m_value
        End If
    End Sub
    Private Sub SetTitle()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf SetTitle))
        Else
            Me.Text = Me.m_title
        End If
    End Sub
    Private Sub SetMessage()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf SetMessage))
        Else
            Me.lblProgress.Text = Me.m_message
        End If
    End Sub
    ''' <summary>
    ''' Closing on the form's thread raises Closed, including its optional one-second pause.
    ''' </summary>
    Public Sub DoClose()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf DoClose))
        Else
            Me.Close()
        End If
    End Sub
#End Region

    Private _UseCancel As Boolean
    ''' <summary>
    ''' Read only in Load, which decides whether the cancel button is shown.
    ''' </summary>
    Friend Property UseCancel() As Boolean
        Get
            Return Me._UseCancel
        End Get
        Set(ByVal value As Boolean)
            Me._UseCancel = value
        End Set
    End Property

    ''' <summary>
    ''' Disabling the button stops any more Cancel events. The timer stops, so a looping bar freezes
    ''' at its current value, and Refresh repaints it right away.
    ''' </summary>
    Friend Sub DoCancel()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf DoCancel))
        Else

            Me.btnCancel.Enabled = False
            Me.LoopTime.Stop()
            Me.Refresh()
        End If
    End Sub

    Private _IsShowMaxPage As Boolean = False
    Public Property IsShowMaxPage() As Boolean
        Get
            Return Me._IsShowMaxPage
        End Get
        Set(ByVal value As Boolean)
            Me._IsShowMaxPage = value
        End Set
    End Property

    ''' <summary>
    ''' WinForms reads CreateParams when the window handle is created, so the class style applies to
    ''' every handle this form gets.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            'ウィンドウメニューの「閉じる」を無効にする (CS_NOCLOSE)
            cp.ClassStyle = cp.ClassStyle Or CInt(&H200)
            Return cp
        End Get

    End Property

End Class

#Region " ■プログレスダイアログクラス "
''' <summary>
''' Settings are buffered until Show. Each Show creates a new thread and a new form, and the
''' caller-side setters forward values only while that form exists and is not disposed.
''' </summary>
Public Class JalnorexProgressDialog
    Implements IDisposable

#Region " - フィールド - "
    ''' <summary>
    ''' Created on the dialog thread in Run. Close, Dispose and the owner handlers set it to Nothing
    ''' from other threads.
    ''' </summary>
    Private form As JalnorexProgressForm                 '進捗ダイアログ
    ''' <summary>
    ''' Created unsignalled in each Show and set by form_Activated. Show's WaitOne depends on it.
    ''' </summary>
    Private startEvent As System.Threading.ManualResetEvent     'ダイアログの起動待ち
    ''' <summary>
    ''' Show throws while this is True. Close clears it, so Show can run again after Close.
    ''' </summary>
    Private showed As Boolean = False           'ダイアログの表示済みフラグ

    Private ownerForm As System.Windows.Forms.Form  '親フォーム
    ''' <summary>
    ''' Kept so that Run removes the same delegate instance it added.
    ''' </summary>
    Private ownerClosedHandler As FormClosedEventHandler

    ''' <summary>
    ''' A background thread, so it does not keep the process alive.
    ''' </summary>
    Private thread As System.Threading.Thread       'ダイアログを表示するスレッド
#End Region

#Region " - イベントプロパティ - "
    '****************************
    ' イベントプロパティ宣言   *
    '****************************
    Public Event Cancel()          '処理中止イベント
#End Region

#Region " - プロパティ宣言 - "
    Private m_NotClosedSleep As Boolean = False 'プログレスバーの完了後フォームを閉じるまでのスリープを無効にする
#End Region

#Region " - プロパティ - "

    Public Property NotClosedSleep() As Boolean
        Get
            Return Me.m_NotClosedSleep
        End Get
        Set(ByVal Value As Boolean)
            Me.m_NotClosedSleep = Value
        End Set
    End Property

    '**********************
    ' ダイアログタイトル *
    '**********************

    Private _title As String = "進行状況"

    ''' <summary>
    ''' Before Show, or after the form is gone, the value is only stored. Run copies it to
    ''' form.Text.
    ''' </summary>
    Public Property Title() As String
        Get
            Return Me._title
        End Get
        Set(ByVal Value As String)
            Me._title = Value
            If form Is Nothing Then Return
            If form.IsDisposed Then Return
            Me.form.title = Me._title
        End Set
    End Property

    '******************
    ' プログレス最小 *
    '******************
    Private _minimum As Integer = 0

    ''' <summary>
    ''' Also resets Value to the new minimum. For example, setting Minimum to 10 makes Value 10 as
    ''' well.
    ''' </summary>
    Public Property Minimum() As Integer
        Get
            Return Me._minimum
        End Get
        Set(ByVal Value As Integer)
            Me._minimum = Value
            Me._value = Value
            If form Is Nothing Then Return
            If form.IsDisposed Then Return
            Me.form.minimum = Me._minimum
            Me.form.value = Me._value
        End Set
    End Property

    '******************
    ' プログレス最大 *
    '******************
    Private _maximum As Integer = 100

    Public Property Maximum() As Integer
        Get
            Return Me._maximum
        End Get
        Set(ByVal Value As Integer)
            Me._maximum = Value
            If form Is Nothing Then Return
            If form.IsDisposed Then Return
            Me.form.maximum = Me._maximum
        End Set
    End Property

    '******************
    ' プログレス現在 *
    '******************
    Private _value As Integer = 0

    ''' <summary>
    ''' Reads back form.value so the stored value reflects clamping. For example, with Maximum 100,
    ''' setting 120 stores 100. Before Show, no clamping happens here.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return Me._value
        End Get
        Set(ByVal Value As Integer)
            Me._value = Value
            If form Is Nothing Then Return
            If form.IsDisposed Then Return
            Me.form.value = Value
            Me._value = Me.form.value
        End Set
    End Property

    '**************************
    ' プログレスダイアログ *
    '**************************

    Private _message As String = ""

    Public Property Message() As String
        Get
            Return Me._message
        End Get
        Set(ByVal Value As String)
            Me._message = Value
            If form Is Nothing Then Return
            If form.IsDisposed Then Return
            form.message = Me._message
        End Set
    End Property

    '****************
    ' タイマー関係 *
    '****************
    Private m_UseTimer As Boolean = False       'タイマーを使用するか
    ''' <summary>
    ''' Like UseWaitMessage, TextVisible, Style, TopMost, UseCancel and IsShowMaxPage, this is read
    ''' only in Run, so it must be set before Show to take effect.
    ''' </summary>
    Public Property UseTimer() As Boolean
        Get
            Return Me.m_UseTimer
        End Get
        Set(ByVal Value As Boolean)
            Me.m_UseTimer = Value
        End Set
    End Property

    Private m_UseWaitMessage As Boolean = False '待機メッセージを使用するか
    Public Property UseWaitMessage() As Boolean
        Get
            Return Me.m_UseWaitMessage
        End Get
        Set(ByVal Value As Boolean)
            Me.m_UseWaitMessage = Value
        End Set
    End Property


    '********************
    ' プログレス表示様式 *
    '********************
    Private m_Style As Infragistics.Win.UltraWinProgressBar.ProgressBarStyle = 0

    Private m_TextVisible As Boolean = False
    Public Property TextVisible() As Boolean
        Get
            Return Me.m_TextVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_TextVisible = Value
        End Set
    End Property



    Public Property Style() As Infragistics.Win.UltraWinProgressBar.ProgressBarStyle
        Get
            Return Me.m_Style
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinProgressBar.ProgressBarStyle)
            Me.m_Style = Value
        End Set
    End Property

    '****************
    ' プログレス最前面 *
    '****************
    Private m_TopMost As Boolean = False
    Public Property TopMost() As Boolean
        Get
            Return Me.m_TopMost
        End Get
        Set(ByVal Value As Boolean)
            Me.m_TopMost = Value
        End Set
    End Property

    Private _UseCancel As Boolean = False
    Public Property UseCancel() As Boolean
        Get
            Return Me._UseCancel
        End Get
        Set(ByVal value As Boolean)
            Me._UseCancel = value
        End Set
    End Property

    Private _IsShowMaxPage As Boolean = False
    Public Property IsShowMaxPage() As Boolean
        Get
            Return Me._IsShowMaxPage
        End Get
        Set(ByVal value As Boolean)
            Me._IsShowMaxPage = value
        End Set
    End Property


#End Region

#Region " - 公開メソッド（起動・終了） - "
    ''' <summary>
    ''' An owner that is itself a progress form is dropped, so no centring or owner hooks are set
    ''' for it.
    ''' </summary>
    Public Sub Show(ByVal owner As System.Windows.Forms.Form)
        If Not owner Is Nothing Then
            If TypeOf owner Is JalnorexProgressForm Then owner = Nothing
        End If

        If Me.showed Then
            Throw New Exception("ダイアログは一度表示されています。")
        End If
        Me.showed = True

        ' A new event each time, so each Show waits for its own form.
        Me.startEvent = New System.Threading.ManualResetEvent(False)

        Me.ownerForm = owner

        Me.thread = New System.Threading.Thread(AddressOf Me.Run)
        Me.thread.IsBackground = True
        Me.thread.ApartmentState = System.Threading.ApartmentState.MTA
        Me.thread.Start()

        ' Blocks the caller until form_Activated sets the event, on the form's first activation or
        ' display (an X display without a window manager activates no window).
        Me.startEvent.WaitOne()
    End Sub

    ''' <summary>
    ''' Same as passing no owner: the form is shown without centring and without owner hooks.
    ''' </summary>
    Public Sub Show()
        '　互換性
        Show(Nothing)
    End Sub

#Region " - メソッド（ダイアログ表示） - "
    ''' <summary>
    ''' Runs on the dialog thread. ShowDialog pumps messages here until the form closes, and then
    ''' the cleanup below runs on the same thread.
    ''' </summary>
    Private Sub Run()
        Me.form = New JalnorexProgressForm()
        ' Activated and Shown both call form_Activated, so the waiting Show is released whichever
        ' event comes first. Setting the event twice does no harm.
        AddHandler form.Activated, AddressOf form_Activated
        AddHandler form.Shown, AddressOf form_Activated
        AddHandler form.btnCancel.Click, AddressOf btnCancel_Click

        '初期値
        form.Text = Me._title
        form.UseTimer = Me.m_UseTimer
        form.UseWaitMessage = Me.m_UseWaitMessage
        ' Minimum, then maximum, then value, so the value is clamped against the final range.
        Me.form.minimum = Me._minimum
        ' IsShowMaxPage goes in before maximum so that the maximum setter fills the page label.
        Me.form.IsShowMaxPage = Me.IsShowMaxPage
        Me.form.maximum = Me._maximum
        Me.form.value = Me._value
        Me.form.prgProgress.Style = Me.m_Style
        Me.form.prgProgress.TextVisible = Me.m_TextVisible
        Me.form.message = Me._message
        Me.form.ownerForm = Me.ownerForm
        Me.form.NotClosedSleep = Me.m_NotClosedSleep
        Me.form.TopMost = Me.m_TopMost
        Me.form.UseCancel = Me.UseCancel
        Me.form.IsShowMaxPage = Me.IsShowMaxPage


        ' The owner raises its events on its own thread, so the handlers go through DoClose's
        ' Invoke.
        If Not Me.ownerForm Is Nothing Then
            AddHandler ownerForm.Activated, AddressOf Me.ownerForm_Activated
            ownerClosedHandler = New FormClosedEventHandler(AddressOf Me.ownerForm_Closed)
            AddHandler ownerForm.FormClosed, ownerClosedHandler
            ' ProgressFormの位置の指定を行う  
            form.StartPosition = FormStartPosition.Manual
            ' form.Width here is the size before Load resizes the form to 318x120. For example, an
            ' owner at Left 100 and Width 800 with a 300-wide form gives 100 + 500 \ 2 = 350.
            form.Left = Me.ownerForm.Left + (Me.ownerForm.Width - form.Width) \ 2
            form.Top = Me.ownerForm.Top + (Me.ownerForm.Height - form.Height) \ 2
            form.ShowDialog()
        Else
            form.ShowDialog()
        End If

        ' A local copy is used because other threads may set Me.form to Nothing while this runs.
        Dim dialogForm As JalnorexProgressForm = Me.form
        If Not dialogForm Is Nothing Then
            If Not dialogForm.IsDisposed Then dialogForm.Dispose()
        End If

        ' Owner hooks are removed only while the owner exists. ExitThread then ends this thread's
        ' message loop.
        If Not Me.ownerForm Is Nothing Then
            If Not Me.ownerForm.IsDisposed Then
                RemoveHandler Me.ownerForm.Activated, AddressOf Me.ownerForm_Activated
                RemoveHandler ownerForm.FormClosed, ownerClosedHandler
            End If
        End If

        ' 30分ぐらい罠にハマった･･･
        System.Windows.Forms.Application.ExitThread()

    End Sub

#End Region

#Region " - 終了処理 - "
    ''' <summary>
    ''' Acts once per Show. With NotClosedSleep set, the form is only shrunk by BeforeClose and left
    ''' open until the owner is activated or closed, when the owner handlers close it.
    ''' </summary>
    Public Sub Close()
        If Me.showed = False Then Return
        Me.showed = False

        If Me.form Is Nothing Then Return

        If Me.form.IsDisposed Then
            Return
        End If
        ' Unhooked first so that a click during closing does not raise Cancel.
        RemoveHandler form.btnCancel.Click, AddressOf btnCancel_Click
        Me.form.BeforeClose()
        If Me.m_NotClosedSleep = False Then
            Me.form.DoClose()
            Me.form = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Disposes the form on its own thread and then activates the owner again, since focus had been
    ''' on the dialog.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Me.form Is Nothing Then
            If Not Me.form.IsDisposed Then
                Me.form.myDispose()
                If Not Me.ownerForm Is Nothing Then
                    If Not Me.ownerForm.IsDisposed Then
                        ' ここで親画面をActiveに
                        OwnerFormActive()
                    End If
                End If
            End If
            Me.form = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Activate is run on the owner's thread, using the same Invoke pattern as the form.
    ''' </summary>
    Private Sub OwnerFormActive()
        If ownerForm.InvokeRequired Then
            ownerForm.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf OwnerFormActive))
        Else
            ownerForm.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Only the Activated handler is removed. The Shown handler stays, and Shown is raised once per
    ''' form.
    ''' </summary>
    Private Sub form_Activated(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler Me.form.Activated, New EventHandler(AddressOf Me.form_Activated)
        ' Threadが生きてる間はロックすると思ってる．
        Me.startEvent.Set()
    End Sub

    ''' <summary>
    ''' Completes the delayed close used with NotClosedSleep once the owner gets focus back.
    ''' </summary>
    Private Sub ownerForm_Activated(ByVal sender As Object, ByVal e As EventArgs)
        If Me.m_NotClosedSleep Then
            If Not Me.form Is Nothing Then
                Me.form.DoClose()
                Me.form = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same delayed close, triggered when the owner closes.
    ''' </summary>
    Private Sub ownerForm_Closed(ByVal sender As Object, ByVal e As EventArgs)
        If Me.m_NotClosedSleep Then
            If Not Me.form Is Nothing Then
                Me.form.DoClose()
                Me.form = Nothing
            End If
        End If
    End Sub

#End Region


#End Region

#Region " - 中止処理 - "

    ''' <summary>
    ''' Runs on the form's thread. Any exception from DoCancel or from a Cancel subscriber is caught
    ''' and discarded.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.form.DoCancel()
            RaiseEvent Cancel()
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
#End Region
