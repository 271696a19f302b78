' Link label that takes part in the item-help mode run by HelpController.Instance. While
' IsItemHelp is true, a click shows help and the normal click and mouse-down handling is skipped.
' Help is shown for the control set with SetHelpControl, or for the label itself when none is set.
' SetHelpCursor and ClearHelpCursor swap the cursor and link area out and back. Enter and
' Shift+Enter move focus like Tab and Shift+Tab.
Imports System.ComponentModel

Public Class JalnorexLinkLabel
	Inherits LinkLabel
	Implements IJalnorexHelpControl

#Region "プライベート変数宣言"
	'=========================================================================
	' プライベート変数宣言
	'=========================================================================

	Private holdCursor As Cursor
	''' <summary>
	''' Link area saved by SetHelpCursor and put back by ClearHelpCursor; it holds a meaningful
	''' value only after SetHelpCursor has run.
	''' </summary>
	Private holdLinkArea As LinkArea
	''' <summary>
	''' Control whose help is shown instead of this label's; Nothing means the label's own help.
	''' </summary>
	Private m_HelpControl As Control
#End Region

#Region "プロパティ"
	'=========================================================================
	'プロパティ
	'=========================================================================
	<DefaultValue(GetType(Cursor), "Arrow")> _
	Public Overloads Overrides Property Cursor() As Cursor
		Get
			' The DefaultValue of Arrow on this pass-through override matches the cursor set in
			' the constructor, so the designer treats Arrow as unchanged.
			Return MyBase.Cursor
		End Get
		Set(ByVal value As Cursor)
			MyBase.Cursor = value
		End Set
	End Property
#End Region

#Region "コンストラクタ"
	'=========================================================================
	'コンストラクタ
	'=========================================================================

	Public Sub New()
		MyBase.New()
		'マウスカーソルの設定
		MyBase.Cursor = Cursors.Arrow
	End Sub
#End Region

#Region "クリックイベント"
	'=========================================================================
	'クリックイベント
	'=========================================================================
	Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
		' In help mode the click is consumed: help is shown and MyBase.OnClick is not called, so
		' no Click event follows.
		If HelpController.Instance.IsItemHelp = True Then
			If m_HelpControl Is Nothing Then
				HelpController.Instance.ShowItemHelp(Me)
			Else
				HelpController.Instance.ShowItemHelp(m_HelpControl)
			End If
			Return
		End If
		MyBase.OnClick(e)
	End Sub


	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
		' Mouse-down is swallowed in help mode, so the base class neither starts link handling nor
		' raises MouseDown; the help itself comes from OnClick.
		If HelpController.Instance.IsItemHelp = True Then
			Return
		End If
		MyBase.OnMouseDown(e)
	End Sub
#End Region

#Region "Enterキー"
	'=========================================================================
	'Enterキー
	'=========================================================================
	Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
		'Enterキー押下時を「Tab」キーに、Shift+Enterキー押下時を「Shift+Tab」に変換
		If keyData = Keys.Enter Then
			keyData = Keys.Tab
		ElseIf keyData = (Keys.Enter Or Keys.Shift) Then
			keyData = Keys.Tab Or Keys.Shift
		End If
		' The rewritten key goes to the base, so Enter moves focus on as Tab would.
		Return MyBase.ProcessDialogKey(keyData)
	End Function
#End Region

	'=========================================================================
	'#項目設定
	'=========================================================================

#Region "項目設定"
	Public Sub SetHelpControl(ByVal HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
		m_HelpControl = HelpControl
	End Sub

	Public Function GetHelpControl() As Control Implements IJalnorexHelpControl.GetHelpControl
		Return m_HelpControl
	End Function

	Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
		' Returns early when help mode is already on, so a repeated call cannot overwrite the
		' saved values with the help ones; it has to run before help mode is switched on.
		If HelpController.Instance.IsItemHelp = True Then Return
		holdCursor = Me.Cursor
		Me.Cursor = Cursors.Help

		holdLinkArea = Me.LinkArea
		' Nothing gives an empty LinkArea (start 0, length 0), so no part of the text acts as a
		' link while help mode lasts.
		Me.LinkArea = Nothing
	End Sub

	Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
		' Restores only while help mode is still on, so it must be called before IsItemHelp turns
		' false; otherwise the help cursor and empty link area remain.
		If HelpController.Instance.IsItemHelp = False Then Return
		MyBase.Cursor = holdCursor
		Me.LinkArea = holdLinkArea
	End Sub
#End Region

End Class
