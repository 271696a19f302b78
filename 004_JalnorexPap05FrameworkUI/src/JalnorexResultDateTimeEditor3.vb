''' <summary>
''' Wraps the inherited era/year/month/day date editor in a lock that the user lifts from a
''' checkable context-menu item, and adds a view-only mode. The constructor inserts nine such items:
''' one on the control and one on each of the four combos and four buttons. The IsOverWrite setter
''' keeps all nine checked together, and the first item's Checked state is the IsOverWrite value.
''' The IsOverWrite, UseOverWrite and ViewOnly setters each pick a lock state through SetReadOnly
''' and a color set through SetColor, while the shadowed value setters briefly unlock the combos so
''' data can be written into a locked editor. The Load handler applies the lock chosen before
''' display and then sets m_IsLoaded.
''' </summary>
Public Class JalnorexResultDateTimeEditor3

    ''' <summary>
    ''' Raised by the IsOverWrite setter after every real change of the check, even when the feature
    ''' is off or the control is view-only and no lock or color change was made.
    ''' </summary>
    Public Event OverWriteCheckedChanged()

    ''' <summary>
    ''' The nine checkable items are declared WithEvents so the single OverWriteMenu_Click handler
    ''' can bind to all of them; the separators have no handlers and are plain fields.
    ''' </summary>
    Private WithEvents OverWriteMenu As System.Windows.Forms.MenuItem
    Private Hyphen As System.Windows.Forms.MenuItem
    Private WithEvents cmbEraOverWriteMenu As System.Windows.Forms.MenuItem
    Private cmbEraHyphen As System.Windows.Forms.MenuItem
    Private WithEvents cmbYearOverWriteMenu As System.Windows.Forms.MenuItem
    Private cmbYearHyphen As System.Windows.Forms.MenuItem
    Private WithEvents cmbMonthOverWriteMenu As System.Windows.Forms.MenuItem
    Private cmbMonthHyphen As System.Windows.Forms.MenuItem
    Private WithEvents cmbDayOverWriteMenu As System.Windows.Forms.MenuItem
    Private cmbDayHyphen As System.Windows.Forms.MenuItem
    Private WithEvents btnEraOverWriteMenu As System.Windows.Forms.MenuItem
    Private btnEraHyphen As System.Windows.Forms.MenuItem
    Private WithEvents btnYearOverWriteMenu As System.Windows.Forms.MenuItem
    Private btnYearHyphen As System.Windows.Forms.MenuItem
    Private WithEvents btnMonthOverWriteMenu As System.Windows.Forms.MenuItem
    Private btnMonthHyphen As System.Windows.Forms.MenuItem
    Private WithEvents btnDayOverWriteMenu As System.Windows.Forms.MenuItem
    Private btnDayHyphen As System.Windows.Forms.MenuItem

    'UseOverWriteとIsOverWriteをすり替える
    Shadows Property Value() As System.DateTime
        Get
            Return MyBase.Value
        End Get

        Set(ByVal Value As System.DateTime)
            ' While the editor is locked (feature on but unchecked, or view-only), only the combos
            ' are unlocked so the base setter can write into them, then relocked; isComboOnly
            ' leaves the buttons as they are. Before Load the relock is skipped because Load
            ' applies the lock itself. Being Shadows, this runs only through this type; a call
            ' through a base-type reference goes straight to the base setter.
            If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Value = Value
            If m_IsLoaded Then
                If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Shadows Property DBValue() As Object
        Get
            Return MyBase.DBValue
        End Get

        Set(ByVal Value As Object)
            ' Same unlock, write and relock pattern as Value, for the database value.
            If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.DBValue = Value
            If m_IsLoaded Then
                If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Shadows Property Era() As String
        Get
            Return MyBase.Era
        End Get

        Set(ByVal Value As String)
            ' Same unlock, write and relock pattern as Value.
            If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Era = Value
            If m_IsLoaded Then
                If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Shadows Property EraNumber() As Integer
        Get
            Return MyBase.EraNumber
        End Get

        Set(ByVal Value As Integer)
            ' Same unlock, write and relock pattern as Value.
            If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.EraNumber = Value
            If m_IsLoaded Then
                If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Shadows Property Year() As Integer
        Get
            Return MyBase.Year
        End Get

        Set(ByVal Value As Integer)
            ' Same unlock, write and relock pattern as Value.
            If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Year = Value
            If m_IsLoaded Then
                If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Shadows Property Month() As Integer
        Get
            Return MyBase.Month
        End Get

        Set(ByVal Value As Integer)
            ' Same unlock, write and relock pattern as Value.
            If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Month = Value
            If m_IsLoaded Then
                If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Shadows Property Day() As Integer
        Get
            Return MyBase.Day
        End Get

        Set(ByVal Value As Integer)
            ' Same unlock, write and relock pattern as Value.
            If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Day = Value
            If m_IsLoaded Then
                If (m_UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    'Us＝使用中（上書き不可）B＝上書き可　Vo＝表示のみ
    '上書き		使用中	ViewOnly		上書き可	使用中		説明
    '0			0		0				0			0			通常
    '0			0		1				0			0			ViewOnly
    '1			0		0				0			1			使用中指定
    '1			1		0				1			0			使用中上書き
    '1			1		0				1			1			上書き可

    'つまり
    '使用中			上書きFalse		ViewOnly False
    '上書き可		上書きTrue		ViewOnly False
    'それ以外		上書きTrue		ViewOnly Trueで、ControlOverWriteで設定

    Dim m_UseOverWrite As Boolean = True	'上書きするかどうか
    ''' <summary>
    ''' Stays False until the Load handler has applied the initial lock, so values set before Load
    ''' leave the combos unlocked and Load decides the lock.
    ''' </summary>
    Dim m_IsLoaded As Boolean = False
    ''' <summary>
    ''' Original combo colors, read from cmbEra in the constructor before any overwrite colors
    ''' replace them; used when the feature is turned off and, for fore and literal colors, in
    ''' view-only mode.
    ''' </summary>
    Protected DefaultMyForeColor As System.Drawing.Color
    Protected DefaultMyBackColor As System.Drawing.Color
    Protected DefaultMyLiteralColor As System.Drawing.Color

    'ViewOnlyモードなら
    '入力不可、上書き切り替え不可、手入力切り替え不可
    Dim m_ViewOnly As Boolean = False

    ''' <summary>
    ''' Order matters: everything is unlocked first, the default colors are captured from cmbEra
    ''' before SetColor replaces them, and only then are the menu items inserted. The initial colors
    ''' are the use-overwrite set, matching the defaults UseOverWrite True and IsOverWrite False;
    ''' the matching lock comes later in Load.
    ''' </summary>
    Public Sub New()

        SetReadOnly(False, False)

        DefaultMyForeColor = cmbEra.ForeColor
        DefaultMyBackColor = cmbEra.BackColor
        DefaultMyLiteralColor = cmbEra.LiteralColor

        SetColor(UseOverWriteForeColor, UseOverWriteBackColor, UseOverWriteLiteralColor)

        EditContextMenu()
    End Sub

    ''' <summary>
    ''' Inserts each checkable item at index 0 and a separator (the "-" caption) at index 1, so both
    ''' sit above any existing entries. It reads ContextMenu on the control and on all eight child
    ''' controls, so each must already have one, or a NullReferenceException is thrown.
    ''' </summary>
    Private Sub EditContextMenu()
        OverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        Hyphen = New System.Windows.Forms.MenuItem("-")
        ContextMenu.MenuItems.Add(0, OverWriteMenu)
        ContextMenu.MenuItems.Add(1, Hyphen)

        cmbEraOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        cmbEraHyphen = New System.Windows.Forms.MenuItem("-")
        cmbEra.ContextMenu.MenuItems.Add(0, cmbEraOverWriteMenu)
        cmbEra.ContextMenu.MenuItems.Add(1, cmbEraHyphen)

        btnEraOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        btnEraHyphen = New System.Windows.Forms.MenuItem("-")
        btnEra.ContextMenu.MenuItems.Add(0, btnEraOverWriteMenu)
        btnEra.ContextMenu.MenuItems.Add(1, btnEraHyphen)

        cmbYearOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        cmbYearHyphen = New System.Windows.Forms.MenuItem("-")
        cmbYear.ContextMenu.MenuItems.Add(0, cmbYearOverWriteMenu)
        cmbYear.ContextMenu.MenuItems.Add(1, cmbYearHyphen)

        btnYearOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        btnYearHyphen = New System.Windows.Forms.MenuItem("-")
        btnYear.ContextMenu.MenuItems.Add(0, btnYearOverWriteMenu)
        btnYear.ContextMenu.MenuItems.Add(1, btnYearHyphen)

        cmbMonthOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        cmbMonthHyphen = New System.Windows.Forms.MenuItem("-")
        cmbMonth.ContextMenu.MenuItems.Add(0, cmbMonthOverWriteMenu)
        cmbMonth.ContextMenu.MenuItems.Add(1, cmbMonthHyphen)

        btnMonthOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        btnMonthHyphen = New System.Windows.Forms.MenuItem("-")
        btnMonth.ContextMenu.MenuItems.Add(0, btnMonthOverWriteMenu)
        btnMonth.ContextMenu.MenuItems.Add(1, btnMonthHyphen)

        cmbDayOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        cmbDayHyphen = New System.Windows.Forms.MenuItem("-")
        cmbDay.ContextMenu.MenuItems.Add(0, cmbDayOverWriteMenu)
        cmbDay.ContextMenu.MenuItems.Add(1, cmbDayHyphen)

        btnDayOverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        btnDayHyphen = New System.Windows.Forms.MenuItem("-")
        btnDay.ContextMenu.MenuItems.Add(0, btnDayOverWriteMenu)
        btnDay.ContextMenu.MenuItems.Add(1, btnDayHyphen)
    End Sub

    ''' <summary>
    ''' Locks (True) or unlocks (False) the four combos, and gives the buttons the opposite Enabled
    ''' value unless isComboOnly is True. Open dropdowns are closed before locking so no list stays
    ''' open on a read-only combo.
    ''' </summary>
    Private Sub SetReadOnly(ByVal value As Boolean, Optional ByVal isComboOnly As Boolean = False)
        If value = True Then
            cmbEra.DroppedDown = False
            cmbYear.DroppedDown = False
            cmbMonth.DroppedDown = False
            cmbDay.DroppedDown = False
        End If
        cmbEra.ReadOnly = value
        cmbYear.ReadOnly = value
        cmbMonth.ReadOnly = value
        cmbDay.ReadOnly = value
        If Not isComboOnly Then
            btnEra.Enabled = Not value
            btnYear.Enabled = Not value
            btnMonth.Enabled = Not value
            btnDay.Enabled = Not value
        End If
    End Sub

    ''' <summary>
    ''' Stores the three colors as each combo's held colors, and paints them at once only on combos
    ''' that are not active; an active combo keeps its current display colors.
    ''' </summary>
    Private Sub SetColor(ByVal foreColor As System.Drawing.Color, _
        ByVal backColor As System.Drawing.Color, ByVal literalColor As System.Drawing.Color)
        Dim cmbs As JalnorexComboEditorForUserControl() = {cmbEra, cmbYear, cmbMonth, cmbDay}
        For Each cmb As JalnorexComboEditorForUserControl In cmbs
            cmb.SetHoldColor(JalnorexComboEditorForUserControl.ColorType.ForeColor, foreColor)
            cmb.SetHoldColor(JalnorexComboEditorForUserControl.ColorType.BackColor, backColor)
            cmb.SetHoldColor(JalnorexComboEditorForUserControl.ColorType.LiteralColor, literalColor)
            If Not cmb.GetIsActived Then
                cmb.ForeColor = foreColor
                cmb.BackColor = backColor
                cmb.LiteralColor = literalColor
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows or hides each of the nine overwrite items together with its separator, so a hidden
    ''' item leaves no separator behind.
    ''' </summary>
    Private Sub SetOverWriteMenuEnabled(ByVal value As Boolean)
        'このコントロール本体のメニュー
        OverWriteMenu.Enabled = value
        OverWriteMenu.Visible = value
        Hyphen.Visible = value
        'cmbEra
        cmbEraOverWriteMenu.Enabled = value
        cmbEraOverWriteMenu.Visible = value
        cmbEraHyphen.Visible = value
        'btnEraOverWriteMenu
        btnEraOverWriteMenu.Enabled = value
        btnEraOverWriteMenu.Visible = value
        btnEraHyphen.Visible = value
        'cmbYear
        cmbYearOverWriteMenu.Enabled = value
        cmbYearOverWriteMenu.Visible = value
        cmbYearHyphen.Visible = value
        'btnYear
        btnYearOverWriteMenu.Enabled = value
        btnYearOverWriteMenu.Visible = value
        btnYearHyphen.Visible = value
        'cmbMonth
        cmbMonthOverWriteMenu.Enabled = value
        cmbMonthOverWriteMenu.Visible = value
        cmbMonthHyphen.Visible = value
        'btnMonth
        btnMonthOverWriteMenu.Enabled = value
        btnMonthOverWriteMenu.Visible = value
        btnMonthHyphen.Visible = value
        'cmbDay
        cmbDayOverWriteMenu.Enabled = value
        cmbDayOverWriteMenu.Visible = value
        cmbDayHyphen.Visible = value
        'btnDay
        btnDayOverWriteMenu.Enabled = value
        btnDayOverWriteMenu.Visible = value
        btnDayHyphen.Visible = value
    End Sub

    ''' <summary>
    ''' Applies the initial lock, buttons included, from the properties set before Load, using the
    ''' same condition as the shadowed setters. Setting m_IsLoaded last lets later value writes
    ''' relock the combos.
    ''' </summary>
    Private Sub JalnorexResultDateTimeEditor3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (UseOverWrite = True AndAlso Not IsOverWrite) OrElse ViewOnly Then
            SetReadOnly(True, False)
        Else
            SetReadOnly(False, False)
        End If
        m_IsLoaded = True
    End Sub

    Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click, _
        cmbEraOverWriteMenu.Click, cmbYearOverWriteMenu.Click, cmbMonthOverWriteMenu.Click, cmbDayOverWriteMenu.Click, _
        btnEraOverWriteMenu.Click, btnYearOverWriteMenu.Click, btnMonthOverWriteMenu.Click, btnDayOverWriteMenu.Click
        ' Every overwrite item shares this handler; because the IsOverWrite setter keeps all nine
        ' checks equal, inverting the clicked item's check toggles the whole control.
        Dim mnu As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        If mnu.Checked Then
            IsOverWrite = False
        Else
            IsOverWrite = True
        End If
    End Sub

    ''' <summary>
    ''' These color properties are auto-implemented, so changing one does not repaint; the new color
    ''' shows the next time a state change calls SetColor. Each DefaultValue matches its initializer
    ''' so the designer does not serialize an unchanged color.
    ''' </summary>
    <System.ComponentModel.Description("上書きモードのフォアカラーの色を選択"), _
    System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Category("Jalnorex")> _
    Property OverWriteForeColor() As System.Drawing.Color = System.Drawing.SystemColors.WindowText

    <System.ComponentModel.DefaultValue(GetType(Color), "216,228,187"), _
    System.ComponentModel.Description("上書きモードのバックカラーの色を選択"), _
    System.ComponentModel.Category("Jalnorex")> _
    Property OverWriteBackColor() As System.Drawing.Color = System.Drawing.Color.FromArgb(216, 228, 187)

    <System.ComponentModel.Description("上書きモードのリテラルカラーの色を選択"), _
    System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Category("Jalnorex")> _
    Property OverWriteLiteralColor() As System.Drawing.Color = System.Drawing.SystemColors.WindowText

    <System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Description("上書き機能使用時のフォアカラーの色を選択"), _
    System.ComponentModel.Category("Jalnorex")> _
    Property UseOverWriteForeColor() As System.Drawing.Color = System.Drawing.SystemColors.WindowText

    <System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.DefaultValue(GetType(Color), "216,228,248"), _
    System.ComponentModel.Description("上書き機能使用時のバックカラーの色を選択")> _
    Property UseOverWriteBackColor() As System.Drawing.Color = System.Drawing.Color.FromArgb(216, 228, 248)

    <System.ComponentModel.DefaultValue(GetType(Color), "WindowText"), _
    System.ComponentModel.Description("上書き機能使用時のリテラルカラーの色を選択"), _
    System.ComponentModel.Category("Jalnorex")> _
    Property UseOverWriteLiteralColor() As System.Drawing.Color = System.Drawing.SystemColors.WindowText

    <System.ComponentModel.Description("Trueで上書き可能、Falseで上書き不可能"), _
    System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.DefaultValue(False)> _
    Property IsOverWrite() As Boolean
        Get
            ' The check on OverWriteMenu is the only storage for this value.
            Return OverWriteMenu.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' An unchanged value exits here, so there is no recolor and no OverWriteCheckedChanged
            ' event.
            If OverWriteMenu.Checked = Value Then Exit Property
            OverWriteMenu.Checked = Value
            cmbEraOverWriteMenu.Checked = Value
            cmbYearOverWriteMenu.Checked = Value
            cmbMonthOverWriteMenu.Checked = Value
            cmbDayOverWriteMenu.Checked = Value
            btnEraOverWriteMenu.Checked = Value
            btnYearOverWriteMenu.Checked = Value
            btnMonthOverWriteMenu.Checked = Value
            btnDayOverWriteMenu.Checked = Value
            ClearError()
            ' Example: with UseOverWrite True and ViewOnly False, setting True unlocks combos and
            ' buttons and paints back color 216,228,187, while setting False locks them and paints
            ' 216,228,248.
            If Not m_UseOverWrite OrElse ViewOnly Then
                ' Feature off or view-only: the lock state and colors stay as they are.
            ElseIf OverWriteMenu.Checked Then
                SetReadOnly(False)
                SetColor(OverWriteForeColor, OverWriteBackColor, OverWriteLiteralColor)
            Else
                SetReadOnly(True)
                SetColor(UseOverWriteForeColor, UseOverWriteBackColor, UseOverWriteLiteralColor)
            End If
            RaiseEvent OverWriteCheckedChanged()
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.Description("Trueで上書き機能を使用、Falseで上書き機能を不使用"), _
    System.ComponentModel.DefaultValue(True)> _
    Property UseOverWrite() As Boolean
        Get
            Return m_UseOverWrite
        End Get
        Set(ByVal Value As Boolean)
            ' Ignored while view-only. ViewOnly calls this setter before setting m_ViewOnly and
            ' clears m_ViewOnly before calling it when leaving, so this guard does not block those
            ' calls.
            If ViewOnly Then Exit Property
            SetOverWriteMenuEnabled(Value)
            m_UseOverWrite = Value
            ClearError()
            ' There are three outcomes. Feature on and checked gives an unlocked editor with
            ' overwrite colors; feature on and unchecked gives a locked one with use-overwrite
            ' colors; feature off gives an unlocked one with the original colors and hidden menu
            ' items.
            If m_UseOverWrite Then
                If IsOverWrite Then
                    SetReadOnly(False)
                    SetColor(OverWriteForeColor, OverWriteBackColor, OverWriteLiteralColor)
                Else
                    SetReadOnly(True)
                    SetColor(UseOverWriteForeColor, UseOverWriteBackColor, UseOverWriteLiteralColor)
                End If
            Else
                SetReadOnly(False)
                SetColor(DefaultMyForeColor, DefaultMyBackColor, DefaultMyLiteralColor)
            End If

        End Set
    End Property

    <System.ComponentModel.Description("Trueで表示専用モードを使用、False表示専用モードを不使用（上書き切り替え／手入力モードを不使用）"), _
    System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.DefaultValue(False)> _
    Property ViewOnly() As Boolean
        Get
            Return m_ViewOnly
        End Get
        Set(ByVal Value As Boolean)
            ClearError()
            If Value Then
                ' UseOverWrite = False serves only to hide the menu items; the saved flag is then
                ' written back so leaving view-only restores the earlier setting. Example: with
                ' UseOverWrite True and IsOverWrite False, setting ViewOnly True hides the menus,
                ' puts m_UseOverWrite back to True, locks everything and paints back color
                ' 220,210,255; setting it False again shows the menus and locks with use-overwrite
                ' colors.
                Dim savedUseOverWrite As Boolean = m_UseOverWrite
                UseOverWrite = False
                m_UseOverWrite = savedUseOverWrite
                SetReadOnly(True)
                SetColor(DefaultMyForeColor, ViewOnlyBackColor, DefaultMyLiteralColor)
                m_ViewOnly = True
            Else
                ' Cleared first, or the UseOverWrite setter would exit at its ViewOnly guard.
                m_ViewOnly = False
                UseOverWrite = m_UseOverWrite
            End If
        End Set
    End Property

    ''' <summary>
    ''' Back color painted by the ViewOnly setter; the fore and literal colors in that mode come
    ''' from the captured defaults.
    ''' </summary>
    <System.ComponentModel.Description("上書きモードのバックカラーの色を選択"), _
    System.ComponentModel.DefaultValue(GetType(Color), "220,210,255"), _
    System.ComponentModel.Category("Jalnorex")> _
    Property ViewOnlyBackColor() As System.Drawing.Color = System.Drawing.Color.FromArgb(220, 210, 255)
End Class
