' Gives the numeric editor the same overwrite switch as the masked edit: a checkable item plus a
' separator at the top of the inherited context menu, with a read-only or editable state and a
' fore/back colour pair for each mode. The menu item's Checked flag holds the mode. UseOverWrite
' decides whether the toggle is offered, and ViewOnly overrides both. Base colours are captured in
' the constructor before the mode colours replace them, so turning the feature off can restore
' them.
Imports Infragistics.Win
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class JalnorexResultNumericEditor
    Inherits JalnorexNumericEditor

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
    <Description("上書きモードのフォアカラーの色を選択"), DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex")> _
    Public Property OverWriteForeColor() As Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' Stored only; the colour is applied the next time IsOverWrite or UseOverWrite switches into
    ''' overwrite mode.
    ''' </summary>
    Private m_OverWriteForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' 上書き「使わない」時の色（表示専用）を保持する変数
    ''' </summary>
    <Description("上書きモードのバックカラーの色を選択"), DefaultValue(GetType(Color), "216,228,187"), Category("Jalnorex")> _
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
    ''' 上書き 使うカラーを保持する変数
    ''' </summary>
    <Description("上書き機能使用時のフォアカラーの色を選択"), DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' These are the colours of the read-only state while the feature is on. The constructor paints
    ''' them first, so a new editor shows 216,228,248 as its back colour.
    ''' </summary>
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' 上書き 使わないカラーを保持する変数
    ''' </summary>
    <Description("上書き機能使用時のバックカラーの色を選択"), DefaultValue(GetType(Color), "216,228,248"), Category("Jalnorex")> _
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
    ''' Captured base colours, used when the feature is off or the editor is view-only.
    ''' </summary>
    Protected DefaultMyForeColor As Color
    Protected DefaultMyBackColor As Color

#End Region


#Region "プロパティ"


    ''' <summary>
    ''' 上書き OKかダメかを保持する項目
    ''' </summary>
    <Description("Trueで上書き可能、Falseで上書き不可能"), DefaultValue(False), Category("Jalnorex")> _
    Public Property [IsOverWrite]() As Boolean
        Get
            ' The menu item's Checked flag is the only record of the mode.
            Return OverWriteMenu.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' A no-op assignment returns before ClearError and the event.
            If OverWriteMenu.Checked = Value Then
                Exit Property
            End If
            OverWriteMenu.Checked = Value
            ClearError()
            If OverWriteMenu.Checked() = True Then ' 上書きする
                Me.ReadOnly = False
                ' While IsActived is True, the visible colours stay and only the held ones change;
                ' otherwise both are set.
                If [IsActived] Then
                    holdForeColor = OverWriteForeColor
                    holdBackColor = OverWriteBackColor
                Else
                    MyBase.ForeColor = OverWriteForeColor
                    MyBase.BackColor = OverWriteBackColor

                    holdForeColor = OverWriteForeColor
                    holdBackColor = OverWriteBackColor
                End If

            Else                                                         '上書きしない
                Me.ReadOnly = True
                If [IsActived] Then
                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                Else
                    MyBase.ForeColor = m_UseOverWriteForeColor
                    MyBase.BackColor = m_UseOverWriteBackColor

                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                End If
            End If
            ' Raised only after an actual change, once ReadOnly and the colours are in place.
            RaiseEvent OverWriteCheckedChanged()
        End Set
    End Property

    ''' <summary>
    ''' 上書き OKかダメかを保持する項目
    ''' </summary>
    <Description("Trueで上書き機能を使用、Falseで上書き機能を不使用"), DefaultValue(True), Category("Jalnorex")> _
    Public Property [UseOverWrite]() As Boolean
        Get
            Return m_UseOverWrite
        End Get
        Set(ByVal Value As Boolean)
            ' Has no effect while ViewOnly is on.
            If ViewOnly Then Exit Property
            ' The menu item and the separator follow the feature flag.
            OverWriteMenu.Enabled = Value
            OverWriteMenu.Visible = Value
            Hyphen.Visible = Value
            m_UseOverWrite = Value
            ClearError()
            If m_UseOverWrite = True Then
                ' Colours are applied directly here, without the IsActived check that IsOverWrite
                ' makes.
                If [IsOverWrite] Then
                    Me.ReadOnly = False
                    ForeColor = m_OverWriteForeColor
                    BackColor = m_OverWriteBackColor
                Else
                    Me.ReadOnly = True
                    ForeColor = m_UseOverWriteForeColor
                    BackColor = m_UseOverWriteBackColor
                End If
            Else
                ' With the feature off, the editor is editable and uses the base colours.
                Me.ReadOnly = False
                ForeColor = DefaultMyForeColor
                BackColor = DefaultMyBackColor
            End If

        End Set

    End Property
    Private m_UseOverWrite As Boolean = True

    ''' <summary>
    ''' 表示専用モードを使うかを設定するプロパティを保持する変数
    ''' </summary>
    ''' <remarks>Trueの場合
    ''' 表示専用モードを使う。UseOverWrite(上書きを使う)プロパティに関わらずFalseになる</remarks>
    <Category("Jalnorex"), _
    Description("Trueで表示専用モードを使用、False表示専用モードを不使用（上書き切り替え／手入力モードを不使用）"), _
    DefaultValue(False)> _
    Public Property [ViewOnly]() As Boolean
        Get
            Return m_ViewOnly
        End Get
        Set(ByVal Value As Boolean)
            ClearError()
            If Value Then
                ' Runs before m_ViewOnly is set, because UseOverWrite returns at once when
                ' ViewOnly is True. This call stores False in m_UseOverWrite.
                UseOverWrite = False
                Me.ReadOnly = True
                ForeColor = DefaultMyForeColor
                BackColor = ViewOnlyBackColor
                m_ViewOnly = True
            Else
                ' Cleared before the call so UseOverWrite is not skipped. The call reapplies
                ' m_UseOverWrite, which is False if ViewOnly had been on.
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
    <Description("上書きモードのバックカラーの色を選択"), DefaultValue(GetType(Color), "220,210,255"), Category("Jalnorex")> _
    Public Property [ViewOnlyBackColor]() As Color = Color.FromArgb(220, 210, 255)

#End Region


#End Region

#Region "コンストラクタ"
    Public Sub New()
        MyBase.New()

        ' Read-only with the UseOverWrite colours, matching IsOverWrite's False default.
        Me.ReadOnly = True   '' 上書しない

        ' The base colours are read before they are overwritten two lines below.
        DefaultMyForeColor = MyBase.ForeColor
        DefaultMyBackColor = MyBase.BackColor

        MyBase.BackColor = UseOverWriteBackColor
        MyBase.ForeColor = UseOverWriteForeColor

        '' コンテキストメニューの追加
        EditContextMenu()
    End Sub
#End Region

#Region "プロパティの設定"
    ''' <summary>
    ''' Created in EditContextMenu; WithEvents lets OverWriteMenu_Click handle its Click.
    ''' </summary>
    Private WithEvents OverWriteMenu As MenuItem

#End Region
#Region "サブルーチン"

    '' コンテキストメニューのクリックイベント
    Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click
        ' Menu items do not check themselves, so the click flips the state through IsOverWrite.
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
        ' Inserted ahead of the inherited items; the "-" text makes the second item a separator.
        ContextMenu.MenuItems.Add(0, OverWriteMenu)
        ContextMenu.MenuItems.Add(1, Hyphen)
    End Sub

#End Region

#Region "デサイナー設定"
    ''' <summary>
    ''' Hidden and shown by UseOverWrite along with OverWriteMenu.
    ''' </summary>
    Private Hyphen As MenuItem

#End Region

End Class
