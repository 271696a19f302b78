' Provides an UltraButton with designer defaults, Enter-key focus movement and item-help support.
' The constructor sets the cursor, back colour and hot tracking to the values their DefaultValue
' attributes declare, and attaches a one-item context menu. That menu item switches the owning
' FormBase into item-help mode and shows help. While HelpController reports item-help mode, clicks
' show help instead of raising Click, and the IJalnorexHelpControl members let help be redirected
' to another control.
Option Explicit On 
Option Strict On

Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Infragistics.Win.Misc
Imports Jalnorex.Pap05.Framework.Library.Attribute

	''' <summary>
''' 共通ベースのボタンです。
''' </summary>
	''' <remarks></remarks>
<ClassVersion("10.0.1")> _
Public Class JalnorexButton
		Inherits UltraButton
    Implements IJalnorexHelpControl

    ''' <summary>
    ''' Holds the cursor saved by SetHelpCursor, which ClearHelpCursor puts back.
    ''' </summary>
    Private holdCursor As System.Windows.Forms.Cursor

	Private m_ExecuteEnterClick As Boolean = True
	Private m_MoveShiftEnter As Boolean = False
	Private m_MenuHelpEnabled As Boolean = True

    ''' <summary>
    ''' When set, item help is shown for this control instead of for the button.
    ''' </summary>
    Private m_HelpControl As Control

    Protected WithEvents myContext As ContextMenu
    Protected WithEvents HelpMenu As MenuItem

    <Description("Enterでフォーカス移動する場合はTrue、移動しない場合はFalse")> _
    <DefaultValue(True)> _
    <Category("Jalnorex")> _
	Public Property ExecuteEnterClick() As Boolean
		Get
			Return Me.m_ExecuteEnterClick
		End Get
		Set(ByVal Value As Boolean)
			Me.m_ExecuteEnterClick = Value
		End Set
	End Property

	<Category("Jalnorex")> _
	<DefaultValue(False)> _
	<Description("Shift+Enterでフォーカス移動する場合はTrue、移動しない場合はFalse。このプロパティはExecuteEnterClickがFalseの場合だけ有効です。")> _
	Public Property MoveShiftEnter() As Boolean
		Get
			Return Me.m_MoveShiftEnter
		End Get
		Set(ByVal Value As Boolean)
			Me.m_MoveShiftEnter = Value
		End Set
	End Property

	<Description("コンテキストメニューの項目ヘルプの有効有無を設定、もしくは取得します。")> _
	<Category("Jalnorex")> _
	<DefaultValue(True)> _
	Public Property MenuHelpEnabled() As Boolean
		Get
			Return Me.m_MenuHelpEnabled
		End Get
		Set(ByVal value As Boolean)
			Me.m_MenuHelpEnabled = value
		End Set
	End Property

	<DefaultValue(GetType(System.Windows.Forms.Cursor), "Arrow")> _
	Public Overrides Property Cursor() As _
	Windows.Forms.Cursor
		Get
			Return MyBase.Cursor
		End Get
		Set(ByVal value As Windows.Forms.Cursor)
			MyBase.Cursor = value
		End Set
	End Property

	<DefaultValue(GetType(System.Drawing.Color), "ControlLight")> _
	Public Overrides Property BackColor() As System.Drawing.Color
		Get
			Return MyBase.BackColor
		End Get
		Set(ByVal value As System.Drawing.Color)
			MyBase.BackColor = value
		End Set
	End Property

	<DefaultValue(True)> _
	Public Property HotTracking() As Boolean
		Get
			Return MyBase.HotTracking
		End Get
		Set(ByVal value As Boolean)
			MyBase.HotTracking = value
		End Set
	End Property

    ''' <summary>
    ''' These assignments match the DefaultValue attributes on the overrides, so the designer treats
    ''' them as defaults and does not serialize them.
    ''' </summary>
    Public Sub New()
        'フィールドを初期化
        Cursor = Cursors.Arrow
        BackColor = SystemColors.ControlLight
        HotTracking = True
        'コンテキストメニュー
        EditContextMenu()
    End Sub
    ''' <summary>
    ''' コンテキストメニュー追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditContextMenu()
        Me.myContext = New ContextMenu
        Me.HelpMenu = New MenuItem("項目ヘルプ")
        Me.myContext.MenuItems.Add(Me.HelpMenu)
        Me.ContextMenu = Me.myContext
    End Sub

    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles myContext.Popup
        ' The help item is enabled only on a FormBase and only when MenuHelpEnabled is True.
        If TypeOf (Me.FindForm) Is FormBase Then
            Me.HelpMenu.Enabled = Me.MenuHelpEnabled
        Else
            Me.HelpMenu.Enabled = False
        End If
    End Sub

    Protected Overridable Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' Item-help mode is switched on for the owning form first. Help is then shown for the
        ' redirect target or, if none is set, for this button.
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))
        If Me.m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
        End If
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' In item-help mode the click shows help and base OnClick is skipped, so Click handlers do
        ' not run.
        If HelpController.Instance.IsItemHelp Then
            If Me.m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
            End If
        Else
            MyBase.OnClick(e)
        End If
    End Sub

	''' <summary>
''' Enterキー、Shift+Enterキーによるフォーカス制御
''' </summary>
''' <param name="keyData"></param>
''' <returns></returns>
''' <remarks></remarks>
	Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
		' Keys must match exactly, so Ctrl+Enter or Alt+Enter fall to Case Else. After focus
		' moves, Keys.None goes to the base so it has no Enter to act on. For example,
		' ExecuteEnterClick False with MoveShiftEnter True leaves Enter to the base, but
		' Shift+Enter still moves focus backward.
		Select Case keyData
			Case Keys.Enter
				If Me.m_ExecuteEnterClick Then
					Me.FindForm.SelectNextControl(Me, True, True, True, True)
					keyData = Keys.[None]
					Return MyBase.ProcessDialogKey(keyData)
				Else
					Return MyBase.ProcessDialogKey(keyData)
				End If
			' Shift+Enter moves focus backward when ExecuteEnterClick is True, or when it is False
			' and MoveShiftEnter is True.
			Case Keys.Shift Or Keys.Enter
				If Me.m_ExecuteEnterClick Then
					Me.FindForm.SelectNextControl(Me, False, True, True, True)
					keyData = Keys.[None]
					Return MyBase.ProcessDialogKey(keyData)
				Else
					If Me.m_MoveShiftEnter Then
						Me.FindForm.SelectNextControl(Me, False, True, True, True)
						keyData = Keys.[None]
						Return MyBase.ProcessDialogKey(keyData)
					Else
						Return MyBase.ProcessDialogKey(keyData)
					End If
				End If
			Case Else
				Return MyBase.ProcessDialogKey(keyData)
		End Select

	End Function

#Region " IJalnorexHelpControl メンバ "
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        Me.m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return Me.m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' ｶｰｿﾙに【？】マークを追加する
        'ヘルプ画面内の[?]アイコンでのItemヘルプの場合はExit
        If HelpController.Instance.IsItemHelp Then Exit Sub

        ' Saves the current cursor before swapping in the help cursor. Nothing changes while
        ' item-help mode is already active.
        Me.holdCursor = Me.Cursor
        Me.Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' ｶｰｿﾙの【？】マークを取り除く
        'ヘルプ画面内の[?]アイコンでのItemヘルプの場合はExit
        If Not HelpController.Instance.IsItemHelp Then Exit Sub

        ' Restores the saved cursor only while item-help mode is active; outside that mode the
        ' cursor is left as it is.
        MyBase.Cursor = Me.holdCursor
    End Sub
#End Region

    ''' <remarks>利用不可</remarks>
    Protected Overrides Function CalculateWidthAvailable(ByVal width As Integer) As Integer

    End Function

    ''' <summary>
    ''' A NullReferenceException from the base handler is swallowed, while other exceptions still
    ''' propagate.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        Try
            MyBase.OnLostFocus(e)
        Catch ex As System.NullReferenceException
            Exit Sub
        End Try
    End Sub

End Class
