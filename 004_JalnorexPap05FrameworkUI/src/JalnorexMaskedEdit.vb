' Extends the GrapeCity masked input box with focus colouring, an error state, a Japanese edit
' context menu and item-help hooks. On Enter the current colours are saved into the hold fields
' and the Focus colours are applied; Leave puts them back, and IsActived records which set is on
' screen. SetError and ClearError read that flag to decide whether to repaint the control now or
' to rewrite the hold fields so the right colours appear at Leave. Any text change calls
' ClearError. While item-help mode is on, mouse input and the Help menu go to HelpController, and
' the nested designer adjusts property defaults and hides DBValue.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Security.Permissions
Imports GrapeCity.Win.Input
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("10.0.0")> _
<Designer(GetType(JalnorexMaskedEdit.Design))> _
Public Class JalnorexMaskedEdit

    Inherits GrapeCity.Win.Input.Mask
    Implements IJalnorexErrorControl
    Implements IJalnorexHelpControl

    <DefaultValue(GetType(Color), "WindowText" _
    ), Category("Jalnorex"), Description("フォーカスを受取った時のフォアカラーの色を選択")> _
    Public Property FocusForeColor() As Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal value As Color)
            m_FocusForeColor = value
        End Set
    End Property
    Dim m_FocusForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' The DefaultValue strings here must stay equal to the field initialisers; "244,226,189" is
    ''' read by the Color converter as R,G,B, which matches the FromArgb initialiser below, so the
    ''' designer does not serialise an untouched colour.
    ''' </summary>
    <DefaultValue(GetType(Color), "244,226,189" _
    ), Category("Jalnorex"), Description("フォーカスを受取った時のバックカラーの色を選択")> _
    Public Property FocusBackColor() As Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal value As Color)
            m_FocusBackColor = value
        End Set
    End Property
    Dim m_FocusBackColor As Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(189, Byte), Integer))

    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("フォーカスを受取った時のリテラルカラーの色を選択")> _
    Public Property FocusLiteralColor() As Color
        Get
            Return m_FocusLiteralColor
        End Get
        Set(ByVal value As Color)
            m_FocusLiteralColor = value
        End Set
    End Property
    Dim m_FocusLiteralColor As Color = SystemColors.WindowText
    ''' <summary>
    ''' Colours in force before focus arrived; Leave restores from these, and while the control has
    ''' focus SetError and ClearError edit them instead of the visible colours.
    ''' </summary>
    Protected holdForeColor As Color                   '●フォーカスを受け取る前のフォアカラー
    Protected holdBackColor As Color                   '●フォーカスを受け取る前のバックカラー
    Protected holdLiteralColor As Color                '●フォーカスを受け取る前のリテラルカラー
    ''' <summary>
    ''' Colours in force before SetError painted the error colours; ClearError puts them back,
    ''' either onto the control or into the focus hold fields.
    ''' </summary>
    Private holdErrForeColor As Color                   '●エラー前のフォアカラー
    Private holdErrBackColor As Color                   '●エラー前のバックカラー
    Private holdErrLiteralColor As Color                '●エラー前のリテラルカラー
    ''' <summary>
    ''' TipInfo that was current before the error, restored by ClearError so the error tooltip goes
    ''' away with the error.
    ''' </summary>
    Private holdErrTipInfo As GrapeCity.Win.Input.TipInfo
    Private m_IsError As Boolean = False
    ''' <summary>
    ''' True between Enter and Leave; tells SetError and ClearError whether the colours on screen
    ''' are the focus colours.
    ''' </summary>
    Protected IsActived As Boolean = False
    Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
        Get
            Return m_IsError
        End Get
    End Property

    ''' <summary>
    ''' The menu objects are created in EditContextMenu, which the constructor calls, so the
    ''' MenuLeftEnabled, MenuRightEnabled and MenuCenterEnabled properties depend on it having run.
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
    Private WithEvents HelpMenu As MenuItem

    ''' <summary>
    ''' Reads and writes LeftMenu.Enabled directly; the constructor disables all three alignment
    ''' items, which is why each default is False.
    ''' </summary>
    <DefaultValue(False), Description("コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse"), Category("Jalnorex")> _
    Public Property MenuLeftEnabled() As Boolean
        Get
            Return LeftMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            LeftMenu.Enabled = Value
        End Set
    End Property

    <DefaultValue(False), Description("コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse"), Category("Jalnorex")> _
    Public Property MenuRightEnabled() As Boolean
        Get
            Return RightMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            RightMenu.Enabled = Value
        End Set
    End Property

    <DefaultValue(False), Description("コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse"), Category("Jalnorex")> _
    Public Property MenuCenterEnabled() As Boolean
        Get
            Return CenterMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            CenterMenu.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Converts between database nulls and the control: an empty or Nothing Value reads as
    ''' DBNull.Value, and assigning DBNull sets Value to Nothing. For example, a Value of "" reads
    ''' back as DBNull.Value.
    ''' </summary>
    <Category("Jalnorex"), Description("DBから値を取得する場合に使用する")> _
    Public Property DBValue() As Object
        Get
            If Value = "" Or Value Is Nothing Then
                Return DBNull.Value
            Else
                Return Value
            End If
        End Get
        Set(ByVal value As Object)
            If TypeOf value Is System.DBNull Then
                Me.Value = Nothing
            Else
                Me.Value = value
            End If
        End Set
    End Property

    Sub New()
        ' The same FixedSingle, SteelBlue frame is reapplied in OnCreateControl and in the
        ' ControlEffect setter whenever the effect is NoFrame.
        MyBase.New()

        'ボーダースタイルをセット
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.SingleBorderColor = Color.SteelBlue
        'コンテキストメニューの設定
        EditContextMenu()
        '配置メニューの設定
        Me.LeftMenu.Enabled = False
        Me.RightMenu.Enabled = False
        Me.CenterMenu.Enabled = False

        'F2のシフトキーを解除
        Shortcuts.Remove(Keys.F2)
        'Enterキーに「次の項目へ移動」を割り当て
        Shortcuts.Add(Keys.Enter, KeyActions.Next)
        'ShiftキーとEnterキーに「前の項目へ移動」を割り当て
        Shortcuts.Add(Keys.Shift Or Keys.Enter, KeyActions.Previous)

    End Sub

    ''' <summary>
    ''' The tip is shown before the colours are swapped. The saved colours are whatever is on screen
    ''' at that moment, including the error colours if SetError ran while the control was unfocused.
    ''' An error tip set by SetError(caption, text) therefore appears here on the next focus.
    ''' </summary>
    Private Sub JalnorexEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        'チップが設定されていれば表示
        If Me.TipInfo.Caption <> "" Then
            ShowTip()
        End If
        '●フォーカスを受け取る前の色を保持
        holdForeColor = Me.ForeColor
        holdBackColor = Me.BackColor
        holdLiteralColor = Me.LiteralColor
        'フォーカスを受け取った場合の色に設定
        Me.ForeColor = Me.FocusForeColor
        Me.BackColor = Me.FocusBackColor
        Me.LiteralColor = Me.FocusLiteralColor
        IsActived = True
    End Sub
    ''' <summary>
    ''' Restores from the hold fields, which SetError or ClearError may have rewritten during focus,
    ''' so the colours after Leave match the error state at that moment.
    ''' </summary>
    Private Sub JalnorexEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave

        'ツールチップが表示されていれば閉じる
        CloseTip()

        '●元の色に戻す
        Me.ForeColor = holdForeColor
        Me.BackColor = holdBackColor
        Me.LiteralColor = holdLiteralColor
        IsActived = False
    End Sub

    ''' <summary>
    ''' Handles both Click and DoubleClick; with no value it puts the caret at position 0 instead of
    ''' where the mouse landed. OrElse checks for Nothing first, so Equals is never called on
    ''' Nothing.
    ''' </summary>
    Private Sub JalnorexEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click, MyBase.DoubleClick
        'クリックイベントでブランクの時は、１文字目にﾌｫｰｶｽを移動
        If Me.Value Is Nothing OrElse Me.Value.Equals(String.Empty) Then
            Me.SelectionStart = 0
        End If
    End Sub

    ''' <summary>
    ''' While item-help mode is on, the press is consumed and the base handler is not called. Help
    ''' is shown for the control set by SetHelpControl, or for this control when none is set.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then

            If Me.m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
            End If

        Else

            MyBase.OnMouseDown(e)

        End If

    End Sub

    ''' <summary>
    ''' Suppresses the Click event in item-help mode, so JalnorexEdit_Click and other Click
    ''' subscribers do not run for a help click.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

        If Not HelpController.Instance.IsItemHelp Then
            MyBase.OnClick(e)
        End If

    End Sub

    ''' <summary>
    ''' Every text change, whether typed or set from code, clears the error, so SetError has to come
    ''' after the value is assigned or the next assignment removes it.
    ''' </summary>
    Private Sub JalnorexMaskedEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        '内容が変更されたらエラー表示をクリア
        ClearError()

    End Sub

    '内容が変更されたらエラー表示をクリア
    Public Sub ClearError() Implements IJalnorexErrorControl.ClearError
        ' Does nothing unless the control is in error. Example: a focused control in error holds
        ' white on red in its hold fields; ClearError copies the pre-error colours into those
        ' fields, so the focus colours stay on screen and the normal colours return at Leave.
        If Me.IsError Then
            'フォーカスを受け取っているか判定
            If Me.IsActived Then
                Me.holdForeColor = Me.holdErrForeColor
                Me.holdBackColor = Me.holdErrBackColor
                Me.holdLiteralColor = Me.holdErrLiteralColor
            Else
                Me.ForeColor = Me.holdErrForeColor
                Me.BackColor = Me.holdErrBackColor
                Me.LiteralColor = Me.holdErrLiteralColor
            End If
            Me.TipInfo = Me.holdErrTipInfo
            Me.m_IsError = False
        End If

    End Sub
    'エラー表示メソッド
    Public Sub SetError() Implements IJalnorexErrorControl.SetError
        ' A second call while already in error is ignored, so the holdErr fields keep the colours
        ' from before the first error. When focused, the error colours (white on 255,48,48) go
        ' into the hold fields and appear at Leave; otherwise they are painted at once.
        If Not Me.IsError Then
            'フォーカスを受け取っているか判定
            If Me.IsActived Then
                Me.holdErrForeColor = Me.holdForeColor
                Me.holdErrBackColor = Me.holdBackColor
                Me.holdErrLiteralColor = Me.holdLiteralColor
                Me.holdForeColor = Color.White
                Me.holdBackColor = Color.FromArgb(255, 48, 48)
                Me.holdLiteralColor = Color.White
            Else
                Me.holdErrForeColor = Me.ForeColor
                Me.holdErrBackColor = Me.BackColor
                Me.holdErrLiteralColor = Me.LiteralColor
                Me.ForeColor = Color.White
                Me.BackColor = Color.FromArgb(255, 48, 48)
                Me.LiteralColor = Color.White
            End If
            holdErrTipInfo = New GrapeCity.Win.Input.TipInfo

            ' Saves the current TipInfo so that ClearError can put it back.
            holdErrTipInfo = Me.TipInfo

            Me.m_IsError = True
        End If

    End Sub

    ''' <summary>
    ''' Calls SetError first, so the old TipInfo is saved before it is replaced by the error tip.
    ''' The caption and text are applied even when the control was already in error, and the saved
    ''' tip stays the original one. An empty caption leaves the current tip unchanged.
    ''' </summary>
    Public Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) Implements IJalnorexErrorControl.SetError
        SetError()

        'エラーメッセージが設定されていれば表示
        If ErrorCaption <> "" Then
            Me.TipInfo = New GrapeCity.Win.Input.TipInfo
            Me.TipInfo.Caption = ErrorCaption
            Me.TipInfo.Text = ErrorText
            Me.TipInfo.Icon = GrapeCity.Win.Input.IconType.Error
        End If
    End Sub


    ''' <summary>
    ''' Builds the menu in display order: alignment items, Undo, clipboard items, Select All, then
    ''' item help, with "-" entries as separators. The WithEvents fields connect each item to its
    ''' handler below.
    ''' </summary>
    Private Sub EditContextMenu()

        MyContext = New ContextMenu
        UndoMenu = New MenuItem("元に戻す(&U)")
        CutMenu = New MenuItem("切り取り(&T)")
        CopyMenu = New MenuItem("コピー(&C)")
        PasteMenu = New MenuItem("貼り付け(&P)")
        SelectAllMenu = New MenuItem("すべて選択(&A)")
        LeftMenu = New MenuItem("左寄せ")
        RightMenu = New MenuItem("右寄せ")
        CenterMenu = New MenuItem("中央寄せ")
        HelpMenu = New MenuItem("項目ヘルプ")

        MyContext.MenuItems.Add(LeftMenu)
        MyContext.MenuItems.Add(RightMenu)
        MyContext.MenuItems.Add(CenterMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(UndoMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(CutMenu)
        MyContext.MenuItems.Add(CopyMenu)
        MyContext.MenuItems.Add(PasteMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(SelectAllMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(HelpMenu)

        Me.ContextMenu = MyContext
    End Sub

    ''' <summary>
    ''' Refreshes the item states each time the menu opens. Focus moves to this control first, the
    ''' current TextHAlign gets the check mark, and Undo, Cut, Copy and Select All follow the undo
    ''' buffer, the selection and the text length.
    ''' </summary>
    Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup

        Me.Focus()

        LeftMenu.Checked = False
        CenterMenu.Checked = False
        RightMenu.Checked = False
        Select Case TextHAlign
            Case GrapeCity.Win.Input.AlignHorizontal.Left
                LeftMenu.Checked = True
            Case GrapeCity.Win.Input.AlignHorizontal.Center
                CenterMenu.Checked = True
            Case GrapeCity.Win.Input.AlignHorizontal.Right
                RightMenu.Checked = True
        End Select

        UndoMenu.Enabled = Me.CanUndo

        If Me.SelectedText.Length = 0 Then
            CutMenu.Enabled = False
            CopyMenu.Enabled = False
        Else
            CutMenu.Enabled = True
            CopyMenu.Enabled = True
        End If

        ' Paste is enabled whenever the clipboard returns a data object, whatever formats it
        ' holds.
        If System.Windows.Forms.Clipboard.GetDataObject Is Nothing Then
            PasteMenu.Enabled = False

        Else
            PasteMenu.Enabled = True
        End If

        If Me.Text.Length = 0 Then
            SelectAllMenu.Enabled = False

        Else
            SelectAllMenu.Enabled = True
        End If

        ' Item help is offered only on FormBase forms, which HelpMenu_Click relies on when it
        ' casts FindForm to FormBase.
        If TypeOf Me.FindForm() Is FormBase Then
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

    Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
        Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
    End Sub

    Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click
        Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Right
    End Sub

    Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
        Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
    End Sub

    ''' <summary>
    ''' Switches the owning form into item-help mode, then shows help for the help control or for
    ''' this control, as OnMouseDown does.
    ''' </summary>
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click

        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm(), FormBase))

        If Me.m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
        End If

    End Sub

    ''' <summary>
    ''' Optional control whose help is shown in place of this one's; Nothing means this control's
    ''' own help.
    ''' </summary>
    Private m_HelpControl As Control
    Public Sub SetHelpControl(ByVal HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor

        If Not HelpController.Instance.IsItemHelp Then
            Me.Cursor = Cursors.Arrow
            Me.Cursor = Cursors.Help
        End If

    End Sub

    ''' <summary>
    ''' SetHelpCursor shows the Help cursor only while item-help mode is off, and this method resets
    ''' the cursor only while the mode is on.
    ''' </summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor

        If HelpController.Instance.IsItemHelp Then
            Me.ResetCursor()
        End If

    End Sub

    'デフォルト値でコントロールの初期表示
    'コントロール生成時にコントロールエフェクトがNoFrame（台帳系）であれば
    Protected Overrides Sub OnCreateControl()

        ' Reapplies the frame at creation when the effect is NoFrame, which covers a value set
        ' before the control was created; the ControlEffect setter covers later changes.
        If MyBase.ControlEffect = GrapeCity.Win.Input.ControlEffect.NoFrame Then
            Me.BorderStyle = BorderStyle.FixedSingle
            Me.SingleBorderColor = Color.SteelBlue
        End If

        MyBase.OnCreateControl()

    End Sub

    Public Overrides Property ControlEffect() As GrapeCity.Win.Input.ControlEffect
        Get
            Return MyBase.ControlEffect
        End Get
        Set(ByVal value As GrapeCity.Win.Input.ControlEffect)

            ' The base value is set first and then read back, so the frame is applied only when
            ' the stored effect ends up NoFrame.
            MyBase.ControlEffect = value

            If MyBase.ControlEffect = GrapeCity.Win.Input.ControlEffect.NoFrame Then
                Me.BorderStyle = BorderStyle.FixedSingle
                Me.SingleBorderColor = Color.SteelBlue
            End If
        End Set
    End Property


    ''' <summary>
    ''' Windows Forms designer that rewrites the property metadata shown in the property grid.
    ''' </summary>
    Friend Class Design
        Inherits ControlDesigner

        ''' <summary>
        ''' Base filtering runs first so the descriptors exist. They are then replaced by copies
        ''' whose DefaultValue matches the constructor's border, so FixedSingle and SteelBlue are
        ''' not shown as changed or serialised.
        ''' </summary>
        Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
            MyBase.PreFilterProperties(properties)

            SetDefaultValue(Of JalnorexMaskedEdit, BorderStyle)(properties, "BorderStyle", "FixedSingle")
            SetDefaultValue(Of JalnorexMaskedEdit, Color)(properties, "SingleBorderColor", "SteelBlue")

        End Sub

        ''' <summary>
        ''' DBValue is removed from the designer's property list, so it is neither shown nor
        ''' serialised at design time.
        ''' </summary>
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub

        Private Sub SetDefaultValue(Of componentType, propertyType)( _
         ByVal properties As System.Collections.IDictionary, _
         ByVal propertyName As String, _
         ByVal value As String)

            ' Builds a descriptor for componentType from the existing one plus a
            ' DefaultValueAttribute converted from the string (for example "SteelBlue" to
            ' Color.SteelBlue), and stores it back under the same name.
            properties(propertyName) = TypeDescriptor.CreateProperty( _
             GetType(componentType), _
             CType(properties(propertyName), PropertyDescriptor), _
             New DefaultValueAttribute(GetType(propertyType), value))

        End Sub

    End Class

End Class
