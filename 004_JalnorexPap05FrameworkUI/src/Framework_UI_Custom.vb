' Wraps the framework's input controls for use inside user controls, and runs a background watcher
' for important notices. In item-help mode, a mouse-down on any wrapper shows help for its parent
' instead of doing normal input, and the help menu enters that mode for the owning form.
' JuyoInfoWatcher is a lazily created shared instance: StartWatch starts a BackgroundWorker only
' when CanShowNews allows it. Each polling pass of that worker reports a fresh Information to
' ProgressChanged, which stores it in JuyoInfo and DwldNewsInfo for CheckJuyo to classify.
' UserContext and IsCloud must be set before StartWatch, because DoWork and CanShowNews read them.
' Dispose cancels the worker and discards the shared instance.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports GrapeCity.Win.Input
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Threading

Public Class JalnorexComboEditorForUserControl
    Inherits JalnorexComboEditor

    ''' <summary>
    ''' Picks which of the base editor's held colors GetHoldColor and SetHoldColor read or write.
    ''' </summary>
    Friend Enum ColorType
        ForeColor
        BackColor
        LiteralColor
    End Enum

    ''' <summary>
    ''' Backing store for ReadOnly; the setter compares against it so the spin and drop-down buttons
    ''' are toggled only on a real change.
    ''' </summary>
    Private m_ReadOnly As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' コントロールを読み込み専用モードにするかどうかを取得または設定します。
    ''' </summary>
    <Category("Jalnorex")> _
    <Description("コントロールを読み込み専用モードにするかどうかを取得または設定します。")> _
    <DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return Me.m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' Setting True while False disables Spin and DropDown; setting True again leaves them
            ' alone and only rewrites the field.
            If value <> Me.m_ReadOnly Then
                Me.Spin.Enabled = Not value
                Me.DropDown.Enabled = Not value
            End If

            Me.m_ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' In item-help mode the click shows help for the hosting Parent, and the base mouse handling
    ''' is skipped entirely.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    ''' <summary>
    ''' Puts the owning form into item-help mode, which requires Parent to be set and its form to be
    ''' a FormBase; help then targets the designated help control, or Parent when none is set.
    ''' </summary>
    Protected Overrides Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        HelpController.Instance.SetItemHelpMode(CType(Me.Parent.FindForm(), FormBase))

        If Me.GetHelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            HelpController.Instance.ShowItemHelp(Me.GetHelpControl)
        End If
    End Sub

    ''' <summary>
    ''' Lets assembly code read the base editor's held colors; a value outside the three cases
    ''' matches no branch and returns the default Color.
    ''' </summary>
    Friend Function GetHoldColor(ByVal t As ColorType) As Color
        Select Case t
            Case ColorType.BackColor
                Return Me.holdBackColor
            Case ColorType.ForeColor
                Return Me.holdForeColor
            Case ColorType.LiteralColor
                Return Me.holdLiteralColor
        End Select
    End Function

    ''' <summary>
    ''' A value outside the three cases stores nothing.
    ''' </summary>
    Friend Sub SetHoldColor(ByVal t As ColorType, ByVal value As Color)
        Select Case t
            Case ColorType.BackColor
                Me.holdBackColor = value
            Case ColorType.ForeColor
                Me.holdForeColor = value
            Case ColorType.LiteralColor
                Me.holdLiteralColor = value
        End Select
    End Sub

    Friend Function GetIsActived() As Boolean
        Return Me.IsActived
    End Function

    ''' <summary>
    ''' Cancelling every TextChanging while read-only blocks typed and pasted edits; the buttons are
    ''' disabled separately in the ReadOnly setter.
    ''' </summary>
    Private Sub JalnorexComboEditorForUserControl_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles MyBase.TextChanging
        If Me.m_ReadOnly = True Then
            e.Cancel = True
        End If
    End Sub

End Class

''' <summary>
''' Button wrapper with the same item-help routing for mouse-down and help menu as the combo editor.
''' </summary>
Public Class JalnorexButtonForUserControl
    Inherits JalnorexButton

    Public Sub New()
        MyBase.New()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        HelpController.Instance.SetItemHelpMode(CType(Me.Parent.FindForm(), FormBase))

        If Me.GetHelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            HelpController.Instance.ShowItemHelp(Me.GetHelpControl)
        End If

    End Sub

End Class

''' <summary>
''' Label wrapper routes only mouse-down, because it has no help menu override.
''' </summary>
Public Class JalnorexLabelForUserControl
    Inherits JalnorexLabel

    Public Sub New()
        MyBase.New()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

End Class

Public Class JalnorexResultTextEditorForUserControl
    Inherits JalnorexResultTextEditor

    Public Sub New()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        HelpController.Instance.SetItemHelpMode(CType(Me.Parent.FindForm(), FormBase))

        If Me.GetHelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            HelpController.Instance.ShowItemHelp(Me.GetHelpControl)
        End If

    End Sub

End Class

Public Class JalnorexTextEditorForUserControl
    Inherits JalnorexTextEditor

    Public Sub New()
        MyBase.New()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        HelpController.Instance.SetItemHelpMode(CType(Me.Parent.FindForm(), FormBase))

        If Me.GetHelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            HelpController.Instance.ShowItemHelp(Me.GetHelpControl)
        End If

    End Sub
End Class

''' <summary>
''' Text editor whose paste is taken over: Ctrl+V, Shift+Insert and the Paste menu raise MyPaste
''' instead of inserting, so a MyPaste handler must perform any paste itself.
''' </summary>
Public Class JalnorexTextEditorForUserControl2
    Inherits JalnorexTextEditor

    Friend Event MyPaste()

    Public Sub New()
        MyBase.New()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        HelpController.Instance.SetItemHelpMode(CType(Me.Parent.FindForm(), FormBase))

        If Me.GetHelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            HelpController.Instance.ShowItemHelp(Me.GetHelpControl)
        End If

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef message As Message, ByVal keyData As Keys) As Boolean
        ' Modifier bits are tested with masks, so extra modifiers still match; Ctrl+Shift+V has
        ' the Control bit and KeyCode V and counts as paste. Returning True marks the key handled,
        ' so the base paste never runs.
        If ((keyData And Keys.Control) = Keys.Control AndAlso (keyData And Keys.KeyCode) = Keys.V) OrElse ((keyData And Keys.Shift) = Keys.Shift AndAlso (keyData And Keys.KeyCode) = Keys.Insert) Then
            RaiseEvent MyPaste()
            Return True
        End If

        Return MyBase.ProcessCmdKey(message, keyData)
    End Function

    ''' <summary>
    ''' Raises MyPaste without calling the base handler, so the menu itself inserts nothing.
    ''' </summary>
    Protected Overrides Sub PasteMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Logger.Instance.WriteLine(LogLevel.Trace, "PasteMenu_Click")
        RaiseEvent MyPaste()

    End Sub

End Class

Public Class JalnorexCheckEditorForUserControl
    Inherits JalnorexCheckEditor

    Public Sub New()
        MyBase.New()

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        HelpController.Instance.SetItemHelpMode(CType(Me.Parent.FindForm(), FormBase))

        If Me.GetHelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me.Parent)
        Else
            HelpController.Instance.ShowItemHelp(Me.GetHelpControl)
        End If

    End Sub

End Class

''' <summary>
''' 最新の重要情報の判定
''' </summary>
''' <remarks></remarks>
Public Class JuyoInfoWatcher
    ''' <summary>
    ''' Created on first access to Instance and reset to Nothing by Dispose, so the next access
    ''' builds a watcher with empty properties.
    ''' </summary>
    Private Shared m_Instance As JuyoInfoWatcher
    ''' <summary>
    ''' WithEvents attaches DoWork and ProgressChanged when assigned; the field is Nothing until
    ''' StartWatch succeeds and again after Dispose.
    ''' </summary>
    Private WithEvents m_bgw As System.ComponentModel.BackgroundWorker


    ''' <summary>
    ''' 重要なお知らせ保持クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class Information
        ''' <summary>
        ''' 重要なお知らせ
        ''' </summary>
        Public Property JuyoInfo As InfoResultModel

        ''' <summary>
        ''' ダウンロードするお知らせ
        ''' </summary>
        Public Property DwldNewsInfo As NewsInfoResultData

    End Class

    Public Shared ReadOnly Property Instance() As JuyoInfoWatcher
        Get
            If m_Instance Is Nothing Then
                m_Instance = New JuyoInfoWatcher()
            End If

            Return m_Instance
        End Get
    End Property

    ''' <summary>
    ''' 重要なお知らせ
    ''' </summary>
    Public Property JuyoInfo As InfoResultModel

    ''' <summary>
    ''' ダウンロードするお知らせ
    ''' </summary>
    Public Property DwldNewsInfo As NewsInfoResultData


    ''' <summary>
    ''' Passed to both fetches on every pass and to the admin check in CanShowNews.
    ''' </summary>
    Public Property UserContext As UserContextData

    ''' <summary>
    ''' Chooses server identifier "2" over "1" and makes CanShowNews return True with no further
    ''' checks.
    ''' </summary>
    Public Property IsCloud As Boolean


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the interval once, then polls until the worker is cancelled. A registry change takes effect only when a
    ''' new worker is started.
    ''' </summary>
    Private Sub m_bgw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bgw.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        'デフォルトは10分間隔
        Dim interval As Integer = 600 * 1000
        ' The registry value is used as milliseconds by Thread.Sleep, so 300000 gives a
        ' five-minute pass; a zero result or any read exception keeps 600000.
        Try
            'レジストリに間隔が設定されていればそれを使用
            Dim n As Integer = NullReplace.NInt(RegUtil.GetSettingString("JuyoWatchInterval", Nothing))
            If n <> 0 Then
                interval = n
            End If
        Catch ex As Exception
        End Try

        Dim [lib] As New DownloadLibrary
        Dim servername As String
        If IsCloud = True Then
            servername = "2"
        Else
            servername = "1"
        End If


        ' The loop exits at the end of the pass in which cancellation is requested. Each pass
        ' fetches both kinds of notice, reports them, then sleeps.
        Do
            Try
                ' A new Information each pass means the object handed to ProgressChanged is never
                ' touched by the next pass.
                Dim result As New Information()

                ' Each fetch has its own Try, so one failure leaves only that property Nothing.
                ' ProgressChanged then overwrites the stored value with Nothing, clearing what an
                ' earlier pass fetched.
                Try
                    result.JuyoInfo = [lib].GetJuyoInfoWEBData(UserContext, servername)
                Catch ex As Exception

                End Try

                'ダウンロードが必要なお知らせをチェックする
                Try
                    result.DwldNewsInfo = DwldUtil.CheckDwldInfo(UserContext, IsCloud, True)

                Catch ex As Exception
                End Try
                ' The percentage is always 0 and the payload travels in UserState; cancellation is
                ' checked only after the following sleep, so stopping can lag by up to one
                ' interval.
                worker.ReportProgress(0, result)
                result = Nothing

            Catch ex As Exception

            End Try
            '指定間隔待機
            Thread.Sleep(interval)
        Loop Until worker.CancellationPending

    End Sub

    ''' <summary>
    ''' Replaces both stored values together from one pass, so CheckJuyo never mixes passes; a
    ''' UserState that is not an Information is logged at Trace and leaves the old values.
    ''' </summary>
    Private Sub m_bgw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles m_bgw.ProgressChanged
        Try
            Dim result As Information = CType(e.UserState, Information)
            Me.JuyoInfo = result.JuyoInfo
            Me.DwldNewsInfo = result.DwldNewsInfo
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Trace, "監視機能での進捗処理で例外が発生しました。" + vbCrLf + ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' 最新の重要情報の判定開始
    ''' </summary>
    Public Sub StartWatch()
        ' At most one worker runs at a time; if CanShowNews refuses, no worker is created and a
        ' later call may try again.
        Try
            If m_bgw IsNot Nothing Then
                Return
            End If
            If CanShowNews() = True Then
                m_bgw = New System.ComponentModel.BackgroundWorker()
                m_bgw.WorkerReportsProgress = True
                m_bgw.WorkerSupportsCancellation = True
                m_bgw.RunWorkerAsync()
            End If

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Trace, "緊急のお知らせの監視開始で例外が発生しました。")
        End Try

    End Sub

    ''' <summary>
    ''' 表示が必要なお知らせの状態
    ''' </summary>
    Enum JuyoStatus
        ''' <summary>なし</summary>
        None = 0
        ''' <summary>当日のシステム障害のお知らせあり</summary>
        TodaySystemShogai = 1
        ''' <summary>当日のお知らせあり</summary>
        Today = 2
        ''' <summary>その他(今日でない)のお知らせあり</summary>
        Etc = 3
    End Enum

    ''' <summary>
    ''' 最新の重要情報の判定
    ''' </summary>
    ''' <remarks>今日のシステム障害のお知らせがあればメッセージ表示を行う</remarks>
    Public Function CheckJuyo() As JuyoStatus
        '操作チェック
        If CanShowNews() = False Then
            ' The environment is re-checked on every call, so stored notices are ignored whenever
            ' showing is not allowed.
            Return JuyoStatus.None
        End If

        'お知らせが一件もない場合
        If JuyoInfo Is Nothing OrElse JuyoInfo.JuyoInfoList Is Nothing OrElse JuyoInfo.JuyoInfoList.Count = 0 Then
            Return JuyoStatus.None
        End If

        ' Compares calendar days as yyyyMMdd strings, ignoring time; a notice published late
        ' yesterday does not match today.
        Dim list = JuyoInfo.JuyoInfoList.Where(Function(j) j.PublicDateFrom.Date.ToString("yyyyMMdd") = DateTime.Today.ToString("yyyyMMdd"))

        ' Precedence: no notice from today gives Etc even when older notices exist; any from today
        ' with ShogaiKbn gives TodaySystemShogai; otherwise Today.
        If list.Count = 0 Then
            Return JuyoStatus.Etc
        ElseIf list.Where(Function(t) t.ShogaiKbn = True).Any Then
            Return JuyoStatus.TodaySystemShogai
        End If

        Return JuyoStatus.Today

    End Function

    ''' <summary>
    ''' The DoWork loop checks cancellation on its own worker reference, so it still ends after its
    ''' current sleep even though the field is cleared here.
    ''' </summary>
    Public Sub Dispose()
        If m_bgw IsNot Nothing Then
            m_bgw.CancelAsync()
            m_bgw.Dispose()
            m_bgw = Nothing
        End If
        Me.JuyoInfo = Nothing
        Me.DwldNewsInfo = Nothing
        m_Instance = Nothing
    End Sub



    ''' <summary>
    ''' 最新の重要情報の判定可否
    ''' </summary>
    ''' <remarks>切替日(同期日)がある場合は、重要なお知らせを表示しないためfalseを返却</remarks>
    Private Function CanShowNews() As Boolean
        Try
            ' The cloud path returns True at once; local environments must pass every check below,
            ' in order, to return True.
            If (IsCloud = True) Then 'クラウド

                Return True
            Else
                ' Despite the variable name, this holds the OperationChangeDate setting; any value
                ' of exactly 8 characters blocks notices, while an empty value moves on.
                Dim fullVersionFilePath As String = RegUtil.GetSettingString("OperationChangeDate", "SystemInfo")
                If fullVersionFilePath <> "" AndAlso fullVersionFilePath.Length = 8 Then
                    Return False
                End If

                Dim localType As FwkConst.LocalType = CType(RegUtil.GetSettingInteger("LocalType", "SystemInfo"), FwkConst.LocalType)
                ' A SinkiLocal installation whose client version IsHighestClientVersion reports as
                ' highest does not show notices.
                If localType = FwkConst.LocalType.SinkiLocal Then
                    Dim updateUtil As New UpdateUtil()
                    If updateUtil.IsHighestClientVersion() = True Then
                        Return False
                    End If
                End If

                ' The master-test environments never show notices.
                If localType = FwkConst.LocalType.MasterTestLocal OrElse localType = FwkConst.LocalType.MasterTestAsibetsu Then
                    Return False
                End If

                ' And evaluates both calls; only a remote session whose user is outside the admin
                ' group is refused.
                If AccessController.Instance.isRemote() And AccessController.Instance.IsAdminGroup(UserContext) = False Then
                    'リモート利用時に管理者権限を持っていない場合は表示せず
                    Return False
                End If

                Return True
            End If

        Catch ex As Exception
            ' Any failure in these checks is logged at Error and treated as not allowed, so
            ' StartWatch starts nothing and CheckJuyo returns None.
            Logger.Instance.WriteLine(LogLevel.Error, "緊急のお知らせの環境チェック時に例外が発生しました。" + vbCrLf + ex.ToString())
            Return False

        End Try


    End Function


End Class
