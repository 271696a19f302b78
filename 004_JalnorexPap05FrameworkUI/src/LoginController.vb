' Keeps this terminal's login alive by calling the login service's polling method on a background
' thread every PollingTime seconds. In cloud mode it also shows a modal network warning over the
' last active form when the network drops. PollingStart launches the polling and network-watch
' threads, and Dispose stops polling through a flag and deletes the login record. frmNetworkMsg is
' shared across threads: the UI thread sets and clears it in showNetworkMsg, and the polling
' thread reads it to decide whether to close the warning.
Imports System.Threading
Imports Jalnorex.Pap05.Framework.Data
Imports System.Runtime.CompilerServices
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports System.Windows.Forms

<ClassVersionAttribute("11.0.1")> _
Public Class LoginController
	Private Shared m_LoginController As LoginController = New LoginController()
	Private m_TerminalGuid As String
	Private m_UserContext As UserContextData
	Private Loginlogic As Jalnorex.Pap05.Framework.UI.ServiceGateway.FwkLoginLogicGW = New Jalnorex.Pap05.Framework.UI.ServiceGateway.FwkLoginLogicGW()
	Private m_PollingTime As Integer
	Private m_PollingTimeout As Integer
	Private pollingThread As Thread
	Private BreakThread As Boolean

	Private networkThread As Thread

	Private frmNetworkMsg As frmFwkNetworkMsg = Nothing

	Private Sub New()
	End Sub

	Public Shared ReadOnly Property Instance() As LoginController
		Get
			Return m_LoginController
		End Get
	End Property

	Public Property TerminalGuid() As String
		Get
			Return m_TerminalGuid
		End Get
		Set(ByVal value As String)
			m_TerminalGuid = value
		End Set
	End Property

	Public Property UserContext() As UserContextData
		Get
			Return m_UserContext
		End Get
		Set(ByVal value As UserContextData)
			m_UserContext = value
		End Set
	End Property

	Public Property PollingTime() As Integer
		Get
			Return m_PollingTime
		End Get
		Set(ByVal value As Integer)
			m_PollingTime = value
		End Set
	End Property

	Public Property PollingTimeout() As Integer
		Get
			Return m_PollingTimeout
		End Get
		Set(ByVal value As Integer)
			m_PollingTimeout = value
		End Set
	End Property

	''' <summary>
	''' UserContext, TerminalGuid, PollingTime and PollingTimeout are read by the polling thread, so
	''' set them before calling this.
	''' </summary>
	Public Sub PollingStart()
		pollingThread = New Thread(AddressOf PollingUser)
		BreakThread = False
		pollingThread.Start()
		networkThread = New Thread(AddressOf NetworkAvailability)
		networkThread.Start()
	End Sub

	Public Sub Dispose()
		BreakThread = True
		Loginlogic.DeleteLoginUser(UserContext, TerminalGuid)
	End Sub

	''' <summary>
	''' The first poll happens PollingTime seconds after start, and the loop checks every 10 ms.
	''' Because lastPollingTime starts at MinValue, a cloud failure before any success always counts
	''' as past the timeout.
	''' </summary>
	Private Sub PollingUser()
		Dim nextTime As Date = Date.Now.AddSeconds(PollingTime)
		Dim lastPollingTime As Date = Date.MinValue
		Dim isCloudFlag As Boolean = AccessController.Instance.isCloud()

		While (Not (BreakThread))
			If (nextTime <= Date.Now) Then
				Try
					Loginlogic.PollingUser(UserContext, TerminalGuid)
					lastPollingTime = Date.Now
				Catch ex As Exception
					If (Not (isCloudFlag)) Then
						Throw ex
					Else
						' Example with PollingTime 60 and PollingTimeout 180: after a success at
						' t, failures at t+60 and t+120 are swallowed. A failure at t+180 or later
						' takes this branch.
						If Date.Now >= lastPollingTime.AddSeconds(PollingTimeout) Then
							Dim _form As Form = FormController.LastActivateForm
							' Past the timeout, an open warning on a live form is closed through
							' Invoke. Otherwise the exception leaves the polling thread.
							If Not (_form Is Nothing) AndAlso Not _form.IsDisposed AndAlso Not (frmNetworkMsg Is Nothing) Then
								_form.Invoke(New closeMsgDelegate(AddressOf closeNetworkMsg))
							Else
								Throw ex
							End If
						End If
						' Clears the SqlClient connection pools after each swallowed cloud
						' failure, so the next poll opens new connections.
						System.Data.SqlClient.SqlConnection.ClearAllPools()
					End If
				Finally
					' The next poll is timed from the end of this attempt, whether it succeeded or
					' failed.
					nextTime = Date.Now.AddSeconds(PollingTime)
				End Try
			End If
			Thread.Sleep(10)
		End While
	End Sub


	''' <summary>
	''' This thread only registers the handler and then ends. The event raises the handler from then
	''' on.
	''' </summary>
	Private Sub NetworkAvailability()
		If AccessController.Instance.isCloud() Then

			AddHandler My.Computer.Network.NetworkAvailabilityChanged, New Microsoft.VisualBasic.Devices.NetworkAvailableEventHandler(AddressOf Network_NetworkAvailabilityChanged)
		End If
	End Sub

	' Network availability changed, show a message when the network is lost
	Private Sub Network_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs)

		If Not (e.IsNetworkAvailable) Then
			Dim _form As Form = FormController.LastActivateForm
			If Not (_form Is Nothing) AndAlso Not _form.IsDisposed Then
				If frmNetworkMsg Is Nothing Then
					' Invoke runs showNetworkMsg on the form's UI thread, where ShowDialog blocks
					' until the warning closes. The Nothing check keeps a second loss from opening
					' another warning.
					_form.Invoke(New showMsgDelegate(AddressOf showNetworkMsg), _form)
				End If
			End If

		End If
	End Sub

	Private Sub showNetworkMsg(ByVal activeForm As Form)

		frmNetworkMsg = New frmFwkNetworkMsg()
		Try
			frmNetworkMsg.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			frmNetworkMsg.ShowDialog(activeForm)

		Finally
			' Clearing the field lets the next network loss show the warning again, and makes
			' closeNetworkMsg do nothing.
			If Not (frmNetworkMsg Is Nothing) Then
				frmNetworkMsg.Dispose()
				frmNetworkMsg = Nothing
			End If

		End Try
	End Sub
	Private Sub closeNetworkMsg()
		' Copies the field to a local, so it cannot become Nothing between the check and the call.
		Dim msg As frmFwkNetworkMsg = frmNetworkMsg
		If Not (msg Is Nothing) Then
			msg.closeMsg()
		End If
	End Sub

	Delegate Sub closeMsgDelegate()
	Delegate Sub showMsgDelegate(ByVal activeForm As Form)

End Class
