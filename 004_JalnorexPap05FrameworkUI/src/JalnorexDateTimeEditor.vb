' Wraps the GrapeCity date input box as a Japanese-era date editor with focus colours, an error
' state, a custom context menu and item-help hooks. On Enter the current colours are saved into
' the hold fields and the focus colours are painted, and Leave paints the saved colours back, with
' IsActived true in between. SetError and ClearError check IsActived: while focused they rewrite
' the hold fields so Leave later shows the right colours, and otherwise they paint directly. The
' constructor builds the context menu that the Menu*Enabled properties and the Popup handler read,
' so the menu items exist from construction on.
Option Explicit On
Option Strict On

<Library.Attribute.ClassVersionAttribute("10.0.0")> _
<System.ComponentModel.Designer(GetType(JalnorexDateTimeEditor.Design))> _
Public Class JalnorexDateTimeEditor
    Inherits GrapeCity.Win.Input.Date
    Implements IJalnorexErrorControl
    Implements IJalnorexHelpControl


#Region "コントロールプロパティの宣言と処理"

#Region "入力時の色"
#Region "入力時の色を設定"

    ''' <summary>
    ''' Defaults for the focus colours, matching the DefaultValue attributes on the properties
    ''' below, so the designer treats an unchanged value as default.
    ''' </summary>
    Private m_FocusForeColor As Color = System.Drawing.SystemColors.WindowText
    Private m_FocusBackColor As Color = Color.FromArgb(244, 226, 189)
    Private m_FocusLiteralColor As Color = System.Drawing.SystemColors.WindowText

    <System.ComponentModel.Description("フォーカスを受取った時のフォアカラーの色を選択"), _
    System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Category("Jalnorex")> _
    Public Property FocusForeColor() As Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal Value As Color)
            m_FocusForeColor = Value
        End Set
    End Property
    <System.ComponentModel.Description("フォーカスを受取った時のバックカラーの色を選択"), _
    System.ComponentModel.DefaultValue(GetType(Color), "244,226,189"), _
    System.ComponentModel.Category("Jalnorex")> _
    Public Property FocusBackColor() As Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal Value As Color)
            m_FocusBackColor = Value
        End Set
    End Property
    <System.ComponentModel.Description("フォーカスを受取った時のリテラルカラーの色を選択"), _
    System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Category("Jalnorex")> _
    Public Property FocusLiteralColor() As Color
        Get
            Return m_FocusLiteralColor
        End Get
        Set(ByVal Value As Color)
            m_FocusLiteralColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Colours saved on Enter and painted back on Leave. SetError and ClearError replace them while
    ''' the control is focused, so the colours shown after Leave reflect the error state at that
    ''' moment.
    ''' </summary>
    Protected holdForeColor As Color        'フォーカス時の色の保持
    Protected holdBackColor As Color
    Protected holdLiteralColor As Color

#End Region
#End Region

#Region "DBからの読込用"


    '== 読込用プロパティ ==
    <System.ComponentModel.Description("DBから値を取得する場合に使用する"), _
     System.ComponentModel.Category("Jalnorex")> _
        Public Property DBValue() As Object
        Get
            ' With no date this returns DBNull so the result can go straight into a database
            ' parameter or row; otherwise it returns the BaseDate of the DateTimeEx.
            If Value Is Nothing Then
                Return DBNull.Value
            Else
                Return Value.BaseDate
            End If
        End Get
        Set(ByVal Value As Object)
            ' DBNull empties the editor and a DateTimeEx is used as is. Any other object goes
            ' through CDate, so a value that cannot convert to a date raises the usual VB cast
            ' exception.
            If TypeOf (Value) Is DBNull Then
                Me.Value = Nothing
            ElseIf TypeOf (Value) Is GrapeCity.Win.Input.DateTimeEx Then
                Me.Value = CType(Value, GrapeCity.Win.Input.DateTimeEx)
            Else
                Me.Value = New GrapeCity.Win.Input.DateTimeEx(CDate(Value))
            End If
        End Set

    End Property

#End Region

#Region "作成コンテキストメニューに関する宣言"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to the items that EditContextMenu
    ''' creates.
    ''' </summary>
    Private WithEvents MyContext As ContextMenu                 'コピーコンテキスト
    Private WithEvents UndoMenu As MenuItem                     '元に戻す
    Private WithEvents CutMenu As MenuItem                      '切り取り
    Private WithEvents CopyMenu As MenuItem                     'コピー
    Private WithEvents PasteMenu As MenuItem                    '貼り付け
    Private WithEvents SelectAllMenu As MenuItem                'すべて選択
    Private WithEvents LeftMenu As MenuItem                     '左寄せ
    Private WithEvents RightMenu As MenuItem                    '右寄せ
    Private WithEvents CenterMenu As MenuItem                   '中央寄せ
    Private WithEvents HelpMenu As MenuItem                     '項目ヘルプ

#Region "コンテキスト左寄せ可否"
#Region "コンテキスト左寄せの可否を設定"
    <System.ComponentModel.Description("コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Category("Jalnorex")> _
    Public Property MenuLeftEnabled() As Boolean
        Get
            ' Reads the menu item directly, so this depends on the constructor having already
            ' built the menu. The constructor disables the item, which matches
            ' DefaultValue(False).
            Return LeftMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            LeftMenu.Enabled = Value
        End Set
    End Property
#End Region
#End Region
#Region "コンテキスト右寄せ可否"
#Region "コンテキスト右寄せの可否を設定"
    <System.ComponentModel.Description("コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Category("Jalnorex")> _
    Public Property MenuRightEnabled() As Boolean
        Get
            Return RightMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            RightMenu.Enabled = Value
        End Set
    End Property
#End Region
#End Region
#Region "コンテキスト中央寄せ可否"
#Region "コンテキスト中央寄せの可否を設定"
    <System.ComponentModel.Description("コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse"), _
    System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Category("Jalnorex")> _
    Public Property MenuCenterEnabled() As Boolean
        Get
            Return CenterMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            CenterMenu.Enabled = Value
        End Set
    End Property
#End Region
#End Region

#End Region

#Region "エラーコントロール用"


    ''' <summary>
    ''' Colours and tip that were in effect before SetError, kept so ClearError can bring them back.
    ''' </summary>
    Private holdErrForeColor As Color       'エラー時の色の保持
    Private holdErrBackColor As Color
    Private holdErrLiteralColor As Color
    Private holdErrTipInfo As GrapeCity.Win.Input.TipInfo

    ''' <summary>
    ''' Backing flag that SetError and ClearError flip, which makes each of them act only once per
    ''' change of state.
    ''' </summary>
    Private m_IsError As Boolean = False
    Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
        Get
            Return m_IsError
        End Get
    End Property

    ''' <summary>
    ''' True between Enter and Leave. It tells the error methods whether the painted colours are
    ''' currently the focus colours.
    ''' </summary>
    Protected IsActived As Boolean = False

#End Region

#Region "デフォルト値"

    ''' <summary>
    ''' Shadowed only to hide the property from the property grid (Browsable False). Reads and
    ''' writes go straight to the base control.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.Category("動作"), _
    System.ComponentModel.Description("非表示フィールドのデフォルト値を使用するかどうかを取得または設定します。"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Shadows Property UseDefaultValue() As Boolean
        Get
            Return MyBase.UseDefaultValue
        End Get
        Set(ByVal Value As Boolean)
            MyBase.UseDefaultValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The attribute text matches the value the constructor assigns, so the designer does not
    ''' serialize it.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(GrapeCity.Win.Input.DateTimeEx), "2000/01/01 00:00:00"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.Category("動作"), _
    System.ComponentModel.Description("コントロールの非表示フィールドのデフォルト値を取得または設定します。")> _
    Public Shadows Property DefaultValue() As GrapeCity.Win.Input.DateTimeEx
        Get
            Return MyBase.DefaultValue
        End Get
        Set(ByVal Value As GrapeCity.Win.Input.DateTimeEx)
            MyBase.DefaultValue = Value
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Sets era-based formats, a flat SteelBlue border, the default for fields hidden by the
    ''' format, the context menu and keyboard navigation.
    ''' </summary>
    Public Sub New()
        '== 初期処理 ==
        MyBase.New()

        '日付の表示フォーマットを設定
        DropDownCalendar.HeaderFormat = "ggg e年 M月"           ''表示フォーマット設定
        DropDownCalendar.UseHeaderFormat = True
        ' DisplayFormat gives the era text shown, and Format gives the pattern used for typing;
        ' both are date-only.
        Me.DisplayFormat.Pattern = "ggg e年M月d日"              '表示フォーマット設定
        Me.Format.Pattern = "g. ee年MM月dd日"                   '入力フォーマット設定

        Me.BorderStyle = BorderStyle.FixedSingle
        Me.SingleBorderColor = Color.SteelBlue

        ' The formats contain no time fields, so with UseDefaultValue on, the hidden time part is
        ' taken from this value, which is midnight.
        Me.DefaultValue = GrapeCity.Win.Input.DateTimeEx.Parse("2000/01/01 00:00:00")
        Me.UseDefaultValue = True

        'コンテキストの作成
        EditContextMenu()

        '左寄せ・右寄せを無効化する
        LeftMenu.Enabled = False
        RightMenu.Enabled = False
        CenterMenu.Enabled = False

        'ショートカットキーに対する動作の設定
        Me.Shortcuts.Remove(Keys.F2)
        Me.Shortcuts.Remove(Keys.F5)
        Me.Shortcuts.Add(Keys.Enter, GrapeCity.Win.Input.KeyActions.NextControl)
        Me.Shortcuts.Add(Keys.Shift Or Keys.Tab, GrapeCity.Win.Input.KeyActions.PreviousControl)

    End Sub



    ''' <summary>
    ''' Shows the tip only when a caption is set. It saves the current colours before painting the
    ''' focus colours, because swapping the order would save the focus colours and Leave could then
    ''' never restore the originals.
    ''' </summary>
    Private Sub JalnorexDate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        '== Tab動作でフォーカスを受けた時に実行する処理 ==
        'Tip表示
        If Me.TipInfo.Caption <> "" Then
            MyBase.ShowTip()
        End If

        '色変更処理
        Me.holdForeColor = Me.ForeColor
        Me.holdBackColor = Me.BackColor
        Me.holdLiteralColor = Me.LiteralColor
        Me.ForeColor = FocusForeColor
        Me.BackColor = FocusBackColor
        Me.LiteralColor = FocusLiteralColor

        'アクティブフラグON
        Me.IsActived = True

    End Sub
    ''' <summary>
    ''' Paints back whatever the hold fields contain. Those may have been replaced by SetError or
    ''' ClearError during focus, and that is how an error raised while focused becomes visible.
    ''' </summary>
    Private Sub JalnorexDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        '== Tabアウト時に実行する処理 ==
        'Tip非表示
        MyBase.CloseTip()

        '色戻し処理
        Me.ForeColor = Me.holdForeColor
        Me.BackColor = Me.holdBackColor
        Me.LiteralColor = Me.holdLiteralColor
        'アクティブフラグOFF
        Me.IsActived = False
    End Sub



    ''' <summary>
    ''' Clears the calendar's today image each time the drop-down opens.
    ''' </summary>
    Private Sub JalnorexDateTimeEditor_DropDownOpen(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.DropDownOpenEventArgs) Handles Me.DropDownOpen
        'ドロップダウン開時 今日は表示しない
        DropDownCalendar.TodayImage = Nothing

    End Sub

#Region "項目ヘルプの処理"

    Private m_HelpControl As Control

    ''' <summary>
    ''' In item-help mode a mouse press does not reach the base control. It shows help for the
    ''' redirect control when one was set through SetHelpControl, otherwise for this editor.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    ''' <summary>
    ''' Also swallows clicks in item-help mode, so the click that picked a help target does not act
    ''' on the editor.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If HelpController.Instance.IsItemHelp Then
        Else
            MyBase.OnClick(e)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Any change of text, including one made by code, drops the error colours and tip.
    ''' </summary>
    Private Sub JalnorexDateTimeEditor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        'テキスト変更時にエラー解除
        ClearError()
    End Sub

    ''' <summary>
    ''' Does nothing unless an error is set. While focused it puts the pre-error colours back into
    ''' the hold fields, so the focus colours stay on screen and Leave restores the normal look;
    ''' when not focused it paints them at once. The saved tip is restored in both cases.
    ''' </summary>
    Public Sub ClearError() Implements IJalnorexErrorControl.ClearError
        If Me.IsError Then
            If Me.IsActived Then
                '保持する色を変更して
                Me.holdForeColor = Me.holdErrForeColor
                Me.holdBackColor = Me.holdErrBackColor
                Me.holdLiteralColor = Me.holdErrLiteralColor
            Else
                '直接表示色を変更
                Me.ForeColor = Me.holdErrForeColor
                Me.BackColor = Me.holdErrBackColor
                Me.LiteralColor = Me.holdErrLiteralColor
            End If
            Me.TipInfo = Me.holdErrTipInfo
            m_IsError = False
        End If
    End Sub

    ''' <summary>
    ''' The guard keeps the first saved colours: a second call would otherwise save red as the
    ''' normal colours. Example: while focused, the hold fields go from the saved normal colours to
    ''' White on (255,48,48), the focus colours stay visible, and the red appears on Leave.
    ''' </summary>
    Public Sub SetError() Implements IJalnorexErrorControl.SetError
        If Not Me.IsError Then
            If Me.IsActived Then
                '退避
                Me.holdErrForeColor = Me.holdForeColor
                Me.holdErrBackColor = Me.holdBackColor
                Me.holdErrLiteralColor = Me.holdLiteralColor
                '保持色を変更
                Me.holdForeColor = Color.White
                Me.holdBackColor = Color.FromArgb(255, 48, 48)
                Me.holdLiteralColor = Color.White
            Else
                '退避
                Me.holdErrForeColor = Me.ForeColor
                Me.holdErrBackColor = Me.BackColor
                Me.holdErrLiteralColor = Me.LiteralColor
                '表示色を変更
                Me.ForeColor = Color.White
                Me.BackColor = Color.FromArgb(255, 48, 48)
                Me.LiteralColor = Color.White
            End If
            '退避TipInfo
            Me.holdErrTipInfo = New GrapeCity.Win.Input.TipInfo
            ' Keeps the tip in place before the error so ClearError can put it back, even if the
            ' overload below replaces the tip.
            Me.holdErrTipInfo = Me.TipInfo
            m_IsError = True
        End If
    End Sub

    ''' <summary>
    ''' Colours and tip are saved by SetError() first, so ClearError returns to the tip from before
    ''' the error. With an empty caption only the colours change. If an error is already set, the
    ''' colours are left alone but a non-empty caption still replaces the tip.
    ''' </summary>
    Public Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) Implements IJalnorexErrorControl.SetError
        'オーバーロード
        '標準のSetError処理後、
        SetError()

        If ErrorCaption <> "" Then
            ' A new TipInfo object is assigned rather than editing the current one, so the object
            ' saved in holdErrTipInfo keeps its original caption and text.
            Me.TipInfo = New GrapeCity.Win.Input.TipInfo
            Me.TipInfo.Caption = ErrorCaption
            Me.TipInfo.Text = ErrorText
            Me.TipInfo.Icon = GrapeCity.Win.Input.IconType.Error
        End If


    End Sub


    ''' <summary>
    ''' Builds the menu in a fixed order: alignment items, undo, clipboard items, select all, then
    ''' item help. Each "-" entry becomes a separator, and the finished menu replaces the control's
    ''' own context menu.
    ''' </summary>
    Private Sub EditContextMenu()
        '== コンテキストメニューの作成 ==
        Me.MyContext = New ContextMenu()
        Me.UndoMenu = New MenuItem("元に戻す(&U)")
        Me.CutMenu = New MenuItem("切り取り(&T)")
        Me.CopyMenu = New MenuItem("コピー(&C)")
        Me.PasteMenu = New MenuItem("貼り付け(&P)")
        Me.SelectAllMenu = New MenuItem("すべて選択(&A)")
        Me.LeftMenu = New MenuItem("左寄せ")
        Me.RightMenu = New MenuItem("右寄せ")
        Me.CenterMenu = New MenuItem("中央寄せ")
        Me.HelpMenu = New MenuItem("項目ヘルプ")

        Me.MyContext.MenuItems.Add(Me.LeftMenu)                 '左寄せ
        Me.MyContext.MenuItems.Add(Me.RightMenu)                '右寄せ
        Me.MyContext.MenuItems.Add(Me.CenterMenu)               '中央寄せ
        Me.MyContext.MenuItems.Add("-")                         '-
        Me.MyContext.MenuItems.Add(Me.UndoMenu)                 '元に戻す
        Me.MyContext.MenuItems.Add("-")                         '-
        Me.MyContext.MenuItems.Add(Me.CutMenu)                  '切り取り
        Me.MyContext.MenuItems.Add(Me.CopyMenu)                 'コピー
        Me.MyContext.MenuItems.Add(Me.PasteMenu)                '貼り付け
        Me.MyContext.MenuItems.Add("-")                         '-
        Me.MyContext.MenuItems.Add(Me.SelectAllMenu)            'すべて選択
        Me.MyContext.MenuItems.Add("-")                         '-
        Me.MyContext.MenuItems.Add(Me.HelpMenu)                 '項目ヘルプ

        Me.ContextMenu = Me.MyContext
    End Sub

    ''' <summary>
    ''' Runs each time the menu opens. It focuses the editor, checks only the item for the current
    ''' TextHAlign, and enables undo, cut, copy, paste and select-all from the current undo state,
    ''' selection, clipboard and text.
    ''' </summary>
    Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup
        'コンテキスト開時処理
        'Focus
        Me.Focus()
        '各チェックオフ
        LeftMenu.Checked = False
        CenterMenu.Checked = False
        RightMenu.Checked = False

        Select Case Me.TextHAlign
            Case GrapeCity.Win.Input.AlignHorizontal.Left
                LeftMenu.Checked = True
            Case GrapeCity.Win.Input.AlignHorizontal.Center
                CenterMenu.Checked = True
            Case GrapeCity.Win.Input.AlignHorizontal.Right
                RightMenu.Checked = True
        End Select

        '「元に戻す」可否制御
        UndoMenu.Enabled = Me.CanUndo

        '切り取り・コピーは選択されていれば可能
        If Me.SelectedText.Length = 0 Then
            Me.CutMenu.Enabled = False
            Me.CopyMenu.Enabled = False
        Else
            Me.CutMenu.Enabled = True
            Me.CopyMenu.Enabled = True
        End If

        '貼り付けはクリップボードにデータがあれば可能
        If Clipboard.GetDataObject Is Nothing Then
            Me.PasteMenu.Enabled = False
        Else
            Me.PasteMenu.Enabled = True
        End If

        'すべて選択は、データがあれば可能
        If Me.Text.Length = 0 Then
            Me.SelectAllMenu.Enabled = False
        Else
            Me.SelectAllMenu.Enabled = True
        End If

        '項目ヘルプはフォームがFormBaseなら可能
        If TypeOf Me.FindForm Is FormBase Then
            Me.HelpMenu.Enabled = True
        Else
            Me.HelpMenu.Enabled = False
        End If

    End Sub
    Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenu.Click
        'コンテキストメニュー 切取り
        Me.Cut()
    End Sub
    Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
        'コンテキストメニュー コピー
        Me.Copy()
    End Sub
    Private Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
        'コンテキストメニュー 貼付け
        Me.Paste()
    End Sub
    Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
        'コンテキストメニュー すべて選択
        Me.SelectAll()
    End Sub
    Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
        'コンテキストメニュー 元に戻す
        Me.Undo()
    End Sub
    ''' <summary>
    ''' Checked marks are not updated here; Popup re-reads TextHAlign the next time the menu opens.
    ''' </summary>
    Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
        'コンテキストメニュー 左寄せ
        Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
    End Sub
    Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click
        'コンテキストメニュー 右寄せ
        Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Right
    End Sub
    Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
        'コンテキストメニュー 中央寄せ
        Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
    End Sub
    ''' <summary>
    ''' Switches the owning form into item-help mode, then shows help for the redirect control if
    ''' one was set, otherwise for this editor, the same rule as OnMouseDown.
    ''' </summary>
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        'コンテキストメニュー 項目ヘルプ
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))

        If m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub


    ''' <summary>
    ''' Passing Nothing makes item help target this editor again.
    ''' </summary>
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    ''' <summary>
    ''' The help cursor is set only when item-help mode is not active; while it is active the call
    ''' changes nothing.
    ''' </summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor

        If HelpController.Instance.IsItemHelp Then
        Else
            Me.Cursor = Cursors.Arrow
            Me.Cursor = Cursors.Help
        End If

    End Sub

    ''' <summary>
    ''' Resets the cursor to its default only while item-help mode is active, the opposite condition
    ''' from SetHelpCursor.
    ''' </summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor

        If HelpController.Instance.IsItemHelp Then
            Me.ResetCursor()
        Else
        End If

    End Sub

    ''' <summary>
    ''' Applies the flat border again when the handle is created, in case properties set after
    ''' construction changed it. This happens before the base handles creation.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        If Me.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat Then
            Me.BorderStyle = BorderStyle.FixedSingle
            Me.SingleBorderColor = Color.SteelBlue
        End If
        MyBase.OnCreateControl()
    End Sub

    ''' <summary>
    ''' Setting Flat forces the single SteelBlue border; any other effect leaves BorderStyle as it
    ''' was.
    ''' </summary>
    Public Overrides Property ControlEffect() As GrapeCity.Win.Input.ControlEffect
        'オーバーライドしたら強制的にフラットに設定する
        Get
            Return MyBase.ControlEffect
        End Get
        Set(ByVal Value As GrapeCity.Win.Input.ControlEffect)
            MyBase.ControlEffect = Value
            If MyBase.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat Then
                Me.BorderStyle = BorderStyle.FixedSingle
                Me.SingleBorderColor = Color.SteelBlue
            End If
        End Set
    End Property

    ''' <summary>
    ''' Designer that marks the constructor's border values as defaults and hides DBValue from the
    ''' property grid.
    ''' </summary>
    Friend Class Design
        Inherits System.Windows.Forms.Design.ControlDesigner

        Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
            MyBase.PreFilterProperties(properties)

            'プロパティの既定値設定
            Me.SetDefaultValue(Of JalnorexDateTimeEditor, BorderStyle)(properties, "BorderStyle", "FixedSingle")
            Me.SetDefaultValue(Of JalnorexDateTimeEditor, Color)(properties, "SingleBorderColor", "SteelBlue")
        End Sub
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            ' DBValue is removed before the base filtering, so it is neither shown nor serialized
            ' at design time.
            Properties.Remove("DBValue")  'DBValueプロパティを消す
            MyBase.PostFilterProperties(Properties)
        End Sub
        Private Sub SetDefaultValue(Of componentType, propertyType)(ByVal properties As System.Collections.IDictionary, ByVal propertyName As String, ByVal value As String)
            ' Replaces the entry with a copy of the existing descriptor that carries the given
            ' DefaultValueAttribute; the string is converted to the property type by that
            ' attribute.
            properties(propertyName) = System.ComponentModel.TypeDescriptor.CreateProperty(GetType(componentType), CType(properties(propertyName), System.ComponentModel.PropertyDescriptor), New System.ComponentModel.DefaultValueAttribute(GetType(propertyType), value))
        End Sub
    End Class
End Class
