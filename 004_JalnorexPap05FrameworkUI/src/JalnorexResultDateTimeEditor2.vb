' A date editor that adds an overwrite lock on top of JalnorexDateTimeEditor2. While the feature
' is on and overwrite is off, the era, year, month and day combos are read-only and their buttons
' are disabled. Each of the three states (locked, unlocked and view-only) has its own colour set.
' IsOverWrite is stored as the Checked state of a menu item inserted into the control's own
' context menu and into each combo's and button's menu; clicking any of them toggles it. Value
' setters briefly unlock the combos and relock them only after Load has run. ViewOnly overrides
' everything but remembers the UseOverWrite choice.
Imports System.ComponentModel
Imports System.Drawing

Public Class JalnorexResultDateTimeEditor2
    Inherits JalnorexDateTimeEditor2
    Public Event OverWriteCheckedChanged()
    Private m_UseOverWrite As Boolean = True       '上書き機能を使用するかどうか
    ''' <summary>
    ''' Set only by the Load handler. Before that, the value setters unlock the combos but never
    ''' relock them, so Load alone decides the initial lock state.
    ''' </summary>
    Private m_IsLoaded As Boolean = False
    ''' <summary>
    ''' Captured from cmbEra in the constructor before any SetColor call. They are reapplied when
    ''' the feature is turned off, and the fore and literal colours are reused in view-only mode.
    ''' </summary>
    Protected DefaultMyForeColor As Color
    Protected DefaultMyBackColor As Color
    Protected DefaultMyLiteralColor As Color
    ''' <summary>
    ''' While True, the UseOverWrite setter is ignored, and IsOverWrite only syncs the menus and
    ''' raises its event without touching the lock or the colours.
    ''' </summary>
    Private m_ViewOnly As Boolean = False

    ''' <summary>
    ''' One overwrite item plus one separator per context menu: the control's own, and one for each
    ''' combo and each button. All nine items are WithEvents so OverWriteMenu_Click handles every
    ''' one of them, and OverWriteMenu's Checked is the stored IsOverWrite state.
    ''' </summary>
    Private WithEvents OverWriteMenu As MenuItem
    Private Hyphen As MenuItem
    Private WithEvents cmbEraOverWriteMenu As MenuItem
    Private cmbEraHyphen As MenuItem
    Private WithEvents cmbYearOverWriteMenu As MenuItem
    Private cmbYearHyphen As MenuItem
    Private WithEvents cmbMonthOverWriteMenu As MenuItem
    Private cmbMonthHyphen As MenuItem
    Private WithEvents cmbDayOverWriteMenu As MenuItem
    Private cmbDayHyphen As MenuItem

    Private WithEvents btnEraOverWriteMenu As MenuItem
    Private btnEraHyphen As MenuItem
    Private WithEvents btnYearOverWriteMenu As MenuItem
    Private btnYearHyphen As MenuItem
    Private WithEvents btnMonthOverWriteMenu As MenuItem
    Private btnMonthHyphen As MenuItem
    Private WithEvents btnDayOverWriteMenu As MenuItem
    Private btnDayHyphen As MenuItem

    ''' <summary>
    ''' The setter tests the same condition that means "locked" and unlocks only the combos
    ''' (isComboOnly True, so the buttons are untouched) around the base assignment. It relocks them
    ''' once loaded. Example: with UseOverWrite True and IsOverWrite False after Load, the calls run
    ''' SetReadOnly(False, True), the assignment, then SetReadOnly(True, True).
    ''' </summary>
    Public Overloads Property Value() As DateTime
        Get
            Return MyBase.Value
        End Get
        Set(ByVal value As DateTime)
            If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Value = value
            If m_IsLoaded Then
                If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same unlock, assign and relock sequence as Value, applied to the database-form value.
    ''' </summary>
    Public Overloads Property DBValue() As Object
        Get
            Return MyBase.DBValue
        End Get
        Set(ByVal value As Object)
            If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.DBValue = value
            If m_IsLoaded Then
                If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same sequence as Value; every part setter below repeats it so a programmatic change works
    ''' even while the combos are locked.
    ''' </summary>
    Public Overloads Property Era() As String
        Get
            Return MyBase.Era
        End Get
        Set(ByVal value As String)
            If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Era = value
            If m_IsLoaded Then
                If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property


    Public Overloads Property EraNumber() As Integer
        Get
            Return MyBase.EraNumber
        End Get
        Set(ByVal value As Integer)
            If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.EraNumber = value
            If m_IsLoaded Then
                If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Public Overloads Property Year() As Integer
        Get
            Return MyBase.Year
        End Get
        Set(ByVal value As Integer)
            If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Year = value
            If m_IsLoaded Then
                If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Public Overloads Property Month() As Integer
        Get
            Return MyBase.Month
        End Get
        Set(ByVal value As Integer)
            If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Month = value
            If m_IsLoaded Then
                If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    Public Overloads Property Day() As Integer
        Get
            Return MyBase.Day
        End Get
        Set(ByVal value As Integer)
            If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                SetReadOnly(False, True)
            End If
            MyBase.Day = value
            If m_IsLoaded Then
                If (m_UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
                    SetReadOnly(True, True)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue strings match the initializers, so the designer treats unchanged colours as
    ''' defaults. This colour set is used while overwrite is switched on, when the combos are
    ''' editable.
    ''' </summary>
    <Category("Jalnorex"), Description("上書きモードのフォアカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property OverWriteForeColor() As Color = SystemColors.WindowText

    <Category("Jalnorex"), Description("上書きモードのバックカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "216,228,187")> _
    Public Property OverWriteBackColor() As Color = Color.FromArgb(216, 228, 187)

    <Category("Jalnorex"), Description("上書きモードのリテラルカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property OverWriteLiteralColor() As Color = SystemColors.WindowText

    ''' <summary>
    ''' Colours for the locked state: the feature is in use but overwrite is off. The constructor
    ''' applies these first, because the feature starts on and overwrite starts off.
    ''' </summary>
    <Category("Jalnorex"), Description("上書き機能使用時のフォアカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property UseOverWriteForeColor() As Color = SystemColors.WindowText

    <Category("Jalnorex"), Description("上書き機能使用時のバックカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "216,228,248")> _
    Public Property UseOverWriteBackColor() As Color = Color.FromArgb(216, 228, 248)

    <Category("Jalnorex"), Description("上書き機能使用時のリテラルカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property UseOverWriteLiteralColor() As Color = SystemColors.WindowText

    <Category("Jalnorex"), Description("Trueで上書き可能、Falseで上書き不可能"), DefaultValue(False)> _
    Public Property IsOverWrite() As Boolean
        Get
            ' The state lives in the menu item, so it starts False with the item unchecked.
            Return OverWriteMenu.Checked
        End Get
        Set(ByVal value As Boolean)
            ' An unchanged value exits here, so no ClearError call, no lock change and no event
            ' occur.
            If OverWriteMenu.Checked = value Then
                Exit Property
            End If
            OverWriteMenu.Checked = value

            ' All nine checkmarks are kept identical, so whichever context menu the user opens
            ' shows the current state and the click handler reads a consistent value.
            cmbEraOverWriteMenu.Checked = value
            cmbYearOverWriteMenu.Checked = value
            cmbMonthOverWriteMenu.Checked = value
            cmbDayOverWriteMenu.Checked = value

            btnEraOverWriteMenu.Checked = value
            btnYearOverWriteMenu.Checked = value
            btnMonthOverWriteMenu.Checked = value
            btnDayOverWriteMenu.Checked = value

            ClearError()
            ' When the feature is off or view-only is active, only the menus are updated and the
            ' event is still raised; the lock and the colours stay as they are.
            If Not m_UseOverWrite OrElse ViewOnly Then
                ' Feature off or view-only: the lock state and colours stay as they are.
            ElseIf OverWriteMenu.Checked Then
                ' isComboOnly False here, so the buttons are enabled or disabled together with the
                ' combos.
                SetReadOnly(False, False)
                SetColor(OverWriteForeColor, OverWriteBackColor, OverWriteLiteralColor)
            Else
                SetReadOnly(True, False)
                SetColor(UseOverWriteForeColor, UseOverWriteBackColor, UseOverWriteLiteralColor)
            End If
            RaiseEvent OverWriteCheckedChanged()
        End Set
    End Property

    <Category("Jalnorex"), Description("Trueで上書き機能を使用、Falseで上書き機能を不使用"), DefaultValue(True)> _
    Public Property UseOverWrite() As Boolean
        Get
            Return m_UseOverWrite
        End Get
        Set(ByVal value As Boolean)
            ' In view-only mode even m_UseOverWrite is left unchanged. ViewOnly itself calls this
            ' setter before m_ViewOnly becomes True, so that internal call is not blocked.
            If ViewOnly Then
                Return
            End If
            ' Hides and disables all nine overwrite items and their separators when the feature is
            ' turned off.
            SetOverWriteMenuEnabled(value)

            m_UseOverWrite = value
            ClearError()
            If m_UseOverWrite Then
                If IsOverWrite Then
                    SetReadOnly(False, False)
                    SetColor(OverWriteForeColor, OverWriteBackColor, OverWriteLiteralColor)
                Else
                    SetReadOnly(True, False)
                    SetColor(UseOverWriteForeColor, UseOverWriteBackColor, UseOverWriteLiteralColor)
                End If
            Else
                ' With the feature off, the control is fully editable and shows the colours
                ' captured at construction.
                SetReadOnly(False, False)
                SetColor(DefaultMyForeColor, DefaultMyBackColor, DefaultMyLiteralColor)
            End If
        End Set
    End Property

    <Category("Jalnorex"), Description("Trueで表示専用モードを使用、False表示専用モードを不使用（上書き切り替え／手入力モードを不使用）"), DefaultValue(False)> _
    Public Property ViewOnly() As Boolean
        Get
            Return m_ViewOnly
        End Get
        Set(ByVal value As Boolean)
            ClearError()
            If value Then
                '表示専用
                Dim savedUseOverWrite As Boolean = m_UseOverWrite
                UseOverWrite = False
                m_UseOverWrite = savedUseOverWrite
                ' Locks the combos and buttons and uses ViewOnlyBackColor with the default fore
                ' and literal colours.
                SetReadOnly(True, False)
                SetColor(DefaultMyForeColor, ViewOnlyBackColor, DefaultMyLiteralColor)
                m_ViewOnly = True
            Else
                '表示専用では無い
                m_ViewOnly = False
                ' m_ViewOnly is cleared first so the setter's guard passes. The setter then shows
                ' the menus again if the saved choice was True, and picks the lock and colours
                ' from IsOverWrite.
                UseOverWrite = m_UseOverWrite
            End If
        End Set
    End Property


    ''' <summary>
    ''' Used only as the back colour while ViewOnly is True.
    ''' </summary>
    <Category("Jalnorex"), Description("上書きモードのバックカラーの色を選択"), DefaultValue(GetType(System.Drawing.Color), "220,210,255")> _
    Public Property ViewOnlyBackColor() As Color = Color.FromArgb(220, 210, 255)

    ''' <summary>
    ''' Leaves everything unlocked until Load. It applies the locked-state colours because the
    ''' feature defaults to on and overwrite to off, and builds the menus last.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetReadOnly(False, False)
        ' Must come before SetColor, which overwrites cmbEra's colours.
        DefaultMyForeColor = cmbEra.ForeColor
        DefaultMyBackColor = cmbEra.BackColor
        DefaultMyLiteralColor = cmbEra.LiteralColor
        SetColor(UseOverWriteForeColor, UseOverWriteBackColor, UseOverWriteLiteralColor)
        EditContextMenu()
    End Sub

    ''' <summary>
    ''' Inserting at indexes 0 and 1 puts the overwrite item and a "-" separator ahead of the
    ''' existing entries. This relies on each ContextMenu already existing on the base control and
    ''' its parts.
    ''' </summary>
    Private Sub EditContextMenu()
        Me.OverWriteMenu = New MenuItem("上書きする(&W)")
        Me.Hyphen = New MenuItem("-")
        Me.ContextMenu.MenuItems.Add(0, Me.OverWriteMenu)
        Me.ContextMenu.MenuItems.Add(1, Me.Hyphen)

        Me.cmbEraOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.cmbEraHyphen = New MenuItem("-")
        Me.cmbEra.ContextMenu.MenuItems.Add(0, cmbEraOverWriteMenu)
        Me.cmbEra.ContextMenu.MenuItems.Add(1, Me.cmbEraHyphen)

        Me.btnEraOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.btnEraHyphen = New MenuItem("-")
        Me.btnEra.ContextMenu.MenuItems.Add(0, Me.btnEraOverWriteMenu)
        Me.btnEra.ContextMenu.MenuItems.Add(1, Me.btnEraHyphen)

        Me.cmbYearOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.cmbYearHyphen = New MenuItem("-")
        Me.cmbYear.ContextMenu.MenuItems.Add(0, Me.cmbYearOverWriteMenu)
        Me.cmbYear.ContextMenu.MenuItems.Add(1, Me.cmbYearHyphen)

        Me.btnYearOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.btnYearHyphen = New MenuItem("-")
        Me.btnYear.ContextMenu.MenuItems.Add(0, Me.btnYearOverWriteMenu)
        Me.btnYear.ContextMenu.MenuItems.Add(1, Me.btnYearHyphen)

        Me.cmbMonthOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.cmbMonthHyphen = New MenuItem("-")
        Me.cmbMonth.ContextMenu.MenuItems.Add(0, Me.cmbMonthOverWriteMenu)
        Me.cmbMonth.ContextMenu.MenuItems.Add(1, cmbMonthHyphen)

        Me.btnMonthOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.btnMonthHyphen = New MenuItem("-")
        Me.btnMonth.ContextMenu.MenuItems.Add(0, Me.btnMonthOverWriteMenu)
        Me.btnMonth.ContextMenu.MenuItems.Add(1, Me.btnMonthHyphen)

        Me.cmbDayOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.cmbDayHyphen = New MenuItem("-")
        Me.cmbDay.ContextMenu.MenuItems.Add(0, Me.cmbDayOverWriteMenu)
        Me.cmbDay.ContextMenu.MenuItems.Add(1, Me.cmbDayHyphen)

        Me.btnDayOverWriteMenu = New MenuItem("上書きする(&W)")
        Me.btnDayHyphen = New MenuItem("-")
        Me.btnDay.ContextMenu.MenuItems.Add(0, Me.btnDayOverWriteMenu)
        Me.btnDay.ContextMenu.MenuItems.Add(1, Me.btnDayHyphen)
    End Sub

    ''' <summary>
    ''' A True value locks. The drop-downs are closed first so an open list does not stay open over
    ''' a locked combo. isComboOnly True leaves the buttons as they are.
    ''' </summary>
    Private Sub SetReadOnly(ByVal value As Boolean, _
                Optional ByVal isComboOnly As Boolean = False)
        If value Then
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
    ''' SetHoldColor stores the colours on every combo. They are shown immediately only on combos
    ''' whose GetIsActived is False; active combos keep their present colours for now.
    ''' </summary>
    Private Sub SetColor(ByVal foreColor As Color, ByVal backColor As Color, ByVal literalColor As Color)
        For Each combo As JalnorexComboEditorForUserControl In _
            New JalnorexComboEditorForUserControl() {cmbEra, cmbYear, cmbMonth, cmbDay}
            combo.SetHoldColor(JalnorexComboEditorForUserControl.ColorType.ForeColor, foreColor)
            combo.SetHoldColor(JalnorexComboEditorForUserControl.ColorType.BackColor, backColor)
            combo.SetHoldColor(JalnorexComboEditorForUserControl.ColorType.LiteralColor, literalColor)
            If Not combo.GetIsActived() Then
                combo.ForeColor = foreColor
                combo.BackColor = backColor
                combo.LiteralColor = literalColor
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both Enabled and Visible are set, and the separators are hidden too, so no stray separator
    ''' is left at the top of a menu.
    ''' </summary>
    Private Sub SetOverWriteMenuEnabled(ByVal value As Boolean)
        OverWriteMenu.Enabled = value
        OverWriteMenu.Visible = value
        Hyphen.Visible = value

        cmbEraOverWriteMenu.Enabled = value
        cmbEraOverWriteMenu.Visible = value
        cmbEraHyphen.Visible = value

        btnEraOverWriteMenu.Enabled = value
        btnEraOverWriteMenu.Visible = value
        btnEraHyphen.Visible = value

        cmbYearOverWriteMenu.Enabled = value
        cmbYearOverWriteMenu.Visible = value
        cmbYearHyphen.Visible = value

        btnYearOverWriteMenu.Enabled = value
        btnYearOverWriteMenu.Visible = value
        btnYearHyphen.Visible = value

        cmbMonthOverWriteMenu.Enabled = value
        cmbMonthOverWriteMenu.Visible = value
        cmbMonthHyphen.Visible = value

        btnMonthOverWriteMenu.Enabled = value
        btnMonthOverWriteMenu.Visible = value
        btnMonthHyphen.Visible = value

        cmbDayOverWriteMenu.Enabled = value
        cmbDayOverWriteMenu.Visible = value
        cmbDayHyphen.Visible = value

        btnDayOverWriteMenu.Enabled = value
        btnDayOverWriteMenu.Visible = value
        btnDayHyphen.Visible = value
    End Sub

    ''' <summary>
    ''' Uses the same locked condition as the setters, but also sets the buttons (isComboOnly
    ''' False). Setting m_IsLoaded afterwards lets later value sets relock.
    ''' </summary>
    Private Sub JalnorexResultDateTimeEditor2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (UseOverWrite AndAlso (Not IsOverWrite)) OrElse ViewOnly Then
            SetReadOnly(True, False)
        Else
            SetReadOnly(False, False)
        End If
        m_IsLoaded = True
    End Sub

    Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As EventArgs) _
                                        Handles cmbYearOverWriteMenu.Click, _
                                        cmbMonthOverWriteMenu.Click, _
                                        cmbDayOverWriteMenu.Click, _
                                        btnYearOverWriteMenu.Click, _
                                        btnMonthOverWriteMenu.Click, _
                                        btnDayOverWriteMenu.Click, _
                                        OverWriteMenu.Click, _
                                        cmbEraOverWriteMenu.Click, _
                                        btnEraOverWriteMenu.Click
        ' The items are in sync, so any clicked item gives the same result. The toggle is done
        ' here: if the item is checked, IsOverWrite becomes False, which relocks the combos and
        ' applies the UseOverWrite colours.
        Dim ui As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        If ui.Checked Then
            IsOverWrite = False
        Else
            IsOverWrite = True
        End If
    End Sub

End Class
