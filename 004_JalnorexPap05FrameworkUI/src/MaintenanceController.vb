' Polls a cloud maintenance endpoint on a background thread. When maintenance is announced or
' running, it shows a maintenance window on a separate STA thread that pumps its own messages.
' Monitoring waits MonitoringTime seconds, fetches the status, and either starts the message
' thread or passes new info to the open window through Invoke. ShowMessage exits the process if
' the window reports a forced close. Dispose sets the stop flag and aborts the message thread.
Imports Jalnorex.Pap05.Framework.Data
Imports System.Threading
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Jalnorex.Pap05.Framework.Library
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

<ClassVersionAttribute("11.10.0")> _
Partial Public Class MaintenanceController
	Private Shared m_MaintenanceController As MaintenanceController
	Private frmMessage As frmFwkMaintenance

	Private monitoringThread As Thread
	Private messageThread As Thread
	Private BreakThread As Boolean
	Private m_CloudUtil As CloudUtil = New CloudUtil()
	Private maintenanceInfo As MaintenanceModel

	Private Sub New()
		Me.ePAPDataIkoFlg = False
	End Sub

	Public Shared ReadOnly Property Instance() As MaintenanceController
		Get
			If IsNothing(m_MaintenanceController) Then
				m_MaintenanceController = New MaintenanceController
			End If
			Return m_MaintenanceController
		End Get
	End Property
	Private _UserContext As Data.UserContextData
	Public Property UserContext() As UserContextData
		Get
			Return _UserContext
		End Get
		Set(ByVal value As UserContextData)
			_UserContext = value
		End Set
	End Property
	Private _ePAPDataIkoFlg As Boolean
	Public Property ePAPDataIkoFlg() As Boolean
		Get
			Return _ePAPDataIkoFlg
		End Get
		Set(ByVal value As Boolean)
			_ePAPDataIkoFlg = value
		End Set
	End Property
	Private _MonitoringTime As Integer
	Public Property MonitoringTime() As Integer
		Get
			Return _MonitoringTime
		End Get
		Set(ByVal value As Integer)
			_MonitoringTime = value
		End Set
	End Property
	Public Sub MonitoringStart()
		monitoringThread = New Thread(AddressOf Monitoring)
		BreakThread = False
		monitoringThread.Start()
	End Sub

	Public Sub Dispose()
		BreakThread = True
		If Not IsNothing(messageThread) Then
			messageThread.Abort()
			messageThread.Join()
		End If
	End Sub

	' Show Message
	Private Sub ShowMessage()
		Try
			Me.frmMessage = New frmFwkMaintenance
			With frmMessage
				.MaintenanceInfo = maintenanceInfo
				' Forced close is offered when RemainingTime is 5 or less: 5 gives True, 6 gives
				' False.
				.UseForceClose = (maintenanceInfo.RemainingTime <= 5)
				.Caller = frmFwkMaintenance.CallerType.Monitor
				' wait for the main form unless ePAPDataIkoFlg is set
				If Not ePAPDataIkoFlg Then
					' Checks once per second until FormController has a root node with a form, so
					' the window does not appear before the main UI.
					Do While (IsNothing(FormController.Instance.RootNode) _
					OrElse IsNothing(FormController.Instance.RootNode.Form))
						Thread.Sleep(1000)
					Loop
				End If
				Thread.Sleep(1000)

				.Show()
				' Show is modeless, so this loop pumps this thread's messages with DoEvents until
				' the window reports IsClosed.
				While Not frmMessage.IsClosed
					Thread.Sleep(10)
					Application.DoEvents()
				End While

				Dim tmpFlg As Boolean = .IsForceClose

				If (tmpFlg) Then
					' Ends the whole process with exit code 0 when the window reports a forced
					' close.
					Environment.Exit(0)
				End If
			End With
		Catch eThread As ThreadAbortException
		End Try
	End Sub

	Private Delegate Sub MaintenanceInfoUpdateDelegate(ByVal maintenanceInfo As EpapCloud.EpapWebapi.Model.MaintenanceModel)

	' Polls the cloud every MonitoringTime seconds until Dispose. A notice or running maintenance
	' shows the message window, or refreshes the one already shown.
	Private Sub Monitoring()
		Do
			' Sleeping in one-second steps lets Dispose take effect within about a second. A
			' MonitoringTime of 0 or less skips the wait.
			For i As Integer = 1 To MonitoringTime
				If BreakThread Then Exit Sub
				Thread.Sleep(1000)
			Next
			Try
				maintenanceInfo = m_CloudUtil.GetMaintenanceInfo()
				' Only return code "00" with status Start or Starting triggers anything. Other
				' results leave an open window unchanged.
				If maintenanceInfo.ReturnCode = "00" AndAlso _
				   (maintenanceInfo.Status = MaintenanceModel.MaintenanceStatus.Start OrElse _
				    maintenanceInfo.Status = MaintenanceModel.MaintenanceStatus.Starting) Then
					' Starts a new message thread only when none is alive. Otherwise it updates
					' the window if its handle exists, and skips the update if the window is not
					' created yet.
					If IsNothing(messageThread) OrElse Not messageThread.IsAlive Then
						messageThread = New Thread(AddressOf ShowMessage)
						messageThread.SetApartmentState(ApartmentState.STA)
						messageThread.Start()
					ElseIf Not IsNothing(frmMessage) AndAlso frmMessage.IsHandleCreated Then
						frmMessage.Invoke(New MaintenanceInfoUpdateDelegate(AddressOf frmMessage.MaintenanceInfoUpdate), maintenanceInfo)
					End If
				End If
			Catch ex As Exception
				' Any failure while fetching or handling the status is logged at error level, and
				' polling continues with the next cycle.
				Logger.Instance.WriteLine(LogLevel.Error, "クラウドのメンテナンス情報の確認時に例外が発生しました。" & ControlChars.CrLf & ex.ToString())
			End Try
		Loop
	End Sub


End Class
