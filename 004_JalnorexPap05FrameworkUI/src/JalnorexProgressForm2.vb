' A progress dialog form that the code running a long operation shows and checks while it works.
' Pressing the cancel button does not stop anything by itself: it sets IsCancel, disables the
' button and changes the label text, so the running work has to read IsCancel and end on its own.
' When the form closes, the bar is filled and repainted, held for one second unless NotClosedSleep
' is True, and then reset to its minimum. BeforeClose detaches and shrinks the window ahead of
' closing, and myDispose hands disposal to the form's Dispose.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Library.Message

Public Class JalnorexProgressForm2
    Inherits System.Windows.Forms.Form

    '**************************************************************************************************************
    ' フィールド変数定義
    '**************************************************************************************************************
    Private _ownerForm As System.Windows.Forms.Form = Nothing                  ' オーナーフォーム
    ''' <summary>
    ''' When True, the Closed handler skips its one-second pause. The default of False means every
    ''' close pauses unless a caller sets this first.
    ''' </summary>
    Private _NotClosedSleep As Boolean = False
    ''' <summary>
    ''' This is set only by the cancel button and is never cleared in this class, so a reused form
    ''' keeps reporting a cancel until a caller sets it back to False.
    ''' </summary>
    Private _IsCancel As Boolean = False

    '**************************************************************************************************************
    ' 外部アクセス用プロパティ定義
    '**************************************************************************************************************
#Region "プロパティ定義"

    '****************************************************************
    ' プロパティ    ：オーナーフォーム
    ' 機能      　　　　  :
    ' 戻り値        ：なし
    ' 機能説明      ：なし
    ' 備考          ：
    '
    '****************************************************************
    Public Property ownerForm() As System.Windows.Forms.Form
        Get
            ' This value is held apart from the form's own Owner property. BeforeClose clears
            ' Me.Owner but leaves this value as it is.
            Return _ownerForm
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            _ownerForm = Value
        End Set
    End Property

    Public Property NotClosedSleep() As Boolean
        Get
            ' The value is read once, inside the Closed handler, so it must be set before the form
            ' is closed for it to have any effect.
            Return _NotClosedSleep
        End Get
        Set(ByVal Value As Boolean)
            _NotClosedSleep = Value
        End Set
    End Property
    '****************************************************************
    ' プロパティ    ：画面越枠削除(0000004)
    ' 機能          ：Switching
    ' 戻り値        ：なし
    ' 機能説明      ：なし
    ' 備考          ：
    '
    '****************************************************************
    '--- (0000005)Switching -----

    Protected Overrides ReadOnly Property CreateParams() As _
      System.Windows.Forms.CreateParams
        Get
            ' CreateParams is read when the window handle is created, so this class-style bit must
            ' be added here. Changing it after the form is shown would not reach the existing
            ' window. The base parameters are kept, and only the one bit is ORed in.
            Dim param As System.Windows.Forms.CreateParams = _
               MyBase.CreateParams
            ' 閉じるボタンを無効にする
            param.ClassStyle = param.ClassStyle Or CInt(&H200)
            Return param
        End Get
    End Property
    '--- (0000005)Switching -----
    '-----------------------------------------------------------------
    ' プロパティ定義：IsCancel
    ' 内容          ：中断ボタンが押されたかどうか
    '-----------------------------------------------------------------
    Public Property IsCancel() As Boolean
        Get
            ' The code doing the work reads this to learn whether the user asked to stop. It stays
            ' False until the cancel button is pressed.
            Return _IsCancel
        End Get
        Set(ByVal Value As Boolean)
            _IsCancel = Value
        End Set
    End Property
#End Region

    '****************************************************************
    ' ユーザー定義イベントプロシージャ
    '****************************************************************
    '****************************************************************
    ' プロシージャ  ：Form_Load
    ' 機能          ： フォームのロード処理
    ' 引数          ：[INP] sender  ：FORMオブジェクト - イベントソース
    '             ：[INP] e       ：EventArgsオブジェクト
    ' 戻り値        ：なし
    ' 機能説明      ：
    ' 備考          ：
    '
    '****************************************************************
    Private Sub JalnorexProgressForm2_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles MyBase.Load
        '--- (0000001)Switching -----     '2013/06/17

        Me.Size = New System.Drawing.Size(360, 159)
        '--- (0000001)Switching -----     '2013/06/17

    End Sub

    '****************************************************************
    ' プロシージャ  ：btnCancel_Click
    ' 機能          ：中断ボタンの処理
    ' 引数          ：[INP] sender  ：オブジェクト - イベントソース
    '             ：[INP] e       ：EventArgsオブジェクト
    ' 戻り値        ：なし
    ' 機能説明      ：
    ' 備考          ：
    '
    '****************************************************************
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Disabling the button first prevents repeated clicks. The form does not close here;
        ' closing is left to whoever watches IsCancel.
        btnCancel.Enabled = False
        IsCancel = True
        '--- (0000001)Switching -----　　2013/05/22
        lblProgressValue.Text = "処理を中断しています．．．"
        '--- (0000001)Switching -----　　2013/05/22
    End Sub

    ''' <summary>
    ''' This runs after the window has closed. It forces the bar to Maximum, and Refresh repaints it
    ''' at once, so the full bar shows before the pause.
    ''' </summary>
    Private Sub JalnorexProgressForm2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        prgProgress.Value = prgProgress.Maximum
        Me.Refresh()
        '-----------------------------------------------------------------
        ' 編集領域
        '-----------------------------------------------------------------

        'TAG コメント削除-スタート----(1)④ 
        '※2012/08/24 : 
        'ProgressFormクローズ処理失敗により、また、ここにWaitを使われてるので
        'NotClosedSleep変数を追加し、パラメータにより、Waitのオン・オフを制御する
        If Not NotClosedSleep Then
            ' The sleep keeps the finished bar on screen for one second, but it blocks the calling
            ' UI thread for that time.
            System.Threading.Thread.Sleep(1000)
        End If
        'TAG コメント削除-エンド----(1)④ 

        prgProgress.Value = prgProgress.Minimum
        '-----------------------------------------------------------------
        ' 編集終了
        '  
    End Sub
    '****************************************************************
    ' プロシージャ  ：BeforeCloseプロシージャ
    ' 機能      　　　　  :　"処理中"のFORMを閉じる前にこのメソッドを呼んで下記の処理を行なう
    '                        １．オーナー解除、枠なし、サイズ０にする
    ' 引数          ：なし
    ' 戻り値        ：なし
    ' 機能説明      ：なし
    ' 備考          ：
    '
    '****************************************************************
    Public Sub BeforeClose()
        ' Clearing Owner detaches the dialog from its owner window. Removing the border and
        ' setting both sizes to zero then leaves nothing visible while the close completes.
        Me.Owner = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Height = 0
        Me.Width = 0
    End Sub

    '****************************************************************
    ' プロシージャ  ：myDisposeプロシージャ
    ' 機能      　　　　  :　Dispose処理が公開されてないので継承Formからの処理を代行する
    '                        ＦａｇｅからのCallのみを考慮し、
    '                        そのほかのCallは想定しない
    ' 引数          ：なし
    ' 戻り値        ：なし
    ' 機能説明      ：なし
    ' 備考          ：
    '
    '****************************************************************
    Public Sub myDispose()

        ' This only forwards to the form's Dispose. After the call, neither the form nor its
        ' controls may be used again.
        Me.Dispose()

    End Sub
End Class

#Region "変更履歴"
'***************************************************************************************
'  (0000001)                                                                2013/05/22
'***************************************************************************************
'''＋''-----------------------------------------------------------------------
''' 変 更 ： キャンセルボタンを押された際、文字表示の変更の依頼 
'''
''' 備  考 ： SIVF2 Version:1.3.3
'''''-----------------------------------------------------------------------

'***************************************************************************************
'  (0000002)                                                                2013/05/29
'***************************************************************************************
'''＋''-----------------------------------------------------------------------
''' 変 更 ： キャンセルボタンを押された際、文字表示の変更内容の反映                        
'''
''' 備  考 ： SIVF2 Version:1.3.4
'''''-----------------------------------------------------------------------

#End Region
