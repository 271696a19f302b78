''' <summary>
''' オンプレミスのデータダウンロードサービスの利用設定。UseNoticeFlg が False のとき、起動時のお知らせ情報を表示しません。
''' </summary>
Public NotInheritable Class DwldServiceData

	''' <summary>
	''' Created when the type initializes; the private constructor makes Instance the only object,
	''' so UseNoticeFlg is one setting for the whole process.
	''' </summary>
	Private Shared ReadOnly m_Instance As New DwldServiceData

	Private Sub New()
	End Sub

	Public Shared ReadOnly Property Instance() As DwldServiceData
		Get
			Return m_Instance
		End Get
	End Property

	''' <summary>お知らせ情報を利用するか</summary>
	Public Property UseNoticeFlg As Boolean = True

End Class

''' <summary>
''' クラウドのデータダウンロードサービスの利用設定。UseNoticeFlg はお知らせ情報の取得時にサービスへ渡します。
''' </summary>
Public NotInheritable Class CloudDwldServiceData

	''' <summary>
	''' A separate singleton from DwldServiceData, so the cloud and on-premises flags are set
	''' independently.
	''' </summary>
	Private Shared ReadOnly m_Instance As New CloudDwldServiceData

	Private Sub New()
	End Sub

	Public Shared ReadOnly Property Instance() As CloudDwldServiceData
		Get
			Return m_Instance
		End Get
	End Property

	''' <summary>お知らせ情報を利用するか</summary>
	Public Property UseNoticeFlg As Boolean = True

End Class

''' <summary>
''' 既読にしたお知らせ情報。DwldNoticeCancelDs.Tables(0) の行 (NoticeKbn, NoticeID, UpdateTime "yyyy/MM/dd") と
''' 一致するお知らせは新着に数えません。
''' </summary>
Public NotInheritable Class DwldNoticeCancelSubData

	Private Shared ReadOnly m_Instance As New DwldNoticeCancelSubData

	Private Sub New()
		' The auto-property's New DataSet is assigned before this body runs, so Tables exists
		' here; all three columns are strings, so UpdateTime must be written in the same
		' "yyyy/MM/dd" text to match.
		Dim table As DataTable = DwldNoticeCancelDs.Tables.Add("DwldNoticeCancel")
		table.Columns.Add("NoticeKbn", GetType(String))
		table.Columns.Add("NoticeID", GetType(String))
		table.Columns.Add("UpdateTime", GetType(String))
	End Sub

	Public Shared ReadOnly Property Instance() As DwldNoticeCancelSubData
		Get
			Return m_Instance
		End Get
	End Property

	''' <summary>
	''' The reference is read-only, but the contents are not, so callers add and clear rows in this
	''' one table directly.
	''' </summary>
	Public ReadOnly Property DwldNoticeCancelDs As New DataSet

End Class
