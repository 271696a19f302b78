' Extends the masked edit control with a switchable overwrite mode. A checkable item inserted at
' the top of the inherited context menu toggles the control between read-only and editable, and
' each mode paints its own fore, back and literal colours. IsOverWrite, UseOverWrite and ViewOnly
' are layered switches: ViewOnly overrides UseOverWrite, and UseOverWrite decides whether
' IsOverWrite's mode colours apply at all. The constructor records the base control's colours
' before replacing them, so the other modes can return to them. A nested designer gives ImeMode a
' NoControl default to match the constructor.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports GrapeCity.Win.Input.Design

''' <summary>
''' Attaches the nested designer so the property grid sees the adjusted ImeMode default.
''' </summary>
<Designer(GetType(JalnorexResultMaskedEdit.ResultMaskedEditDesigner))> _
Public Class JalnorexResultMaskedEdit
    Inherits JalnorexMaskedEdit

#Region "定義"

#Region "イベント"
    ''' <summary>
    ''' メニューチェックの状態変化イベントハンドラ
    ''' </summary>
    ''' <remarks>メニューのチェック状態が変化したときに呼び出すイベントハンドラ</remarks>
    Public Event OverWriteCheckedChanged()


#End Region

#Region "変数"

    ''' <summary>
    ''' 上書き 全般時の色（手入力）を保持する変数
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("上書きモードのフォアカラーの色を選択")> _
    Public Property OverWriteForeColor() As Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' This is the colour set used while overwrite is on and the control is editable. Like the
    ''' other colour settings, storing a value repaints nothing; it takes effect only the next time
    ''' IsOverWrite or UseOverWrite applies it.
    ''' </summary>
    Private m_OverWriteForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' 上書き「使わない」時の色（表示専用）を保持する変数
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(GetType(Color), "216,228,187"), Description("上書きモードのバックカラーの色を選択")> _
    Public Property OverWriteBackColor() As Color
        Get
            Return m_OverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteBackColor = value
        End Set
    End Property
    Private m_OverWriteBackColor As Color = Color.FromArgb(216, 228, 187)

    ''' <summary>
    ''' 上書き 全般時の色（手入力）を保持する変数
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("上書きモードのリテラルカラーの色を選択")> _
    Public Property OverWriteLiteralColor() As Color
        Get
            Return m_OverWriteLiteralColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteLiteralColor = value
        End Set
    End Property
    Private m_OverWriteLiteralColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Records whether the overwrite toggle is offered at all. It is kept apart from the menu
    ''' item's state so that ViewOnly can reapply it when turned off.
    ''' </summary>
    Private m_UseOverWrite As Boolean = True

    ''' <summary>
    ''' 上書き 使うカラーを保持する変数
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("上書き機能使用時のフォアカラーの色を選択")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteForeColor = value
        End Set
    End Property
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' 上書き 使わないカラーを保持する変数
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(GetType(Color), "216,228,248"), Description("上書き機能使用時のバックカラーの色を選択")> _
    Public Property UseOverWriteBackColor() As Color
        Get
            Return m_UseOverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteBackColor = value
        End Set
    End Property
    Private m_UseOverWriteBackColor As Color = Color.FromArgb(216, 228, 248)

    ''' <summary>
    '''  上書き 使うカラーを保持する変数
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("上書き機能使用時のリテラルカラーの色を選択")> _
    Public Property UseOverWriteLiteralColor() As Color
        Get
            Return m_UseOverWriteLiteralColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteLiteralColor = value
        End Set
    End Property
    Private m_UseOverWriteLiteralColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' 上書き OKかダメかを保持する項目
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(False), Description("Trueで上書き可能、Falseで上書き不可能")> _
    Public Property [IsOverWrite]() As Boolean
        Get
            ' The mode has no field of its own: the menu item's Checked flag is its only record,
            ' so a menu click and a code assignment read the same state.
            Return OverWriteMenu.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' Returning early on an unchanged value skips ClearError and the event for a no-op
            ' assignment.
            If OverWriteMenu.Checked = Value Then
                Exit Property
            End If
            OverWriteMenu.Checked = Value
            ClearError()
            If OverWriteMenu.Checked() = True Then ' 上書きする
                Me.ReadOnly = False
                ' While IsActived is True, only the held colours are replaced and the colours on
                ' screen stay as they are. Otherwise the new colours are painted at once and also
                ' held, so both agree.
                If [IsActived] Then
                    holdForeColor = m_OverWriteForeColor
                    holdBackColor = m_OverWriteBackColor
                    holdLiteralColor = m_OverWriteLiteralColor
                Else
                    MyBase.ForeColor = m_OverWriteForeColor
                    MyBase.BackColor = m_OverWriteBackColor
                    MyBase.LiteralColor = m_OverWriteLiteralColor

                    holdForeColor = m_OverWriteForeColor
                    holdBackColor = m_OverWriteBackColor
                    holdLiteralColor = m_OverWriteLiteralColor
                End If

            Else                                                         '上書きしない
                ' Turning overwrite off makes the control read-only again with the UseOverWrite
                ' colour set, e.g. a back colour of 216,228,248 with the defaults.
                Me.ReadOnly = True
                If [IsActived] Then
                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                    holdLiteralColor = m_UseOverWriteLiteralColor
                Else
                    MyBase.ForeColor = m_UseOverWriteForeColor
                    MyBase.BackColor = m_UseOverWriteBackColor
                    MyBase.LiteralColor = m_UseOverWriteLiteralColor

                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                    holdLiteralColor = m_UseOverWriteLiteralColor
                End If
            End If
            ' Raised last, after ReadOnly and the colours are set. Handlers get no arguments and
            ' read IsOverWrite for the new state.
            RaiseEvent OverWriteCheckedChanged()
        End Set
    End Property

    ''' <summary>
    ''' 上書き OKかダメかを保持する項目
    ''' </summary>
    <Category("Jalnorex"), DefaultValue(True), Description("Trueで上書き機能を使用、Falseで上書き機能を不使用")> _
    Public Property [UseOverWrite]() As Boolean
        Get
            Return m_UseOverWrite
        End Get
        Set(ByVal Value As Boolean)
            ' Ignored while ViewOnly is on, so this property alone cannot undo view-only mode.
            If ViewOnly Then Exit Property
            ' The menu item and its separator are enabled and shown only while the feature is in
            ' use.
            OverWriteMenu.Enabled = Value
            OverWriteMenu.Visible = Value
            Hyphen.Visible = Value
            m_UseOverWrite = Value
            ClearError()
            ' With the feature on, IsOverWrite picks editable or read-only and the matching colour
            ' set. Unlike in IsOverWrite, the colours go straight through the properties without
            ' an IsActived check.
            If m_UseOverWrite = True Then
                If [IsOverWrite] Then
                    Me.ReadOnly = False

                    ForeColor = m_OverWriteForeColor
                    BackColor = m_OverWriteBackColor
                    LiteralColor = m_OverWriteLiteralColor
                Else
                    Me.ReadOnly = True
                    ForeColor = m_UseOverWriteForeColor
                    BackColor = m_UseOverWriteBackColor
                    LiteralColor = m_UseOverWriteLiteralColor
                End If
            Else
                ' With the feature off, the control is plainly editable and returns to the colours
                ' captured in the constructor.
                Me.ReadOnly = False
                ForeColor = DefaultMyForeColor
                BackColor = DefaultMyBackColor
                LiteralColor = DefaultMyLiteralColor

            End If
        End Set

    End Property

    ''' <summary>
    ''' 表示専用モードを使うかを設定するプロパティを保持する変数
    ''' </summary>
    ''' <remarks>Trueの場合
    ''' 表示専用モードを使う。UseOverWrite(上書きを使う)プロパティに関わらずFalseになる</remarks>
    <Category("Jalnorex"), DefaultValue(False), Description("Trueで表示専用モードを使用、False表示専用モードを不使用（上書き切り替え／手入力モードを不使用）")> _
    Public Property [ViewOnly]() As Boolean
        Get
            Return m_ViewOnly
        End Get
        Set(ByVal Value As Boolean)
            ClearError()
            ' UseOverWrite = False must run before m_ViewOnly is set, because the UseOverWrite
            ' setter exits at once when ViewOnly is True. That call hides the menu and stores
            ' False in m_UseOverWrite.
            If Value Then
                UseOverWrite = False
                ' ReadOnly and the view-only colours are then laid over what UseOverWrite(False)
                ' just applied.
                Me.ReadOnly = True
                ForeColor = DefaultMyForeColor
                BackColor = ViewOnlyBackColor
                LiteralColor = DefaultMyLiteralColor
                m_ViewOnly = True
            Else
                ' The flag is cleared first so the UseOverWrite call below is not ignored. Because
                ' entering ViewOnly stored False in m_UseOverWrite, leaving it afterwards yields
                ' the plain editable state with the captured default colours.
                m_ViewOnly = False
                UseOverWrite = m_UseOverWrite
            End If
        End Set
    End Property
    Private m_ViewOnly As Boolean = False

    ''' <summary>
    ''' 表示専用モードのバックカラーの色を選択
    ''' </summary>
    ''' <returns>表示専用モードのバックカラーの色</returns>
    <Category("Jalnorex"), DefaultValue(GetType(Color), "220,210,255"), Description("上書きモードのバックカラーの色を選択")> _
    Public Property [ViewOnlyBackColor]() As Color = Color.FromArgb(220, 210, 255)



    ''' <summary>
    ''' These are the base control's colours, captured in the constructor before any mode colour is
    ''' applied. UseOverWrite(False) and ViewOnly restore from them.
    ''' </summary>
    Protected DefaultMyForeColor As Color
    Protected DefaultMyBackColor As Color
    Protected DefaultMyLiteralColor As Color


#End Region


#End Region

#Region "コンストラクタ"
    Public Sub New()
        MyBase.New()

        ' The control starts read-only in the UseOverWrite colours, which matches IsOverWrite's
        ' False default while UseOverWrite defaults to True.
        Me.ReadOnly = True
        Me.ImeMode = Windows.Forms.ImeMode.NoControl

        '背景色を設定
        DefaultMyForeColor = MyBase.ForeColor
        ' The base colours must be read before they are overwritten below; otherwise the defaults
        ' would hold the mode colours instead.
        DefaultMyBackColor = MyBase.BackColor
        DefaultMyLiteralColor = MyBase.LiteralColor

        MyBase.BackColor = m_UseOverWriteBackColor
        MyBase.ForeColor = m_UseOverWriteForeColor
        MyBase.LiteralColor = m_UseOverWriteLiteralColor

        '' コンテキストメニューの追加
        EditContextMenu()
    End Sub
#End Region

#Region "プロパティの設定"
    ''' <summary>
    ''' Declared WithEvents so OverWriteMenu_Click can handle its Click. It is created by
    ''' EditContextMenu, so it stays Nothing until the constructor reaches that call.
    ''' </summary>
    Private WithEvents OverWriteMenu As MenuItem
#End Region
#Region "サブルーチン"

    '' コンテキストメニューのクリックイベント
    Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click
        ' A MenuItem does not tick itself when clicked, so the handler flips the state through
        ' IsOverWrite, which also updates ReadOnly, the colours and the event.
        If OverWriteMenu.Checked = True Then
            IsOverWrite = False
        Else
            IsOverWrite = True
        End If

    End Sub

#End Region

#Region "ファンクション"

    '' コンテキストメニューの追加
    Private Sub EditContextMenu()
        OverWriteMenu = New MenuItem("上書きする(&W)")
        Hyphen = New MenuItem("-")
        ' Inserted at indexes 0 and 1 of the inherited context menu, ahead of its existing items.
        ' A MenuItem whose text is "-" is drawn as a separator.
        ContextMenu.MenuItems.Add(0, OverWriteMenu)
        ContextMenu.MenuItems.Add(1, Hyphen)
    End Sub

#End Region
#Region "デサイナー設定"
    ''' <summary>
    ''' Separator below OverWriteMenu; UseOverWrite shows and hides it together with the menu item.
    ''' </summary>
    Private Hyphen As MenuItem


    Friend Class ResultMaskedEditDesigner
        Inherits JalnorexMaskedEdit.Design
        ''' <summary>
        ''' Replaces one entry of the designer's property table with a copy that carries a new
        ''' DefaultValueAttribute, whose value string is converted through the given property type.
        ''' </summary>
        Private Sub SetDefaultValue(Of componentType, propertyType)(ByVal properties As IDictionary, ByVal propertyName As String, ByVal value As String)
            properties(propertyName) = TypeDescriptor.CreateProperty( _
                GetType(componentType), _
                DirectCast(properties(propertyName), PropertyDescriptor), _
                New DefaultValueAttribute(GetType(propertyType), value))
        End Sub
        ''' <summary>
        ''' Runs the base filter first, then sets ImeMode's default to NoControl. The designer then
        ''' treats the value set in the constructor as the default and does not write it into
        ''' generated code.
        ''' </summary>
        Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
            MyBase.PreFilterProperties(properties)
            SetDefaultValue(Of JalnorexResultMaskedEdit, ImeMode)(properties, "ImeMode", "NoControl")
        End Sub
    End Class
#End Region

End Class
