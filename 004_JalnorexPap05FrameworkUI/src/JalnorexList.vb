' GrapeCity list box with a fixed single border that recolours itself while focused, moves focus
' on Enter or Tab, and joins HelpController's item-help mode. Its right-click menu has one
' item-help entry, enabled only when the control sits on a FormBase; choosing it switches that
' form into item-help mode and shows help at once. While help mode is on, a mouse-down shows help
' and clicks are dropped. Help is shown for the control set by SetHelpControl, or for the list
' itself when none is set.
Imports System.ComponentModel

''' <summary>
''' リストボックスコントロール
''' </summary>
<Library.Attribute.ClassVersionAttribute("10.0.0")>
Public Class JalnorexList
    Inherits GrapeCity.Win.Input.List
    Implements IJalnorexHelpControl

    '=========================================================================
    'プライベート変数宣言
    '=========================================================================
    Private holdCursor As Cursor
    ''' <summary>
    ''' Default focus colours; they agree with the DefaultValue attributes on FocusForeColor and
    ''' FocusBackColor, so the designer does not write them out unless changed.
    ''' </summary>
    Private m_FocusForeColor As Color = System.Drawing.SystemColors.WindowText
    Private m_FocusBackColor As Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(189, Byte), Integer))
    Private m_HelpControl As Control

    ''' <summary>
    ''' Colours in effect before the control gained focus, captured on Enter and written back on
    ''' Leave.
    ''' </summary>
    Dim holdForeColor As Color
    Dim holdBackColor As Color

    '=========================================================================
    ' プロパティ
    '=========================================================================
    Private WithEvents myContext As ContextMenu
    ''' <summary>
    ''' WithEvents on the menu and its item is what connects the Popup and Click handlers below.
    ''' </summary>
    Private WithEvents HelpMenu As MenuItem
    ''' <summary>
    ''' フォーカス受取った時のフォアカラー
    ''' </summary>
    <Description("フォーカスを受取った時のフォアカラーの色を選択"), _
     Category("Jalnorex"), _
     DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property FocusForeColor() As Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal Value As Color)
            m_FocusForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' フォーカス受取った時のバックカラー
    ''' </summary>
    <Category("Jalnorex"), _
     Description("フォーカスを受取った時のバックカラーの色を選択"), _
     DefaultValue(GetType(System.Drawing.Color), "244,226,189")> _
    Public Property FocusBackColor() As Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal Value As Color)
            m_FocusBackColor = Value
        End Set
    End Property

    <DefaultValue(GetType(Cursor), "Arrow")> _
    Public Overloads Overrides Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal value As Cursor)
            MyBase.Cursor = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        MyBase.Cursor = Cursors.Arrow

        '右クリックメニューの設定
        EditContextMenu()
    End Sub

    '---------------------------------------------------------------------
    ' 右クリックメニューコントロール
    '---------------------------------------------------------------------
    Private Sub EditContextMenu()
        ' Replaces any ContextMenu already assigned; the single entry is HelpMenu, whose Click
        ' goes to HelpMenu_Click.
        myContext = New ContextMenu()
        HelpMenu = New MenuItem("項目ヘルプ")
        myContext.MenuItems.Add(HelpMenu)
        Me.ContextMenu = myContext
    End Sub

    '---------------------------------------------------------------------
    ' popupイベント
    '---------------------------------------------------------------------
    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles myContext.Popup
        'This.FindFormはFormオブジェクトが返る
        Dim myControlParent As System.Windows.Forms.Form
        ' FindForm returns the top-level form rather than the direct parent, so a list inside a
        ' panel or group box on a FormBase still gets the item enabled.
        myControlParent = Me.FindForm

        '親がFormBaseの場合は項目ヘルプを有効にする
        If TypeOf myControlParent Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub

    '---------------------------------------------------------------------
    ' HelpMenu_Clickイベント
    '---------------------------------------------------------------------
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' Help mode is switched on for the owning form first, then help is shown; the menu item is
        ' enabled only when FindForm is a FormBase, so the cast holds when reached from the menu.
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))
        If m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub

    '------------------------------------------------------------------
    'Enterイベント
    '------------------------------------------------------------------
    Private Sub JalnorexList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        'フォーカス受取った時、入力可にバックカラーを保持する。
        holdForeColor = Me.ForeColor
        holdBackColor = Me.BackColor
        Me.ForeColor = Me.FocusForeColor
        Me.BackColor = Me.FocusBackColor
    End Sub

    '------------------------------------------------------------------
    'Leaveイベント
    '------------------------------------------------------------------
    Private Sub JalnorexList_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        'フォーカス解除の時、入力不可にバックカラーを保持する。
        Me.ForeColor = holdForeColor
        ' Writes back the pair saved on Enter, so a ForeColor or BackColor set while the list had
        ' focus is lost when focus leaves.
        Me.BackColor = holdBackColor
    End Sub

    Private Sub JalnorexList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Both Enter and Tab move focus here, and e.Handled keeps the list from acting on the key
        ' itself.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            Dim forward As Boolean
            ' Not binds looser than =, so this is Not (Modifiers = Shift): only Shift alone goes
            ' backward, while no modifier or Shift with Ctrl goes forward.
            forward = Not e.Modifiers = Keys.Shift
            ' Arguments: tab-stop controls only, nested containers included, wrapping from the
            ' last control back to the first.
            Me.FindForm.SelectNextControl(Me, forward, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' 再描画
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub EndUpdate()
        ' Refresh after the base EndUpdate repaints the control immediately.
        MyBase.EndUpdate()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' クリックイベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' In help mode help is raised from OnMouseDown, so the click that follows is dropped
        ' rather than reaching the base.
        If HelpController.Instance.IsItemHelp = True Then Return

        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' マウスダウンイベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Help is shown on mouse-down, before the base can act on the press; the base handler and
        ' the MouseDown event are skipped.
        If HelpController.Instance.IsItemHelp = True Then
            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub

    '=========================================================================
    '#項目設定
    '=========================================================================
    Public Sub SetHelpControl(ByVal HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Skips when help mode is already on, so the saved cursor stays the one from before help;
        ' only the cursor is swapped, the items stay as they are.
        If HelpController.Instance.IsItemHelp = True Then Return
        holdCursor = Me.Cursor
        Me.Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Restores only while help mode is still on, so it must run before IsItemHelp is cleared.
        If HelpController.Instance.IsItemHelp = False Then Return
        Me.Cursor = holdCursor
    End Sub
End Class
