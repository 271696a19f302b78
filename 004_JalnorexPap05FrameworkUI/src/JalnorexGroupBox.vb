' A group box that takes part in an item-help mode run by the shared HelpController. The
' constructor attaches a one-item context menu, and its Popup handler enables that item only on a
' FormBase form. Choosing the item switches the form into item-help mode and shows help. While
' that mode is on, mouse-downs show help instead of running the normal handling, and clicks are
' swallowed. Help goes to the control stored through SetHelpControl, or to the group box itself
' when none is set.
Imports Infragistics.Win.Misc
Imports System.ComponentModel

''' <summary>
''' <!--en-->
''' Control inherited Infragistics.Win.Misc.UltraGroupBox.<br/>
''' This control supports displaying description of Control choosen from RightMouse Menu "HelpMenu".<br/>
''' </summary>
Public Class JalnorexGroupBox
	Inherits Infragistics.Win.Misc.UltraGroupBox
	Implements IJalnorexHelpControl

	''' <summary>
	''' Cursor saved by SetHelpCursor and written back by ClearHelpCursor; it stays Nothing until
	''' SetHelpCursor has run while help mode was off.
	''' </summary>
	Private holdCursor As Cursor

	''' <summary>
	''' Construct of JalnorexGroupBox <br/>
	''' </summary>
	Public Sub New()
		Me.Cursor = Cursors.Arrow
		Me.EditContextMenu()
	End Sub

	Private m_HelpControl As Control
	
	''' <summary>
	''' The default matches the Arrow cursor set in the constructor, so the designer treats Arrow as
	''' unchanged.
	''' </summary>
	<DefaultValue(GetType(Cursor), "Arrow")> _
	Public Overrides Property Cursor() As Cursor
		Get
			Return MyBase.Cursor
		End Get
           Set(ByVal value As Cursor)
               MyBase.Cursor = value
           End Set
	End Property

	Private WithEvents myContext As System.Windows.Forms.ContextMenu
	Private WithEvents HelpMenu As System.Windows.Forms.MenuItem


	Private Sub EditContextMenu()
		'メニュー初期化
		myContext = New ContextMenu()
		HelpMenu = New MenuItem("項目ヘルプ")
		Me.myContext.MenuItems.Add(Me.HelpMenu)
		Me.ContextMenu = myContext
	End Sub
	Private Sub mycontext_popup( _
	 ByVal sender As Object, ByVal e As System.EventArgs) _
	 Handles myContext.Popup
		' FindForm gives Nothing when the box is not on a form, and TypeOf on Nothing is False, so
		' the help item is then disabled.
		If Not TypeOf Me.FindForm Is FormBase Then
			HelpMenu.Enabled = False
		Else
			HelpMenu.Enabled = True
		End If
	End Sub

	Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
		' 「項目ヘルプ」 メニュー選択
		'カーソルは呼び出し先がヘルプカーソルにする
		HelpController.Instance.SetItemHelpMode(Me.FindForm)
		If Me.m_HelpControl Is Nothing Then
			HelpController.Instance.ShowItemHelp(Me)
		Else
			HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
		End If
	End Sub

	Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
		If HelpController.Instance.IsItemHelp Then
			' 項目ヘルプ中ならフォーカス変更をしなくする
			Exit Sub
		End If
		MyBase.OnClick(e)
	End Sub

	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
		If HelpController.Instance.IsItemHelp Then
			'項目ヘルプ中だったら
			If Me.m_HelpControl Is Nothing Then
				HelpController.Instance.ShowItemHelp(Me)
			Else
				HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
			End If
		Else
			MyBase.OnMouseDown(e)
		End If
	End Sub

#Region "インターフェース実装 - IHelpControl"

	Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
		m_HelpControl = HelpControl
	End Sub

	Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
		Return m_HelpControl
	End Function

#End Region
	''' <summary>
	''' Set the Cursor to question-mark-arrow when Help switch on.<br/>
	''' </summary>
	Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
		' The cursor is saved only while help mode is off, so a call made during help mode cannot
		' overwrite holdCursor with the Help cursor.
		If HelpController.Instance.IsItemHelp Then
			Exit Sub
		End If
		Me.holdCursor = Me.Cursor
		Me.Cursor = Cursors.Help
	End Sub
	''' <summary>
	''' Reset the Cursor when Help switch off.<br/>
	''' </summary>
	Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
		' The saved cursor is restored only while help mode still reports on.
		If HelpController.Instance.IsItemHelp = False Then
			Exit Sub
		End If
		MyBase.Cursor = Me.holdCursor
	End Sub

	''' <summary>
	''' Change the ForeColor to Blue. <br/>
	''' </summary>
	Protected Overrides Sub OnCreateControl()
		' Blue is applied only when no header colour was set before the control is created, so a
		' colour chosen earlier is kept.
		If Me.HeaderAppearance.ForeColor.IsEmpty Then
			Me.HeaderAppearance.ForeColor = Color.Blue
		End If
		MyBase.OnCreateControl()
	End Sub
End Class
