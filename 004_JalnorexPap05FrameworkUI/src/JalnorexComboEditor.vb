' Extends the GrapeCity Combo input control with focus colouring, an error display, a rebuilt
' context menu, a length limit and item-help support. On Enter the current colours are saved and
' replaced by the focus colours, and on Leave they are put back. SetError and ClearError swap in
' red error colours and an error tip. They write into the saved colours while the control has
' focus and into the live colours otherwise, so the two paths share the hold fields with the Enter
' and Leave handlers. Typed edits over MaxLength, counted in Shift_JIS bytes or in characters, are
' cancelled, while assigned text is truncated. In item-help mode, set through HelpController,
' clicks show help instead of acting on the control.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms.Design
Imports GrapeCity.Win.Input
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' The Designer attribute links the nested Design class, which reports FixedSingle and SteelBlue as
''' the defaults, matching what the constructor sets, so the designer does not write these values
''' out when they are unchanged.
''' </summary>
<ClassVersionAttribute("10.0.0")> _
<Designer(GetType(JalnorexComboEditor.Design))> _
Public Class JalnorexComboEditor
    Inherits Combo
    Implements IJalnorexErrorControl, IJalnorexHelpControl

#Region "メンバー変数"
    Private m_FocusForeColor As Color = SystemColors.WindowText 'フォーカスを受取った時のフォアカラーの色
    ''' <summary>
    ''' This default matches the "244,226,189" DefaultValue on FocusBackColor, so the designer
    ''' treats that colour as unchanged.
    ''' </summary>
    Private m_FocusBackColor As Color = Color.FromArgb(244, 226, 189) 'フォーカスを受取った時のバックカラーの色
    Private m_FocusLiteralColor As Color = SystemColors.WindowText 'フォーカスを受取った時のテキストカラーの色
    ''' <summary>
    ''' Filled on Enter and restored on Leave. While the control has focus, SetError and ClearError
    ''' change these fields rather than the live colours, so the change shows only once focus
    ''' leaves.
    ''' </summary>
    Protected holdForeColor As Color 'フォーカスを失った時のフォアカラーの色
    Protected holdBackColor As Color 'フォーカスを失った時のバックカラーの色
    Protected holdLiteralColor As Color 'フォーカスを失った時のテキストカラーの色

    ''' <summary>
    ''' The colours in effect before SetError, which ClearError puts back.
    ''' </summary>
    Private holdErrForeColor As Color
    Private holdErrBackColor As Color

    ''' <summary>
    ''' The tip in effect before SetError, which ClearError puts back.
    ''' </summary>
    Private holdErrTipInfo As TipInfo
    Private holdErrLiteralColor As Color

    Private m_IsError As Boolean = False
    ''' <summary>
    ''' True between Enter and Leave; it tells SetError and ClearError which set of colours to
    ''' change.
    ''' </summary>
    Protected IsActived As Boolean = False
#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Declared WithEvents, so each time EditContextMenu assigns a new menu or item, the Handles
    ''' clauses below move their handlers to the new object.
    ''' </summary>
    Private WithEvents MyContext As ContextMenu
    Private WithEvents UndoMenu As MenuItem
    Private WithEvents CutMenu As MenuItem
    Private WithEvents CopyMenu As MenuItem
    Private WithEvents PasteMenu As MenuItem
    Private WithEvents SelectAllMenu As MenuItem
    Private WithEvents LeftMenu As MenuItem
    Private WithEvents RightMenu As MenuItem
    Private WithEvents CenterMenu As MenuItem

    Protected WithEvents HelpMenu As MenuItem

    ''' <summary>
    ''' A value of 0 turns the length limit off.
    ''' </summary>
    Private m_MaxLength As Integer = 0
    ''' <summary>
    ''' When True the limit counts Shift_JIS bytes; when False it counts string characters.
    ''' </summary>
    Private m_LengthAsByte As Boolean = True

    ''' <summary>
    ''' When this is set, help requests show help for this control instead of for the combo itself.
    ''' </summary>
    Private m_HelpControl As Control

#End Region

#Region "コンストラクタ"
    Public Sub New()
        MyBase.New()

        Me.BorderStyle = BorderStyle.FixedSingle
        Me.SingleBorderColor = Color.SteelBlue

        ' Removes the F2 shortcut. Enter then moves focus to the next control and Shift+Enter to
        ' the previous one.
        MyBase.Shortcuts.Remove(System.Windows.Forms.Keys.F2)
        MyBase.Shortcuts.Add(System.Windows.Forms.Keys.Enter, KeyActions.NextControl)
        MyBase.Shortcuts.Add(System.Windows.Forms.Keys.Enter Or System.Windows.Forms.Keys.Shift, KeyActions.PreviousControl)

        ' Must run before the next lines, because it creates LeftMenu, RightMenu and CenterMenu.
        EditContextMenu() 'コンテキストメニュー編集

        ' The alignment items start disabled, matching DefaultValue(False) on MenuLeftEnabled,
        ' MenuRightEnabled and MenuCenterEnabled.
        LeftMenu.Enabled = False
        RightMenu.Enabled = False
        CenterMenu.Enabled = False

    End Sub
#End Region

#Region "イベントプロシージャー"

    ''Tip表示を行う為に、Enterは常に呼ぶ
    Private Sub JalnorexCombo_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' A tip is shown only when its caption is not empty, so an error tip set by
        ' SetError(caption, text) appears on the next Enter.
        If Me.TipInfo.Caption <> "" Then
            Me.ShowTip()
        End If

        ' If SetError ran while the control had no focus, these are the red colours, so Leave
        ' restores red and not the original colours.
        holdForeColor = Me.ForeColor
        holdBackColor = Me.BackColor
        holdLiteralColor = Me.LiteralColor

        Me.ForeColor = FocusForeColor
        Me.BackColor = FocusBackColor
        Me.LiteralColor = FocusLiteralColor

        IsActived = True

    End Sub

    Private Sub JalnorexCombo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

        ' Undoes the Enter handler, restoring whatever the hold fields contain now, including any
        ' changes SetError or ClearError made while focused.
        Me.CloseTip()

        Me.ForeColor = holdForeColor
        Me.BackColor = holdBackColor
        Me.LiteralColor = holdLiteralColor

        IsActived = False

    End Sub

    Private Sub JalnorexComboEditor_TextChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.TextChanged
        ' Any text or selection change ends the error state, so assigning Text after SetError
        ' clears the error again. Set the value first and then call SetError.
        ClearError()
    End Sub

    Private Sub JalnorexComboEditor_SelectedIndexChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        ClearError()
    End Sub

    'コントロールをクリックしないようにする処理を追加
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' In item-help mode clicks are swallowed, so the control does not react to them.
        If HelpController.Instance.IsItemHelp = True Then
            Return
        End If
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode a mouse press shows help and is not passed to the base class, so the
        ' list does not open.
        If HelpController.Instance.IsItemHelp = True Then
            If Me.m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
            End If
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub

#End Region

#Region "DropDownList"
    Private Sub JalnorexComboEditor_DropDownStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DropDownStyleChanged
        ' A DropDownList has no editable text, so the edit menu is removed. Switching back builds
        ' new menu items, and the alignment items keep the MenuLeftEnabled, MenuRightEnabled and
        ' MenuCenterEnabled settings they had before.
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            ContextMenu = Nothing
        Else
            ' New MenuItem objects start enabled, so without saving these flags the alignment
            ' items would become enabled after the rebuild.
            Dim leftEnabled As Boolean = LeftMenu.Enabled
            Dim rightEnabled As Boolean = RightMenu.Enabled
            Dim centerEnabled As Boolean = CenterMenu.Enabled
            EditContextMenu()
            LeftMenu.Enabled = leftEnabled
            RightMenu.Enabled = rightEnabled
            CenterMenu.Enabled = centerEnabled
        End If
    End Sub
#End Region

#Region "Mehtod"

    ''エラーコントロールの解除
    Public Sub ClearError() Implements IJalnorexErrorControl.ClearError

        ' Does nothing when no error is set, so repeated calls are harmless.
        If Me.IsError Then
            ' With focus, only the saved colours are reset, so the focus colours stay while
            ' editing and the original colours return on Leave.
            If Me.IsActived = True Then
                holdForeColor = holdErrForeColor
                holdBackColor = holdErrBackColor
                holdLiteralColor = holdErrLiteralColor
            Else
                MyBase.ForeColor = holdErrForeColor
                MyBase.BackColor = holdErrBackColor
                MyBase.LiteralColor = holdErrLiteralColor
            End If
            ' Puts back the tip saved by SetError, replacing any error tip set by the two-argument
            ' overload.
            Me.TipInfo = holdErrTipInfo
            m_IsError = False
        End If

    End Sub


    ''エラーコントロールの設定
    Public Sub SetError() Implements IJalnorexErrorControl.SetError

        ' This guard keeps a second SetError from overwriting the saved original colours with the
        ' red ones.
        If Not Me.IsError Then
            If Me.IsActived = True Then
                holdErrForeColor = holdForeColor
                holdErrBackColor = holdBackColor
                holdErrLiteralColor = holdLiteralColor

                ' With focus, red is placed only in the saved colours, so the control keeps its
                ' focus colours and turns red when focus leaves.
                holdForeColor = Color.White
                holdBackColor = Color.FromArgb(255, 48, 48)
                holdLiteralColor = Color.White
            Else
                holdErrForeColor = MyBase.ForeColor
                holdErrBackColor = MyBase.BackColor
                holdErrLiteralColor = MyBase.LiteralColor
                MyBase.ForeColor = Color.White
                MyBase.BackColor = Color.FromArgb(255, 48, 48)
                MyBase.LiteralColor = Color.White

            End If

            holdErrTipInfo = New TipInfo
            ' Keeps the tip in effect before the error. The overload with a caption assigns a new
            ' TipInfo instead of editing this one.
            holdErrTipInfo = Me.TipInfo
            m_IsError = True
        End If

    End Sub

    ''エラーコントロールの設定
    ''引数付き
    Public Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) Implements IJalnorexErrorControl.SetError

        ' Runs first so the pre-error colours and tip are saved before the tip is replaced. If an
        ' error is already set, that call does nothing, and the tip saved by the first call stays
        ' the one ClearError restores.
        Me.SetError()

        ' An empty caption gives the error colours but keeps the existing tip.
        If ErrorCaption <> "" Then
            Me.TipInfo = New TipInfo
            Me.TipInfo.Caption = ErrorCaption
            Me.TipInfo.Text = ErrorText
            Me.TipInfo.Icon = IconType.Error
        End If

    End Sub

#End Region

#Region "Context Menu"

    ''コントロール編集時必要なメソッド

    ''編集時の自作コンテクストメニューを作成（有効無効をここで制御）
    Private Sub EditContextMenu()
        '項目ヘルプ追加に伴いorverrideプロパティ化
        If MyContext IsNot Nothing Then
            ' Called from the constructor and again whenever the style leaves DropDownList, so the
            ' old menu is disposed before a new one is built.
            MyContext.Dispose()
        End If
        MyContext = New ContextMenu
            UndoMenu = New MenuItem("元に戻す(&U)")
            CutMenu = New MenuItem("切り取り(&T)")
            CopyMenu = New MenuItem("コピー(&C)")
            PasteMenu = New MenuItem("貼り付け(&P)")
            SelectAllMenu = New MenuItem("すべて選択(&A)")
            LeftMenu = New MenuItem("左寄せ")
            RightMenu = New MenuItem("右寄せ")
            CenterMenu = New MenuItem("中央寄せ")
            HelpMenu = New MenuItem("項目ヘルプ")             'HELPメニュー 

        MyContext.MenuItems.Add(LeftMenu) '左寄せ
        MyContext.MenuItems.Add(RightMenu) '右寄せ
        MyContext.MenuItems.Add(CenterMenu) '中央寄せ
        MyContext.MenuItems.Add("-") 'スペース
        MyContext.MenuItems.Add(UndoMenu) '元に戻す
        MyContext.MenuItems.Add("-") 'スペース
        MyContext.MenuItems.Add(CutMenu) 'カットメニュー
        MyContext.MenuItems.Add(CopyMenu) 'コピーメニュー
        MyContext.MenuItems.Add(PasteMenu) '張り付けメニュー
        MyContext.MenuItems.Add("-") 'スペース
        MyContext.MenuItems.Add(SelectAllMenu) 'すべて選択
        MyContext.MenuItems.Add("-") 'スペース
        MyContext.MenuItems.Add(HelpMenu) 'ヘルプメニュー

        Me.ContextMenu = MyContext

    End Sub

    ''ポップアップ時イベント
    Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup
        ' Gives this control focus so that Cut, Copy, Paste and Undo act on it.
        Me.Focus() 'フォーカスを制御して、OKカーソルを表示
        ' Clears all three marks first, so any other TextHAlign value leaves none of them checked.
        LeftMenu.Checked = False
        CenterMenu.Checked = False
        RightMenu.Checked = False

        Select Case Me.TextHAlign
            Case AlignHorizontal.Left
                LeftMenu.Checked = True
            Case AlignHorizontal.Center
                CenterMenu.Checked = True
            Case AlignHorizontal.Right
                RightMenu.Checked = True
        End Select

        UndoMenu.Enabled = Me.CanUndo

        '選択中の文字があるか？
        If Me.SelectedText.Length = 0 Then
            CutMenu.Enabled = False
            CopyMenu.Enabled = False
        Else
            CutMenu.Enabled = True
            CopyMenu.Enabled = True
        End If

        ''クリップボードの中身が空ならPaste無効
        If Clipboard.GetDataObject Is Nothing Then
            PasteMenu.Enabled = False
        Else
            PasteMenu.Enabled = True
        End If

        'ｺﾝﾃﾝﾂがあればSelectAllを有効とする。SelectLengthの事
        If Me.Text.Length = 0 Then
            SelectAllMenu.Enabled = False
        Else
            SelectAllMenu.Enabled = True
        End If

        ''項目ヘルプ制御
        If TypeOf Me.FindForm Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub

#Region "メニューアイテム選択時イベント"

    ''切り取り
    Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenu.Click

        Me.Cut()

    End Sub

    ''コピー
    Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenu.Click

        Me.Copy()

    End Sub

    ''貼り付け
    Private Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click

        Me.Paste()

    End Sub

    ''すべて選択
    Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click

        Me.SelectAll()

    End Sub

    ''元に戻す
    Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoMenu.Click

        Me.Undo()

    End Sub

    ''左寄せ
    Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click

        ' Sets the alignment directly. The Popup handler reads it back to place the check mark
        ' next time.
        MyBase.TextHAlign = AlignHorizontal.Left

    End Sub

    ''右寄せ
    Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click

        MyBase.TextHAlign = AlignHorizontal.Right

    End Sub

    ''中央寄せ
    Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click

        MyBase.TextHAlign = AlignHorizontal.Center

    End Sub

    ''項目ヘルプ(HELPメニュー)
    Protected Overridable Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenu.Click
        ' Puts the form into item-help mode and then shows help at once for the chosen control.
        ' The Popup check keeps this cast from seeing any form other than a FormBase.
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm(), FormBase))
        If Me.m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
        End If
    End Sub

#End Region


#End Region

#Region "Help Control"
    ''項目ヘルプ用オリジナル(必要に応じて実装）
    ''ヘルプ表示コントロール設定
    Public Sub SetHelpControl(ByVal HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Passing Nothing makes help show for this control again.
        Me.m_HelpControl = HelpControl
    End Sub

    ''ヘルプ表示コントロール設定
    Public Function GetHelpControl() As Control Implements IJalnorexHelpControl.GetHelpControl
        Return Me.m_HelpControl
    End Function

    ''ヘルプカーソルの設定
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Returns without changing the cursor if item-help mode is already on.
        If HelpController.Instance.IsItemHelp = True Then
            Return
        End If
        Me.Cursor = Cursors.Arrow
        Me.Cursor = Cursors.Help
    End Sub

    ''ヘルプカーソルの解除
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Acts only while item-help mode is on; otherwise the cursor is left as it is.
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If
        Me.ResetCursor()
    End Sub

#End Region

#Region "Property"

    Public Overrides Property ControlEffect() As GrapeCity.Win.Input.ControlEffect
        Get
            Return MyBase.ControlEffect
        End Get
        Set(ByVal Value As GrapeCity.Win.Input.ControlEffect)
            ' Choosing Custom sets the single SteelBlue border again, the same look the
            ' constructor sets.
            MyBase.ControlEffect = Value
            If MyBase.ControlEffect = ControlEffect.Custom Then
                MyBase.BorderStyle = BorderStyle.FixedSingle
                MyBase.SingleBorderColor = Color.SteelBlue
            End If
        End Set
    End Property

    Private Sub JalnorexComboEditor_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles Me.TextChanging
        ' Cancels any edit whose result would go over the limit. Example with MaxLength 4 in byte
        ' mode: typing "あ" after "AB" gives 4 bytes and is accepted; typing "い" next gives 6 bytes
        ' and is cancelled.
        If m_MaxLength = 0 Then
            Exit Sub
        End If

        If m_LengthAsByte Then
            Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")

            If sjisEnc.GetByteCount(e.Result) > m_MaxLength Then
                e.Cancel = True
            End If
        Else
            ' Character mode uses String.Length, so "ABあ" counts as 3.
            If e.Result.Length > m_MaxLength Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigns myText to the base Text, cutting it to the limit first. The Text, MaxLength and
    ''' LengthAsByte setters all use it, so tightening a limit trims the text already shown.
    ''' </summary>
    Private Sub MaxLengthCheck(ByVal myText As String)
        If m_MaxLength = 0 Then
            MyBase.Text = myText
            Exit Sub
        End If

        If m_LengthAsByte Then
            Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
            If sjisEnc.GetByteCount(myText) > m_MaxLength Then
                ' Keeps the whole characters that fit in the first MaxLength bytes. Example:
                ' with MaxLength 4, "ABあい" is 6 Shift_JIS bytes, so the first 4 bytes give "ABあ";
                ' with MaxLength 3 it gives "AB".
                MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.MidB(myText, 1, m_MaxLength)
                Exit Sub
            End If
        Else
            If myText.Length > m_MaxLength Then
                ' Example: with MaxLength 3, "ABCDE" has 2 characters removed from index 3, giving
                ' "ABC".
                MyBase.Text = myText.Remove(m_MaxLength, myText.Length - m_MaxLength)
                Exit Sub
            End If
        End If
        MyBase.Text = myText
    End Sub

    Protected Overrides Sub OnCreateControl()
        ' Closes the list and, for the Custom effect, sets the SteelBlue single border again when
        ' the control is created.
        DroppedDown = False
        If MyBase.ControlEffect = GrapeCity.Win.Input.ControlEffect.Custom Then
            MyBase.BorderStyle = BorderStyle.FixedSingle
            MyBase.SingleBorderColor = Color.SteelBlue
        End If
        Me.CreateControl()
    End Sub

    ''コントロールに入力できる最大文字数
    <Description("コンボコントロールに入力できる最大文字数を取得または設定します"), _
    Category("動作"), _
    DefaultValue(0)> _
    Public Property MaxLength() As Integer

        Get
            Return m_MaxLength
        End Get
        Set(ByVal Value As Integer)
            ' The new limit is applied to the current text straight away.
            m_MaxLength = Value
            MaxLengthCheck(MyBase.Text)
        End Set

    End Property

    ''最大文字数のカウント基準
    <Category("動作"), _
    DefaultValue(True), _
    Description("入力可能な最大文字数をバイト単位と文字単位のどちらで指定するかを示す値を取得又は設定します")> _
    Public Property LengthAsByte() As Boolean

        Get
            Return m_LengthAsByte
        End Get
        Set(ByVal Value As Boolean)
            ' Switching between bytes and characters checks the current text again, since the same
            ' text can fit under one count and not the other.
            m_LengthAsByte = Value
            MaxLengthCheck(MyBase.Text)
        End Set

    End Property

    ''テキスト値
    ''gcのテキスト値を隠蔽をおこなわないと下位互換が取れません。
    <Description("コントロールの現在のテキストを取得または設定します。")> _
    <Category("表示")> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' Assigned text goes through MaxLengthCheck and is cut to fit, while typed edits over
            ' the limit are cancelled by the TextChanging handler.
            MaxLengthCheck(Value)
        End Set
    End Property

    ''フォーカスを受取った時のフォアカラーの色
    <CategoryAttribute("Jalnorex"), Description("フォーカスを受取った時のフォアカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property FocusForeColor() As System.Drawing.Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The focus colours are read only on Enter, so a change made while the control has
            ' focus shows from the next Enter.
            m_FocusForeColor = Value
        End Set
    End Property

    ''フォーカスを受取った時のバックカラーの色
    <CategoryAttribute("Jalnorex"), Description("フォーカスを受取った時のバックカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "244,226,189")> _
    Public Property FocusBackColor() As System.Drawing.Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusBackColor = Value
        End Set
    End Property

    ''フォーカスを受取った時のテキストカラーの色
    <CategoryAttribute("Jalnorex"), Description("フォーカスを受取った時のリテラルカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property FocusLiteralColor() As System.Drawing.Color
        Get
            Return m_FocusLiteralColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusLiteralColor = Value
        End Set
    End Property

    ''コンテキスト左寄せ設定
    <CategoryAttribute("Jalnorex"), Description("コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse"), DefaultValue(False)> _
    Public Property MenuLeftEnabled() As Boolean
        Get
            ' These three properties read and write the menu items directly. The
            ' DropDownStyleChanged handler keeps the flags across a menu rebuild.
            Return LeftMenu.Enabled
        End Get
        Set(ByVal value As Boolean)
            LeftMenu.Enabled = value
        End Set
    End Property

    ''コンテキスト右寄せ設定
    <CategoryAttribute("Jalnorex"), Description("コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse"), DefaultValue(False)> _
    Public Property MenuRightEnabled() As Boolean
        Get
            Return RightMenu.Enabled
        End Get
        Set(ByVal value As Boolean)
            RightMenu.Enabled = value
        End Set
    End Property

    ''コンテキスト中央寄せ設定
    <CategoryAttribute("Jalnorex"), Description("コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse"), DefaultValue(False)> _
    Public Property MenuCenterEnabled() As Boolean
        Get
            Return CenterMenu.Enabled
        End Get
        Set(ByVal value As Boolean)
            CenterMenu.Enabled = value
        End Set
    End Property

    ''現在エラー状態であればＴｒｕｅが返される
    Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
        Get
            ' Set by SetError and cleared by ClearError, including the ClearError calls made on
            ' any text or selection change.
            Return m_IsError
        End Get
    End Property

#End Region

#Region "DB取得用プロパティ"

    ''データベースから値を取得
    <Description("DBから値を取得する場合に使用する"), Category("Jalnorex")> _
    Public Property DBValue() As Object
        Get
            ' An empty string or Nothing becomes DBNull.Value for the database, and any other
            ' value is returned unchanged.
            If Me.Value = "" Or Me.Value Is Nothing Then
                Return DBNull.Value
            Else
                Return Me.Value
            End If
        End Get
        Set(ByVal Value As Object)
            ' DBNull becomes Nothing. Any other value is converted with CStr, so a number such as
            ' 5 is stored as "5".
            If TypeOf Value Is System.DBNull Then
                Me.Value = Nothing
            Else
                Me.Value = CStr(Value)
            End If
        End Set
    End Property


#End Region

#Region "Design"

    ''' <summary>
    ''' Designer for the control. It changes the default values shown in the Properties window and
    ''' hides DBValue.
    ''' </summary>
    Friend Class Design
        Inherits ControlDesigner

        Public Sub New()
            MyBase.new()
        End Sub

        ''プロパティの初期設定
        Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
            ' Calls the base class first and then replaces its descriptors, so the new defaults
            ' are not overwritten.
            MyBase.PreFilterProperties(properties)
            SetDefaultValue(Of JalnorexComboEditor, BorderStyle)(properties, "BorderStyle", "FixedSingle")
            SetDefaultValue(Of JalnorexComboEditor, Color)(properties, "SingleBorderColor", "SteelBlue")
        End Sub

        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)

            ' DBValue is removed from the designer's property list, so it does not appear in the
            ' Properties window.
            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub

        Private Sub SetDefaultValue(Of componentType, propertyType)(ByVal properties As System.Collections.IDictionary, _
                                                     ByVal propertyName As String, _
                                                     ByVal value As String)
            ' Wraps the existing descriptor with a new DefaultValueAttribute whose string is
            ' converted to propertyType. For example, "SteelBlue" becomes Color.SteelBlue, which
            ' makes Reset and bold display follow the constructor's values.
            properties(propertyName) = TypeDescriptor.CreateProperty( _
                   GetType(componentType), _
                   CType(properties(propertyName), PropertyDescriptor), _
                   New DefaultValueAttribute(GetType(propertyType), value))
        End Sub

    End Class

#End Region

End Class
