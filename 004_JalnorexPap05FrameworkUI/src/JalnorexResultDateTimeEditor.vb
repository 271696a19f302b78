' Date-time editor that switches between a read-only "use overwrite" state and an editable
' "overwrite" state, each with its own fore, back and literal colors. The switch is a checkable
' item added to the top of the base context menu. IsOverWrite is stored in that item's Checked
' flag. Setting it changes ReadOnly, the drop-down's Enabled flag and the colors. UseOverWrite
' shows or hides the item and reapplies the state, or restores the defaults captured in New when
' set to False. While the control is active, the mode setters update only the base class's held
' colors and leave the displayed colors as they are. The color properties only store values until
' a mode setter runs again.
Imports System.ComponentModel

Public Class JalnorexResultDateTimeEditor
    Inherits JalnorexDateTimeEditor

    Public Event OverWriteCheckedChanged()

    '変数定義
    Private m_OverWriteForeColor As Color = SystemColors.WindowText
    ''' <summary>
    ''' Must stay equal to the DefaultValue string on OverWriteBackColor.
    ''' </summary>
    Private m_OverWriteBackColor As Color = Color.FromArgb(216, 228, 187)
    Private m_OverWriteLiteralColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Starts True while the menu item starts unchecked, which matches the read-only non-overwrite
    ''' state set up in New.
    ''' </summary>
    Private m_UseOverWrite As Boolean = True
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText
    Private m_UseOverWriteBackColor As Color = Color.FromArgb(216, 228, 248)
    Private m_UseOverWriteLiteralColor As Color = SystemColors.WindowText

    '初期カラーを保持
    Protected DefaultMyForeColor As Color
    ''' <summary>
    ''' Filled at the end of New from the use-overwrite colors, and reapplied when UseOverWrite is
    ''' set to False.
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

    <Category("Jalnorex"), _
    DefaultValue(GetType(Drawing.Color), "WindowText"), _
    Description("上書き機能使用時のリテラルカラーの色を選択")> _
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
            ' Assigning the current value returns before ReadOnly, colors or the event are
            ' touched.
            If OverWriteMenu.Checked = value Then Return
            OverWriteMenu.Checked = value
            'エラークリア
            ClearError()

            If OverWriteMenu.Checked = True Then
                'リードオンリー オフ
                Me.ReadOnly = False
                ' While active, only the held colors change; ReadOnly was already set above,
                ' whether or not the control is active.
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
                'リードオンリーオン
                Me.ReadOnly = True
                ' Unchecking with m_UseOverWrite False skips this branch entirely, so ReadOnly,
                ' colors and drop-down keep their values while the event is still raised.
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
            ' Raised once for each real change, whether it came from code or from the menu item.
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
            ' Unlike the combo editor, this setter has no view-only guard and always runs.
            OverWriteMenu.Enabled = value
            OverWriteMenu.Visible = value

            Hyphen.Visible = value

            m_UseOverWrite = value
            'エラークリア
            ClearError()


            ' Displayed colors are captured first so that an active control can keep showing them
            ' after the held colors change.
            Dim activeForeColor As Color = MyBase.ForeColor
            Dim activeBackColor As Color = MyBase.BackColor
            Dim activeLiteralColor As Color = MyBase.LiteralColor
            ' Three outcomes: overwrite gives editable text, overwrite colors and an enabled
            ' drop-down; non-overwrite gives read-only text, use-overwrite colors and a disabled
            ' drop-down; feature off gives editable text, default colors and an enabled drop-down.
            If m_UseOverWrite = True Then
                If IsOverWrite = True Then
                    'リードオンリーオフ
                    Me.ReadOnly = False
                    MyBase.ForeColor = m_OverWriteForeColor
                    MyBase.BackColor = m_OverWriteBackColor
                    MyBase.LiteralColor = m_OverWriteLiteralColor
                    MyBase.DropDown.Enabled = True
                Else
                    'リードオンリーオン
                    Me.ReadOnly = True
                    MyBase.ForeColor = m_UseOverWriteForeColor
                    MyBase.BackColor = m_UseOverWriteBackColor
                    MyBase.LiteralColor = m_UseOverWriteLiteralColor
                    MyBase.DropDown.Enabled = False
                End If
            Else
                'リードオンリーオフ
                Me.ReadOnly = False
                MyBase.ForeColor = DefaultMyForeColor
                MyBase.BackColor = DefaultMyBackColor
                MyBase.LiteralColor = DefaultMyLiteralColor
                MyBase.DropDown.Enabled = True
            End If
            ' The held colors always take the chosen state's colors.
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


    ''' <summary>
    ''' The editor starts read-only with the use-overwrite colors. The drop-down starts enabled; it
    ''' is first disabled when a setter enters the non-overwrite state.
    ''' </summary>
    Public Sub New()
        MyBase.BackColor = m_UseOverWriteBackColor
        MyBase.ForeColor = m_UseOverWriteForeColor
        MyBase.LiteralColor = m_UseOverWriteLiteralColor
        MyBase.DropDown.Enabled = True
        MyBase.ReadOnly = True
        ' EditContextMenu must run after the base constructor has created MyBase.ContextMenu,
        ' since it inserts into that menu.
        EditContextMenu()
        ' The defaults are captured after the colors above are applied, so they equal the
        ' use-overwrite colors as set at construction.
        DefaultMyForeColor = MyBase.ForeColor
        DefaultMyBackColor = MyBase.BackColor
        DefaultMyLiteralColor = MyBase.LiteralColor
    End Sub

    ''' <summary>
    ''' Toggles by assigning the opposite value, so the IsOverWrite setter does the Checked change,
    ''' ReadOnly, recoloring and the event.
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
        ' Indexes 0 and 1 put the overwrite item and its separator ahead of the base menu's
        ' existing items.
        MyBase.ContextMenu.MenuItems.Add(0, OverWriteMenu)
        MyBase.ContextMenu.MenuItems.Add(1, Hyphen)

    End Sub
End Class
