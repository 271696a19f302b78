' Keeps per-user window positions and a few UI flags in an XML file under the roaming
' application-data folder, loaded lazily as one shared instance. Instance picks between two config
' files based on whether several monitors are present at first access, and falls back to defaults
' when the file is missing or unreadable. GetFormPosition and SetFormPosition find or append
' entries keyed by form ID, and Save writes the object back to the chosen file. The monitor mode
' recorded at load is checked again on each lookup and save, and once it differs Save no longer
' writes.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("11.0.0")> _
Public NotInheritable Class LocalSettings

	Private Shared m_LocalSettings As LocalSettings = Nothing

	''' <summary>
	''' The file is chosen only on first access. A later change in monitor count does not switch
	''' files; IsMonitorStatusChenged detects it instead.
	''' </summary>
	Public Shared ReadOnly Property Instance() As LocalSettings
		Get
			If m_LocalSettings Is Nothing Then

				Dim filename_cloud As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Formposition.config"
				Dim filename_multi As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\MultiFormposition.config"
				' The copy runs only when the multi-monitor file is absent and the single-monitor
				' file exists, so a first multi-monitor run starts from the existing positions.
				If Not (File.Exists(filename_multi)) AndAlso (File.Exists(filename_cloud)) Then
					File.Copy(filename_cloud, filename_multi, True)
				End If
				If (MonitorController.IsMultiMonitor()) Then
					m_FileName = filename_multi
					m_MultiMonitorFirstStatus = True
				Else
					m_FileName = filename_cloud
					m_MultiMonitorFirstStatus = False
				End If

				If Not (File.Exists(m_FileName)) Then
					m_LocalSettings = New LocalSettings()
				Else
					' If File exists. read Formposition.config.

					Dim reader As StreamReader = Nothing
					' Any exception while opening or deserializing, such as malformed XML, gives a
					' fresh default instance instead of propagating.
					Try
						reader = New StreamReader(m_FileName)
						Dim serializer As XmlSerializer = New XmlSerializer(GetType(LocalSettings))
						m_LocalSettings = CType(serializer.Deserialize(reader), LocalSettings)
					Catch ex As Exception
						m_LocalSettings = New LocalSettings()
					Finally
						If Not (reader Is Nothing) Then
							reader.Close()
						End If
					End Try
				End If
			End If
			Return m_LocalSettings
		End Get
	End Property

#Region "Window Position"
	''' <summary>
	''' One saved entry. The public read/write properties are what XmlSerializer reads and writes.
	''' </summary>
	Public Class FormPosition
		Public Property FormID() As String
			Get
				Return m_FormID
			End Get
			Set(ByVal Value As String)
				m_FormID = Value
			End Set
		End Property
		Private m_FormID As String

		Public Property Rectangle() As Rectangle
			Get
				Return m_Rectangle
			End Get
			Set(ByVal Value As Rectangle)
				m_Rectangle = Value
			End Set
		End Property
		Private m_Rectangle As Rectangle

		Public Property WindowState() As FormWindowState
			Get
				Return m_WindowState
			End Get
			Set(ByVal Value As FormWindowState)
				m_WindowState = Value
			End Set
		End Property
		Private m_WindowState As FormWindowState
	End Class

	Public Property FormPositions() As FormPosition()
		Get
			Return m_FormPositions
		End Get
		Set(ByVal Value() As FormPosition)
			m_FormPositions = Value
		End Set
	End Property
	Private m_FormPositions() As FormPosition

	''' <summary>
	''' Linear search where the first matching ID wins. Returns Nothing when there are no entries or
	''' no match.
	''' </summary>
	Public Function GetFormPosition(ByVal formID As String) As FormPosition

		IsMonitorStatusChenged()

		If Not (m_FormPositions Is Nothing) Then
			Dim currentFormPosition As FormPosition
			For Each currentFormPosition In m_FormPositions
				If currentFormPosition.FormID = formID Then
					Return currentFormPosition
				End If
			Next
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Updates the first entry with this ID in place. Otherwise it grows the array by one and
	''' appends.
	''' </summary>
	Public Sub SetFormPosition(ByVal formID As String, ByVal rectangle As Rectangle, ByVal windowState As FormWindowState)

		IsMonitorStatusChenged()

		If Not (m_FormPositions Is Nothing) Then
			Dim currentFormPosition As FormPosition
			For Each currentFormPosition In m_FormPositions
				If currentFormPosition.FormID = formID Then
					currentFormPosition.Rectangle = rectangle
					currentFormPosition.WindowState = windowState
					Return
				End If
			Next
		End If

		Dim temp() As FormPosition
		If Not (m_FormPositions Is Nothing) Then
			ReDim temp(m_FormPositions.Length)
			m_FormPositions.CopyTo(temp, 0)
			m_FormPositions = temp
		Else
			ReDim m_FormPositions(0)
		End If
		m_FormPositions(m_FormPositions.Length - 1) = New FormPosition()
		m_FormPositions(m_FormPositions.Length - 1).FormID = formID
		m_FormPositions(m_FormPositions.Length - 1).Rectangle = rectangle
		m_FormPositions(m_FormPositions.Length - 1).WindowState = windowState
	End Sub
#End Region

#Region "AlwaysReplaceForm"
	Public Property AlwaysReplaceForm() As Boolean
		Get
			Return m_AlwaysReplaceForm
		End Get
		Set(ByVal Value As Boolean)
			m_AlwaysReplaceForm = Value
		End Set
	End Property
	''' <summary>
	''' These True initializers stay in effect when there is no file, or when the XML omits the
	''' element, because XmlSerializer leaves absent members untouched.
	''' </summary>
	Private m_AlwaysReplaceForm As Boolean = True
#End Region

#Region "SetLastFormSize"
	Public Property SetLastFormSize() As Boolean
		Get
			Return m_SetLastFormSize
		End Get
		Set(ByVal Value As Boolean)
			m_SetLastFormSize = Value
		End Set
	End Property
	Private m_SetLastFormSize As Boolean = True
#End Region

#Region "Side Menu"
	Public Property IsOpenSideMenu() As Boolean
		Get
			Return m_IsOpenSideMenu
		End Get
		Set(ByVal Value As Boolean)
			m_IsOpenSideMenu = Value
		End Set
	End Property
	Private m_IsOpenSideMenu As Boolean = True
#End Region
	Private Shared m_FileName As String = ""

#Region "Save"
	''' <summary>
	''' Returns silently unless the executable name, upper-cased, is one of the three listed. It
	''' also returns silently when the monitor mode has changed since load.
	''' </summary>
	Public Sub Save()
		Dim tempStr As String = Path.GetFileName(System.Environment.GetCommandLineArgs(0)).ToUpper()
		If ((tempStr.Equals("PAP05.EXE") = False) AndAlso (tempStr.Equals("EPAPR.EXE") = False) AndAlso (tempStr.Equals("EPAPCLOUD.EXE") = False)) Then
			Exit Sub
		End If
		If IsMonitorStatusChenged() Then Exit Sub
		' Locks on the current shared instance but serializes Me, the object Save was called on.
		SyncLock m_LocalSettings
			' make directorie.
			Dim fileInfo As FileInfo = New FileInfo(m_FileName)
			If Not (Directory.Exists(fileInfo.DirectoryName)) Then
				Directory.CreateDirectory(fileInfo.DirectoryName)
			End If

			' save Formposition.config.
			Dim writer As StreamWriter = Nothing
			' Failures are rethrown to the caller after Finally closes the writer.
			Try
				writer = New StreamWriter(m_FileName)
				Dim serializer As XmlSerializer = New XmlSerializer(GetType(LocalSettings))
				serializer.Serialize(writer, Me)
			Catch ex As Exception
				Throw
			Finally
				If Not (writer Is Nothing) Then
					writer.Close()
				End If
			End Try
		End SyncLock
	End Sub
#End Region

	Private Shared m_MultiMonitorFirstStatus As Boolean
	''' <summary>
	''' Sticky flag: once the live multi-monitor state differs from the state at load, this keeps
	''' returning True even if the monitors revert.
	''' </summary>
	Private Function IsMonitorStatusChenged() As Boolean
		If MonitorController.IsMultiMonitor <> m_MultiMonitorFirstStatus Then
			m_IsMonitorStatusChenged = True
		End If
		Return m_IsMonitorStatusChenged
	End Function
	Private m_IsMonitorStatusChenged As Boolean = False

#Region "Initialize"
	''' <summary>
	''' Replaces the shared instance with defaults and carries over only AlwaysReplaceForm and
	''' SetLastFormSize, so saved positions and the side-menu state are cleared. References taken
	''' earlier from Instance still point to the old object.
	''' </summary>
	Public Sub DefaultFormPosition()
		SyncLock m_LocalSettings

			Dim keepAlwaysReplaceForm As Boolean = m_LocalSettings.AlwaysReplaceForm
			Dim keepSetLastFormSize As Boolean = m_LocalSettings.SetLastFormSize
			m_LocalSettings = New LocalSettings()
			m_LocalSettings.AlwaysReplaceForm = keepAlwaysReplaceForm
			m_LocalSettings.SetLastFormSize = keepSetLastFormSize
		End SyncLock
	End Sub

#End Region
End Class
