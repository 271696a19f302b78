' Shows a maintenance notice for a cloud service and, in some cases, counts down to closing
' itself. The load handler and MaintenanceInfoUpdate both run SetMaintenanceInfo, which picks the
' title, icon, buttons and message from Caller and from the status and remaining minutes in
' MaintenanceInfo, and may start a one-second timer. Each tick lowers the shared count of seconds,
' and at zero the form sets IsForceClose and closes. While UseForceClose is set and seconds
' remain, a close request only hides the form, so the same instance can be updated and shown
' again.
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports System.ComponentModel

<ClassVersionAttribute("11.10.3")>
Public Class frmFwkMaintenance

#Region "Constant"
    ''' <summary>
    ''' Before-maintenance notice. {0} and {1} take the start and end dates, written with year,
    ''' month, day, weekday and hour:minute.
    ''' </summary>
    Private Const PreviousDateMessage As String _
    = "サーバのメンテナンスのため次の期間はご利用できなくなります。" & vbCrLf & vbCrLf &
      "メンテナンス期間 {0:yyyy年M月d日(ddd) H:mm} ～ {1:yyyy年M月d日(ddd) H:mm}"
    ''' <summary>
    ''' Uses the same date slots as above, for the message shown while maintenance is under way.
    ''' </summary>
    Private Const ExcuteMessage As String _
    = "サーバメンテナンス中です。現在、e-PAPクラウドをご利用できません。" & vbCrLf & vbCrLf &
       "メンテナンス期間 {0:yyyy年M月d日(ddd) H:mm} ～ {1:yyyy年M月d日(ddd) H:mm}"
    ''' <summary>
    ''' {0} receives a ready-made duration text such as "1時間", built in the non-forced Monitor path.
    ''' </summary>
    Private Const WorningMessage As String _
    = "あと{0}でサーバのメンテナンス時間となります。" & vbCrLf &
       "メンテナンス時間までに必ずe-PAPを終了してください。" & vbCrLf &
       "e-PAPが終了されていない場合、自動終了を実施します。" & vbCrLf &
       "自動終了の場合、入力中のデータは保存されません。"
    ''' <summary>
    ''' {0} appears three times and is filled with the remaining minutes as a plain number, e.g. 5
    ''' in every slot.
    ''' </summary>
    Private Const ForceCloseMessage As String _
    = "あと{0}分でサーバのメンテナンス時間となります。{0}分以内にe-PAPを" & vbCrLf &
       "終了してください。" & vbCrLf &
       "{0}分後にe-PAPが終了されていない場合、自動終了を実施します。" & vbCrLf &
       "自動終了の場合、入力中のデータは保存されません。"

    ''' <summary>
    ''' {0} takes the hour and minute text assembled in the ImportExport path, e.g. "1時間30分".
    ''' </summary>
    Private Const ImportExportMessage As String _
    = "あと{0}でサーバのメンテナンス時間となります。"

#End Region

#Region "Friend Property"
    Private m_MaintenanceInfo As MaintenanceModel
    ''' <summary>
    ''' Declared WithEvents so LoopTime_Tick can handle its Tick through a Handles clause.
    ''' </summary>
    Friend WithEvents LoopTime As New Timer
    ''' <summary>
    ''' Seconds left before the forced close. It starts at 300, so even before any countdown runs, a
    ''' close request under UseForceClose becomes a hide. SetMaintenanceInfo overwrites it whenever
    ''' it starts the timer.
    ''' </summary>
    Dim count As Integer = 5 * 60


#Region "Form Control Property"
    Public Property MaintenanceInfo As MaintenanceModel
    ''' <summary>
    ''' Controls whether closing is blocked while seconds remain and, for Monitor before
    ''' maintenance, whether a countdown runs. MaintenanceInfoUpdate recomputes it.
    ''' </summary>
    Public Property UseForceClose As Boolean = True
    ''' <summary>
    ''' Set True only by the timer, just before the form closes itself.
    ''' </summary>
    Public Property IsForceClose As Boolean = False
    ''' <summary>
    ''' Becomes True only when a close goes through rather than being turned into a hide.
    ''' </summary>
    Public Property IsClosed As Boolean = False

    'Caller:呼び出し元
    Public Property Caller As CallerType

#End Region

    Public Enum CallerType
        Startup = 1
        Monitor = 2
        ImportExport = 3
        IkoToolStartup = 4
        ScanSnapCloudCooperation = 5
    End Enum

#End Region

#Region "Event"

#Region "Form Event"
    Private Sub frmFwkMaintenance_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            SetMaintenanceInfo()

        Catch ex As Exception
            UIUtil.ShowErrorMessage("画面の起動時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    Private Sub frmFwkMaintenance_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            ' While a forced close is pending, the form is hidden instead of closed, so its timer
            ' keeps ticking and IsClosed stays False.
            If UseForceClose AndAlso 0 < count Then
                e.Cancel = True
                Me.Hide()
            Else
                Me.IsClosed = True
            End If
        Catch ex As Exception
            UIUtil.ShowErrorMessage("画面の終了時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    Private Sub btnContinue_Click(sender As Object, e As EventArgs) Handles btnContinue.Click
        Try
            ' Monitor is left out, so it never gets an OK result here. Every Monitor layout built
            ' by SetMaintenanceInfo hides this button anyway.
            If Caller = CallerType.Startup OrElse
               Caller = CallerType.ImportExport OrElse
               Caller = CallerType.IkoToolStartup OrElse
               Caller = CallerType.ScanSnapCloudCooperation Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            UIUtil.ShowErrorMessage("ボタンの押下時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' This passes through the Closing handler, so under UseForceClose with seconds left it
            ' only hides the form.
            Me.Close()
        Catch ex As Exception
            UIUtil.ShowErrorMessage("ボタンの押下時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    Private Sub LoopTime_Tick(sender As Object, e As EventArgs) Handles LoopTime.Tick
        ' The first tick already lowers count, so a start of 300 is shown as 4分59秒 after one
        ' second.
        count -= 1

        Dim dispMin As Integer
        Dim dispSec As Integer

        ' Splits seconds into minutes and seconds. For example, 125 gives 2 and 5, shown as
        ' "2分05秒", while 45 gives minute 0, so only "45秒" is shown.
        dispMin = count \ 60
        dispSec = count Mod 60

        If dispMin = 0 Then
            lblCountDown.Text = String.Format("自動終了まで：{0:00}秒", dispSec)
        Else
            lblCountDown.Text = String.Format("自動終了まで：{0}分{1:00}秒", dispMin, dispSec)
        End If

        ' Forces an immediate repaint so the new countdown text appears on this tick.
        Me.Refresh()

        ' Zero or below ends the countdown, also one that started at zero, and stops the timer.
        ' IsForceClose is set before Close so the caller can read it afterwards. With count at
        ' zero or below, the Closing handler no longer cancels, so the form really closes.
        If count <= 0 Then
            LoopTime.Stop()
            IsForceClose = True
            Me.Close()
        End If

    End Sub

#End Region

#End Region

#Region "Procedure"
    ''' <summary>
    ''' Rebuilds the whole layout from Caller and MaintenanceInfo on each call, so it can run again
    ''' when new info arrives. ImportExport is handled first whatever the status; all other callers
    ''' branch on whether the status is Previous.
    ''' </summary>
    Private Sub SetMaintenanceInfo()
        Dim strHour As String
        Dim strMin As String

        Dim maintenanceHour As Integer
        Dim maintenanceMinute As Integer
        ' Every call sets a new icon, so the one shown before is released at the end.
        Dim previousImage As Image = Me.picMaintenanceIcon.Image

        With MaintenanceInfo

            If Caller = CallerType.ImportExport Then

                Me.Text = "e-PAPクラウド メンテナンス情報"
                ' The image is read from a resource embedded in this assembly; the icon it
                ' replaces is released at the end of the method.
                Me.picMaintenanceIcon.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.C_Alert.png"))

                Me.btnContinue.Visible = True
                Me.btnContinue.Text = "処理を続行"
                Me.btnClose.Text = "ｷｬﾝｾﾙ"
                ' The close button switches between two fixed X positions, 414 when continue is
                ' shown and 288 when it is hidden, keeping its Y.
                Me.btnClose.Location = New Point(414, Me.btnClose.Location.Y)
                Me.lblCountDown.Visible = False

                ' RemainingTime is split into hours and minutes: 90 gives "1時間30分", 120 gives
                ' "2時間" with no minute part, and 45 gives "45分" alone.
                maintenanceHour = (.RemainingTime \ 60)
                maintenanceMinute = (.RemainingTime Mod 60)

                'X時間Y分でメンテナンス時間となります。
                'X時間ちょうどでメンテナンス時間となります。
                'Y分ちょうどでメンテナンス時間となります。
                If 0 < maintenanceHour And 0 < maintenanceMinute Then
                    strHour = maintenanceHour & "時間"
                    strMin = maintenanceMinute & "分"
                ElseIf 0 < maintenanceHour And maintenanceMinute = 0 Then
                    strHour = maintenanceHour & "時間"
                ElseIf maintenanceHour = 0 And 0 < maintenanceMinute Then
                    strMin = maintenanceMinute & "分"
                End If
                lblMessageImportExport1.Text = String.Format(ImportExportMessage, strHour & strMin)

                Me.lblMessageImportExport1.Visible = True
                Me.lblMessageImportExport2.Visible = True
                Me.lblMessageImportExport3.Visible = True

                Me.lblMessage.Visible = False

            Else

                Me.lblMessage.Visible = True
                Me.lblMessageImportExport1.Visible = False
                Me.lblMessageImportExport2.Visible = False
                Me.lblMessageImportExport3.Visible = False


                ' Any status other than Previous gets the in-maintenance layout further below.
                If .Status = MaintenanceModel.MaintenanceStatus.Previous Then

                    Me.Text = "e-PAPクラウド メンテナンス情報"
                    Me.picMaintenanceIcon.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.C_Alert.png"))

                    Me.IsForceClose = False

                    Select Case Me.Caller
                        Case CallerType.Startup, CallerType.ScanSnapCloudCooperation
                            Me.btnContinue.Visible = True
                            Me.btnContinue.Text = "ログイン画面へ"
                            Me.btnClose.Location = New Point(414, Me.btnClose.Location.Y)
                            Me.lblCountDown.Visible = False

                            Me.lblMessage.Text = String.Format(PreviousDateMessage, .StartDate, .EndDate)

                        Case CallerType.Monitor
                            Me.btnContinue.Visible = False
                            Me.btnClose.Location = New Point(288, Me.btnClose.Location.Y)

                            ' With UseForceClose a countdown runs. Otherwise only a warning is
                            ' shown and closing is not blocked.
                            If Me.UseForceClose Then
                                ' The alert icon set just above is replaced and released here,
                                ' because the check at the end only releases the icon that was
                                ' shown before this call.
                                Dim alertImage As Image = Me.picMaintenanceIcon.Image
                                Me.picMaintenanceIcon.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.C_Maintenance.png"))
                                alertImage.Dispose()
                                ' For example, 5 remaining minutes gives 300 seconds, and the
                                ' label starts at "5分00秒".
                                count = .RemainingTime * 60
                                lblMessage.Text = String.Format(ForceCloseMessage, .RemainingTime)
                                Me.lblCountDown.Visible = True

                                lblCountDown.Text = String.Format("自動終了まで：{0}分{1:00}秒", .RemainingTime, 0)
                                LoopTime.Interval = 1000
                                LoopTime.Start()

                            Else
                                strMin = ""
                                ' Only these minute values get a duration text. 59 and 60 read as
                                ' one hour, and 9, 10, 19, 20, 29 and 30 go through RoundUp with
                                ' -1. Any other value leaves the duration slot of the warning
                                ' blank.
                                Select Case .RemainingTime
                                    Case 59, 60
                                        strMin = "1時間"
                                    Case 9, 10, 19, 20, 29, 30
                                        strMin = String.Format("{0}分", Jalnorex.Pap05.Framework.Library.Math.RoundUp(.RemainingTime, -1))
                                End Select
                                Me.lblCountDown.Visible = False
                                lblMessage.Text = String.Format(WorningMessage, strMin)
                            End If
                        Case CallerType.IkoToolStartup
                            Me.btnContinue.Visible = True
                            Me.btnContinue.Text = "データ移行起動"
                            Me.btnClose.Location = New Point(414, Me.btnClose.Location.Y)
                            Me.lblCountDown.Visible = False
                            Me.lblMessage.Text = String.Format(PreviousDateMessage, .StartDate, .EndDate)

                        ' Any other caller gets no caller-specific setup here, so its buttons and
                        ' message keep what an earlier call set.
                        Case Else

                    End Select
                Else

                    Me.Text = "e-PAPクラウド メンテナンス中"
                    Me.picMaintenanceIcon.Image = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("Jalnorex.Pap05.Framework.UI.C_Maintenance.png"))

                    Me.btnContinue.Visible = False
                    Me.btnClose.Location = New Point(288, Me.btnClose.Location.Y)

                    ' These callers only see the notice. Monitor and any other caller reaching
                    ' this point get the countdown, whether or not UseForceClose is set.
                    If Caller = CallerType.Startup Or
                       Caller = CallerType.IkoToolStartup Or
                       Caller = CallerType.ScanSnapCloudCooperation Then
                        Me.lblCountDown.Visible = False
                        Me.lblMessage.Text = String.Format(ExcuteMessage, .StartDate, .EndDate)


                    Else
                        count = .RemainingTime * 60

                        lblMessage.Text = String.Format(ForceCloseMessage, .RemainingTime)
                        Me.lblCountDown.Visible = True

                        lblCountDown.Text = String.Format("自動終了まで：{0}分{1:00}秒", .RemainingTime, 0)
                        LoopTime.Interval = 1000
                        LoopTime.Start()
                    End If

                End If
            End If

        End With
        ' The identity check keeps the icon alive when no branch replaced it.
        If previousImage IsNot Nothing AndAlso previousImage IsNot Me.picMaintenanceIcon.Image Then previousImage.Dispose()
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Called with fresh info. Five or fewer remaining minutes turn the forced close on, so 6
    ''' leaves it off and 5 turns it on. Each call rebuilds the layout and, where a countdown
    ''' applies, restarts it from the new RemainingTime.
    ''' </summary>
    Public Sub MaintenanceInfoUpdate(maintenanceInfo As MaintenanceModel)
        Me.UseForceClose = (maintenanceInfo.RemainingTime <= 5)
        Me.MaintenanceInfo = maintenanceInfo

        SetMaintenanceInfo()

    End Sub

#End Region

End Class
