' Adds the same switchable overwrite mode to the multi-line text box, but works through members of
' the base class. The checked state lives in IsOverWriteMenuChecked, the menu item comes from
' AddOverWriteContextMenu, and a base event reports clicks back to IsOverWrite. Each mode has a
' fore and back colour, and ViewOnly outranks UseOverWrite, which in turn outranks IsOverWrite.
' Every state change ends with Invalidate so the box repaints.
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports GrapeCity.Win.Input.Design

Public Class JalnorexResultMultiLineTextBox
    Inherits JalnorexMultiLineTextBox

#Region "変数宣言"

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
    ''' Overridden only to declare a default of 216,228,248, the UseOverWrite back colour that the
    ''' constructor assigns, so the designer does not persist it as a change.
    ''' </summary>
    <DefaultValue(GetType(Color), "216,228,248")> _
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property


    <Description("上書き機能使用時のフォアカラーの色を選択"), DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteForeColor = value
        End Set
    End Property
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText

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
    ''' Base colours captured by the constructor before the mode colours replace them. They are used
    ''' when the feature is off or the box is view-only.
    ''' </summary>
    Protected DefaultMyForeColor As Color
    Protected DefaultMyBackColor As Color

#End Region

#Region "events"

    ''' <summary>
    ''' メニューチェックの状態変化イベントハンドラ
    ''' </summary>
    ''' <remarks>メニューのチェック状態が変化したときに呼び出すイベントハンドラ</remarks>
    Public Event OverWriteCheckedChanged()


#End Region

#Region "プロパティ"

    <Description("Trueで上書き可能、Falseで上書き不可能"), DefaultValue(False), Category("Jalnorex")> _
    Public Property [IsOverWrite]() As Boolean
        Get
            ' The state is held by the base class flag, not by a field here.
            Return IsOverWriteMenuChecked
        End Get
        Set(ByVal Value As Boolean)
            ' This equality check also ends the round trip when the base menu event reports a
            ' value that has already been applied.
            If IsOverWriteMenuChecked = Value Then
                Exit Property
            End If
            IsOverWriteMenuChecked = Value
            ClearError()
            If IsOverWriteMenuChecked = True Then ' 上書きする
                Me.ReadOnly = False
                ' When IsActived is True, only the held colours change; otherwise they are painted
                ' and held together.
                If [IsActived] Then
                    holdForeColor = OverWriteForeColor
                    holdBackColor = OverWriteBackColor
                Else
                    MyBase.ForeColor = OverWriteForeColor
                    MyBase.BackColor = OverWriteBackColor
                    holdForeColor = OverWriteForeColor
                    holdBackColor = OverWriteBackColor
                End If
            Else
                Me.ReadOnly = True   '' 上書しない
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
            ' Passes the new state to the base class once ReadOnly and the colours are set, then
            ' raises the event and repaints.
            OnOverWriteMenuClick(IsOverWriteMenuChecked)
            RaiseEvent OverWriteCheckedChanged()
            Invalidate()
        End Set
    End Property

    <Description("Trueで上書き機能を使用、Falseで上書き機能を不使用"), DefaultValue(True), Category("Jalnorex")> _
    Public Property UseOverWrite() As Boolean
        Get
            Return m_UseOverWrite
        End Get
        Set(ByVal Value As Boolean)
            ' Ignored while ViewOnly is on; ViewOnly clears its flag before calling back here.
            If ViewOnly Then Exit Property
            ' Enables the base menu item only while the feature is in use.
            OverWriteMenuEnabled = Value
            m_UseOverWrite = Value
            ClearError()
            If m_UseOverWrite = True Then
                If IsOverWrite Then
                    Me.ReadOnly = False
                    ForeColor = m_OverWriteForeColor
                    BackColor = m_OverWriteBackColor
                Else
                    Me.ReadOnly = True
                    ForeColor = m_UseOverWriteForeColor
                    BackColor = m_UseOverWriteBackColor
                End If
            Else
                ' With the feature off, the box is editable with the colours captured at
                ' construction.
                Me.ReadOnly = False
                ForeColor = DefaultMyForeColor
                BackColor = DefaultMyBackColor
            End If
            Invalidate()
        End Set
    End Property
    Private m_UseOverWrite As Boolean = True


    <Description("Trueで表示専用モードを使用、False表示専用モードを不使用（上書き切り替え／手入力モードを不使用）"), DefaultValue(False), Category("Jalnorex")> _
    Public Property [ViewOnly]() As Boolean
        Get
            Return m_ViewOnly
        End Get
        Set(ByVal Value As Boolean)
            ClearError()
            If Value Then
                ' This must run while m_ViewOnly is still False, or the UseOverWrite setter would
                ' return without doing anything. It leaves m_UseOverWrite False.
                UseOverWrite = False
                Me.ReadOnly = True
                ForeColor = DefaultMyForeColor
                BackColor = ViewOnlyBackColor
                m_ViewOnly = True
            Else
                ' Reapplies whatever m_UseOverWrite holds, which is False once ViewOnly has been
                ' turned on.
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

#Region "subroutines"
    Public Sub New()
        MyBase.New()

        ' The box starts read-only in the UseOverWrite colours, consistent with IsOverWrite
        ' defaulting to False.
        Me.ReadOnly = True

        '背景色を設定
        DefaultMyForeColor = MyBase.ForeColor
        ' The base colours are read before being replaced, so the defaults keep the control's own
        ' colours.
        DefaultMyBackColor = MyBase.BackColor
        MyBase.BackColor = Me.UseOverWriteBackColor
        MyBase.ForeColor = Me.UseOverWriteForeColor

        '' コンテキストメニューの追加
        EditContextMenu()
    End Sub

    ''' <summary>
    ''' Receives the base class's checked-changed notification and routes it through IsOverWrite, so
    ''' ReadOnly, the colours and the event follow the menu.
    ''' </summary>
    Private Sub OverWriteMenuClick(ByVal chked As Boolean) Handles MyBase.OnOverWriteCheckedChanged
        If chked Then
            IsOverWrite = True
        Else
            IsOverWrite = False
        End If
    End Sub

#End Region

#Region "Functions"
    '' コンテキストメニューの追加
    Private Sub EditContextMenu()
        ' The base class builds the overwrite menu item.
        AddOverWriteContextMenu()
    End Sub
#End Region
End Class
