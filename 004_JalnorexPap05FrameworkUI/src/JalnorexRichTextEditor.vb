' Rich text box with focus colours, an error highlight, Enter-key navigation, a context menu and
' item help driven by HelpController. Enter saves the current colours into the held fields and
' shows the focus colours; Leave puts the held colours back. IsActived records which of the two
' sets is on screen. SetError and ClearError check IsActived to decide whether to swap the visible
' colours or the held ones, so an error set while focused appears once focus leaves. Any text
' change clears the error, and DBValue exchanges the content as RTF or DBNull.
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports System.ComponentModel

<ClassVersion("10.0.0")> _
<Designer(GetType(JalnorexRichTextEditor.Design))> _
Public Class JalnorexRichTextEditor
    Inherits RichTextBox
    Implements IJalnorexHelpControl, IJalnorexErrorControl

    ''' <summary>
    ''' Control whose help is shown in place of this one in item-help mode; Nothing means this
    ''' control.
    ''' </summary>
    Private m_HelpControl As Control
    Private m_IsError As Boolean = False

    <Category("Jalnorex"), _
     Description("フォーカスを受取った時のフォアカラーの色を選択"), _
     DefaultValue(GetType(Color), "WindowText")> _
    Public Property FocusForeColor() As Color = SystemColors.WindowText
    <Category("Jalnorex"), _
     Description("フォーカスを受取った時のバックカラーの色を選択"), _
     DefaultValue(GetType(Color), "244,226,189")> _
    Public Property FocusBackColor() As Color = Color.FromArgb(244, 226, 189)

#Region "DBValue"

    ''' <summary>
    ''' DBへの連結コントロールにおいて使用。
    ''' </summary>
    <Category("Jalnorex"), _
     Description("DBから値を取得する場合に使用する")> _
    Public Property DBValue() As Object
        Get
            ' Empty text maps to DBNull. Otherwise the full RTF markup is returned rather than the
            ' plain text, so formatting survives a round trip.
            If Text = "" Or Text Is Nothing Then
                Return DBNull.Value
            Else
                Return Rtf
            End If
        End Get
        Set(ByVal value As Object)
            ' DBNull clears the content; any other value is converted to a String and loaded as
            ' RTF.
            If value Is DBNull.Value Then
                Rtf = Nothing
            Else
                Rtf = CType(value, String)
            End If
        End Set
    End Property

#End Region

    <Category("Jalnorex"), _
     Description("コントロールがエラー状態の場合True、それ以外False"), _
     Browsable(False)> _
    Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
        Get
            Return m_IsError
        End Get
    End Property

#Region "コンストラクタ"
    Public Sub New()
        EditContextMenu()

    End Sub

#End Region

#Region "JalnorexRichTextEditorの処理"

#Region "初期処理"
    ''' <summary>
    ''' True between Enter and Leave. Error handling uses it to tell whether the focus colours are
    ''' the ones on screen.
    ''' </summary>
    Protected IsActived As Boolean = False
#End Region


#Region "フォーカスの設定 ロストフォーカス"
    ''' <summary>
    ''' Colours that Leave restores. Enter takes them, and SetError and ClearError rewrite them
    ''' while the control is focused.
    ''' </summary>
    Protected holdForeColor As Color
    Protected holdBackColor As Color
    ''' <summary>
    ''' Colours from before SetError, which ClearError puts back.
    ''' </summary>
    Protected holdErrForeColor As Color
    Protected holdErrBackColor As Color
    Private Sub JalnorexRichTextEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' The held colours are taken before the focus colours overwrite them. In the other order,
        ' Leave would restore the focus colours.
        holdForeColor = MyBase.ForeColor
        holdBackColor = MyBase.BackColor
        MyBase.ForeColor = FocusForeColor
        MyBase.BackColor = FocusBackColor
        IsActived = True
    End Sub

    Private Sub JalnorexRichTextEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        MyBase.ForeColor = holdForeColor
        MyBase.BackColor = holdBackColor
        IsActived = False
    End Sub
#End Region

#Region "キー入荷監視"
    Private Sub JalnorexRichTextEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter without Ctrl or Alt moves focus instead of adding a line, and Shift+Enter moves
        ' backward. The whole modifier set is compared, so Ctrl+Shift+Enter moves forward, while
        ' Ctrl+Enter and Alt+Enter reach the rich text box.
        If e.KeyCode = Keys.Enter Then
            If Not e.Modifiers = Keys.Control And Not e.Modifiers = Keys.Alt Then
                Dim Direction As Boolean = Not e.Modifiers = Keys.Shift
                ' Moves to tab-stop controls only, searching nested containers and wrapping at the
                ' ends. Handled keeps the rich text box from also acting on the key.
                FindForm.SelectNextControl(Me, Direction, True, True, True)
                e.Handled = True
            End If
        End If
    End Sub

#End Region

#Region "クリック イベント処理"
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode a mouse press shows help and never reaches the base class, so the
        ' caret and selection do not change. OnClick is suppressed the same way.
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If HelpController.Instance.IsItemHelp Then Return
        MyBase.OnClick(e)
    End Sub

#End Region

#Region "テキストチェンジ"
    Private Sub JalnorexRichTextEditor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        ' Any edit removes the error highlight.
        Me.ClearError()
    End Sub

#End Region

#End Region

#Region "追加メニュー関数"
    Private WithEvents MyContext As ContextMenu
    Private WithEvents UndoMenu As MenuItem
    Private WithEvents CutMenu As MenuItem
    Private WithEvents CopyMenu As MenuItem
    Private WithEvents PasteMenu As MenuItem
    Private WithEvents SelectAllMenu As MenuItem
    Private WithEvents HelpMenu As MenuItem


    Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup
        ' Focusing before the checks makes the menu commands act on this control.
        Me.Focus()
        UndoMenu.Enabled = Me.CanUndo

        'Cut Copy Menu
        If Me.SelectedText.Length = 0 Then
            CutMenu.Enabled = False
            CopyMenu.Enabled = False
        Else
            CutMenu.Enabled = True
            CopyMenu.Enabled = True
        End If

        'Paste Menu
        If Clipboard.GetDataObject Is Nothing Then
            PasteMenu.Enabled = False
        Else
            PasteMenu.Enabled = True
        End If

        'Select All Menu( none select text )
        If Me.Text.Length = 0 Then
            SelectAllMenu.Enabled = False
        Else
            SelectAllMenu.Enabled = True
        End If

        ' Item help is offered only on FormBase forms.
        If TypeOf Me.FindForm Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If

    End Sub

    Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenu.Click
        Me.Cut()
    End Sub

    Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
        Me.Copy()
    End Sub


    Private Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
        Me.Paste()
    End Sub

    Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
        Me.SelectAll()
    End Sub

    Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
        Me.Undo()
    End Sub

    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' Switches the form into item-help mode, then shows help for this control at once.
        HelpController.Instance.SetItemHelpMode(Me.FindForm)
        If m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub

    Private Sub EditContextMenu()
        MyContext = New ContextMenu()
        UndoMenu = New MenuItem("元に戻す(&U)")
        CutMenu = New MenuItem("切り取り(&T)")
        CopyMenu = New MenuItem("コピー(&C)")
        PasteMenu = New MenuItem("貼り付け(&P)")
        SelectAllMenu = New MenuItem("すべて選択(&A)")
        HelpMenu = New MenuItem("項目ヘルプ")
        MyContext.MenuItems.Add(UndoMenu)
        ' Adding the string "-" inserts a separator.
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(CutMenu)
        MyContext.MenuItems.Add(CopyMenu)
        MyContext.MenuItems.Add(PasteMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(SelectAllMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(HelpMenu)

        ' Replaces any context menu the control had.
        ContextMenu = MyContext
    End Sub
#End Region

#Region "エラー手続き"

    ' エラー状態をクリア
    ' List: (1)
    ' エラーの状態をクリアするメソッドです。
    Public Sub ClearError() Implements IJalnorexErrorControl.ClearError
        ' Does nothing unless the control is in error. While focused, the saved pre-error colours
        ' go into the held fields so that Leave restores them; otherwise they are applied
        ' directly.
        If IsError Then
            If IsActived Then
                holdForeColor = holdErrForeColor
                holdBackColor = holdErrBackColor
            Else
                Me.ForeColor = holdErrForeColor
                Me.BackColor = holdErrBackColor

            End If
            Me.m_IsError = False
        End If
    End Sub

    ' エラー状態をセット
    ' List: (2), (3)
    ' エラーの状態をセットするためのメソッドです。
    Public Sub SetError() Implements IJalnorexErrorControl.SetError
        ' The IsError guard keeps a second call from saving the red colours as the ones to return
        ' to. Example: focused with a white held background, SetError saves white into the error
        ' fields and holds white text on 255,48,48. Leave then shows the red, and ClearError later
        ' brings the white back.
        If Not IsError Then

            If IsActived Then
                holdErrForeColor = holdForeColor
                holdErrBackColor = holdBackColor

                holdForeColor = Color.White
                holdBackColor = Color.FromArgb(255, 48, 48)
            Else

                holdErrForeColor = Me.ForeColor
                holdErrBackColor = Me.BackColor

                Me.ForeColor = Color.White
                Me.BackColor = Color.FromArgb(255, 48, 48)
            End If

            m_IsError = True

        End If
    End Sub
    ' エラー状態をセット
    ' List: (2), (3)
    ' エラーの状態をセットするためのメソッドです。
    Public Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) _
    Implements IJalnorexErrorControl.SetError
        ' Caption and text are not used; only the colour state changes.
        SetError()
    End Sub

    ' クリックカーソルをデフォルトに戻す（必要の時）
    ' List: (4)
    ' マウスクリックした時に変わるカーソルをデフォルトに戻すためのメソッドです。
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' The cursor is reset only while item help is on.
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If
        ResetCursor()
    End Sub

    ' ヘルプするコントロールに取得
    ' List: (5)
    ' ヘルプを呼びコントロールに対してコントロールを取得します。
    Public Function GetHelpControl() As Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function
    ' ヘルプするコントロールにセット
    ' List: (6)
    ' ヘルプを呼びコントロールに対してコントロールをセットします。
    Public Sub SetHelpControl(ByVal HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    ' クリックカーソルをヘルプのカーソルに変わる
    ' List: (7)
    ' マウスクリックした時にカーソルを変わりマウスポインタをヘルプカーソルに設定します。
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Does nothing if item help is already on; otherwise the Help cursor is set.
        If HelpController.Instance.IsItemHelp Then Return
        Cursor = Cursors.Arrow
        Cursor = Cursors.Help
    End Sub

#End Region

#Region "デザイナーの設定"

    Friend Class Design
        Inherits System.Windows.Forms.Design.ControlDesigner

#Region "デフォルト値の設定"

        ''' <summary>
        ''' DBValue is removed from the designer's property list, so it is neither shown nor
        ''' serialized at design time.
        ''' </summary>
        Protected Overloads Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub

#End Region

    End Class

#End Region

End Class
