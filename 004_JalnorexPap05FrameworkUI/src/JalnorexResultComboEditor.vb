' Combo editor with two display states chosen from a checkable item that is added to the top of
' the base context menu. In the "overwrite" state the drop-down is enabled, and in the plain "use
' overwrite" state it is disabled. Each state has its own fore, back and literal colors.
' IsOverWrite is stored in the menu item's Checked flag. UseOverWrite shows or hides that item and
' reapplies colors. ViewOnly forces UseOverWrite off and applies its own back color, but keeps the
' earlier UseOverWrite value so that turning ViewOnly off restores it. While the control is
' active, the mode setters change only the base class's held colors and leave the displayed ones
' alone. Setting a color property only stores it; nothing changes on screen until a mode setter
' runs again.
Imports System.ComponentModel

Public Class JalnorexResultComboEditor
    Inherits JalnorexComboEditor

    Public Event OverWriteCheckedChanged()
    '変数定義
    Private m_OverWriteForeColor As Color = SystemColors.WindowText
    ''' <summary>
    ''' Must stay equal to the DefaultValue string on OverWriteBackColor so the designer treats the
    ''' default as unchanged.
    ''' </summary>
    Private m_OverWriteBackColor As Color = Color.FromArgb(216, 228, 187)
    Private m_OverWriteLiteralColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Starts True while the menu item starts unchecked, so a new editor is in the non-overwrite
    ''' state with the drop-down disabled.
    ''' </summary>
    Private m_UseOverWrite As Boolean = True
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText
    Private m_UseOverWriteBackColor As Color = Color.FromArgb(216, 228, 248)
    Private m_UseOverWriteLiteralColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Set only through ViewOnly; while True it makes the UseOverWrite setter return at once.
    ''' </summary>
    Private m_ViewOnly As Boolean = False

    '初期カラーを保持
    Protected DefaultMyForeColor As Color
    ''' <summary>
    ''' New fills all three defaults after applying the use-overwrite colors, so they equal those
    ''' colors, not the base control's colors.
    ''' </summary>
    Protected DefaultMyBackColor As Color
    Protected DefaultMyLiteralColor As Color

    ''' <summary>
    ''' Its Checked flag is the only storage for IsOverWrite.
    ''' </summary>
    Private WithEvents OverWriteMenu As MenuItem
    Private Hyphen As MenuItem

    <Category("Jalnorex"), _
    DefaultValue(GetType(Drawing.Color), "WindowText"), _
    Description("上書きモードのフォアカラーの色を選択")> _
    Public Property OverWriteForeColor() As Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteForeColor = value
        End Set
    End Property

    <Category("Jalnorex"), _
    DefaultValue(GetType(Drawing.Color), "216,228,187"), _
    Description("上書きモードのバックカラーの色を選択")> _
    Public Property OverWriteBackColor() As Color
        Get
            Return m_OverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteBackColor = value
        End Set
    End Property

    <Category("Jalnorex"), _
    DefaultValue(GetType(Drawing.Color), "WindowText"), _
    Description("上書きモードのリテラルカラーの色を選択")> _
    Public Property OverWriteLiteralColor() As Color
        Get
            Return m_OverWriteLiteralColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteLiteralColor = value
        End Set
    End Property

    <Category("Jalnorex"), _
    DefaultValue(GetType(Drawing.Color), "WindowText"), _
    Description("上書き機能使用時のフォアカラーの色を選択")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteForeColor = value
        End Set
    End Property
    <Category("Jalnorex"), _
    DefaultValue(GetType(Drawing.Color), "216,228,248"), _
    Description("上書き機能使用時のバックカラーの色を選択")> _
    Public Property UseOverWriteBackColor() As Color
        Get
            Return m_UseOverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteBackColor = value
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), _
    Description("上書き機能使用時のリテラルカラーの色を選択"), _
    Category("Jalnorex")> _
    Public Property UseOverWriteLiteralColor() As Color
        Get
            Return m_UseOverWriteLiteralColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteLiteralColor = value
        End Set
    End Property

    <Category("Jalnorex"), _
     DefaultValue(False), _
     Description("Trueで上書き可能、Falseで上書き不可能")> _
    Public Property IsOverWrite() As Boolean
        Get
            Return OverWriteMenu.Checked
        End Get
        Set(ByVal value As Boolean)

            ' Assigning the current value returns early, so no error clearing, color change or
            ' OverWriteCheckedChanged event happens.
            If OverWriteMenu.Checked = value Then Return
            OverWriteMenu.Checked = value

            'エラークリア
            ClearError()

            If OverWriteMenu.Checked = True Then
                ' While active, only the held colors are updated; the displayed colors are not
                ' touched here.
                If Me.IsActived = True Then
                    holdForeColor = m_OverWriteForeColor
                    holdBackColor = m_OverWriteBackColor
                    holdLiteralColor = m_OverWriteLiteralColor
                    MyBase.DropDown.Enabled = True
                Else
                    MyBase.ForeColor = m_OverWriteForeColor
                    MyBase.BackColor = m_OverWriteBackColor
                    MyBase.LiteralColor = m_OverWriteLiteralColor
                    holdForeColor = m_OverWriteForeColor
                    holdBackColor = m_OverWriteBackColor
                    holdLiteralColor = m_OverWriteLiteralColor
                    MyBase.DropDown.Enabled = True
                End If
            ElseIf m_UseOverWrite = True Then
                If Me.IsActived = True Then
                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                    holdLiteralColor = m_UseOverWriteLiteralColor
                    MyBase.DropDown.Enabled = False
                Else
                    MyBase.ForeColor = m_UseOverWriteForeColor
                    MyBase.BackColor = m_UseOverWriteBackColor
                    MyBase.LiteralColor = m_UseOverWriteLiteralColor
                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                    holdLiteralColor = m_UseOverWriteLiteralColor
                    MyBase.DropDown.Enabled = False
                End If
            End If
            ' Raised for every real change, including one made from the menu click handler.
            RaiseEvent OverWriteCheckedChanged()
        End Set
    End Property

    <Category("Jalnorex"), _
     DefaultValue(True), _
     Description("Trueで上書き機能を使用、Falseで上書き機能を不使用")> _
        Public Property UseOverWrite() As Boolean
        Get
            Return m_UseOverWrite
        End Get
        Set(ByVal value As Boolean)

            ' ViewOnly calls this setter before it sets m_ViewOnly to True, and after it sets
            ' m_ViewOnly to False, so this guard blocks only outside callers.
            If ViewOnly = True Then Return

            OverWriteMenu.Enabled = value
            OverWriteMenu.Visible = value
            Hyphen.Visible = value

            m_UseOverWrite = value
            'エラークリア
            ClearError()


            ' Displayed colors are captured first so they can be put back below if the control is
            ' active.
            Dim activeForeColor As Color = MyBase.ForeColor
            Dim activeBackColor As Color = MyBase.BackColor
            Dim activeLiteralColor As Color = MyBase.LiteralColor
            If m_UseOverWrite = True Then
                If IsOverWrite = True Then
                    MyBase.ForeColor = m_OverWriteForeColor
                    MyBase.BackColor = m_OverWriteBackColor
                    MyBase.LiteralColor = m_OverWriteLiteralColor
                    MyBase.DropDown.Enabled = True
                Else
                    MyBase.ForeColor = m_UseOverWriteForeColor
                    MyBase.BackColor = m_UseOverWriteBackColor
                    MyBase.LiteralColor = m_UseOverWriteLiteralColor
                    MyBase.DropDown.Enabled = False
                End If
            Else
                MyBase.ForeColor = DefaultMyForeColor
                MyBase.BackColor = DefaultMyBackColor
                MyBase.LiteralColor = DefaultMyLiteralColor
                MyBase.DropDown.Enabled = True
            End If
            ' The held colors always take the newly chosen state's colors.
            holdForeColor = MyBase.ForeColor
            holdBackColor = MyBase.BackColor
            holdLiteralColor = MyBase.LiteralColor
            ' Example: an active editor showing colors A gets UseOverWrite set to False. The held
            ' colors become the defaults, and the displayed colors are put back to A.
            If Me.IsActived = True Then
                MyBase.ForeColor = activeForeColor
                MyBase.BackColor = activeBackColor
                MyBase.LiteralColor = activeLiteralColor
            End If
        End Set
    End Property

    <Category("Jalnorex"), _
    DefaultValue(False), _
    Description("Trueで表示専用モードを使用、False表示専用モードを不使用（上書き切り替え／手入力モードを不使用）")> _
    Public Property ViewOnly() As Boolean
        Get
            Return m_ViewOnly
        End Get
        Set(ByVal value As Boolean)

            ClearError()
            If value Then
                ' UseOverWrite = False hides the menu item, applies the default colors and enables
                ' the drop-down. m_UseOverWrite is then put back so that leaving ViewOnly restores
                ' the earlier choice. The menu's Checked state is not changed.
                Dim keepUseOverWrite As Boolean = m_UseOverWrite
                UseOverWrite = False
                m_UseOverWrite = keepUseOverWrite
                Me.ReadOnly = True
                ' The held colors stay at the defaults set by UseOverWrite; only the displayed
                ' back color becomes ViewOnlyBackColor.
                MyBase.ForeColor = DefaultMyForeColor
                MyBase.BackColor = ViewOnlyBackColor
                MyBase.LiteralColor = DefaultMyLiteralColor
                m_ViewOnly = True
            Else
                ' m_ViewOnly must be False before UseOverWrite is assigned, or the guard in that
                ' setter would return without reapplying anything.
                m_ViewOnly = False
                Me.ReadOnly = False
                ' Runs the UseOverWrite setter again with the stored value, which restores menu
                ' visibility, colors and drop-down state.
                Me.UseOverWrite = Me.m_UseOverWrite
            End If
        End Set
    End Property

    ''' <summary>
    ''' Auto-property given 220,210,255 in New so that it matches its DefaultValue.
    ''' </summary>
    <Description("上書きモードのバックカラーの色を選択"), _
    Category("Jalnorex"), _
        DefaultValue(GetType(Drawing.Color), "220,210,255")> _
    Public Property ViewOnlyBackColor() As Color


    ''' <summary>
    ''' Applies the non-overwrite colors and disables the drop-down before capturing the defaults.
    ''' With unchanged settings, UseOverWrite = False therefore shows the same colors as the
    ''' non-overwrite state.
    ''' </summary>
    Public Sub New()
        MyBase.BackColor = m_UseOverWriteBackColor
        MyBase.ForeColor = m_UseOverWriteForeColor
        MyBase.LiteralColor = m_UseOverWriteLiteralColor
        MyBase.DropDown.Enabled = False
        ' Relies on the base constructor having created MyBase.ContextMenu, because items are
        ' inserted into it.
        EditContextMenu()
        DefaultMyForeColor = MyBase.ForeColor
        DefaultMyBackColor = MyBase.BackColor
        DefaultMyLiteralColor = MyBase.LiteralColor
        ViewOnlyBackColor = Color.FromArgb(220, 210, 255)
    End Sub

    ''' <summary>
    ''' Toggles by assigning the opposite value, so the IsOverWrite setter does the Checked change,
    ''' the recoloring and the event.
    ''' </summary>
    Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click

        If OverWriteMenu.Checked Then
            IsOverWrite = False
        Else
            IsOverWrite = True
        End If
    End Sub

    Private Sub EditContextMenu()

        OverWriteMenu = New MenuItem("上書きする(&W)")
        Hyphen = New MenuItem("-")
        ' Indexes 0 and 1 put the overwrite item and its separator ahead of every item the base
        ' menu already holds.
        MyBase.ContextMenu.MenuItems.Add(0, OverWriteMenu)
        MyBase.ContextMenu.MenuItems.Add(1, Hyphen)

    End Sub
End Class
