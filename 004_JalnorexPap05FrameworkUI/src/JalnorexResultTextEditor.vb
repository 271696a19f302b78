' Text editor for result entry that starts read-only and can be switched into an editable
' overwrite mode by an added context menu item. The checked state of that menu item is the only
' store of the overwrite mode: IsOverWrite reads it, and the menu click and the setter both change
' ReadOnly and the colours and raise OverWriteCheckedChanged. UseOverWrite hides the feature and
' makes the text plainly editable again. ViewOnly locks the control read-only on top of both and
' remembers the UseOverWrite choice for when it is turned off. A nested designer gives ImeMode a
' default that matches the constructor.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' 上書き機能付き 結果入力コントロール
''' </summary>
<Designer(GetType(JalnorexResultTextEditor.ResultTextEditorDesigner))> _
Public Class JalnorexResultTextEditor
    Inherits JalnorexTextEditor

#Region "上書き関連のパブリック"
    ''' <summary>
    ''' Raised only by the IsOverWrite setter, after ReadOnly and the colours already reflect the
    ''' new state; setting the current value raises nothing.
    ''' </summary>
    Public Event OverWriteCheckedChanged()

    ''' <summary>
    ''' Colours for overwrite on. Changing them does not repaint; they take effect the next time the
    ''' mode is applied.
    ''' </summary>
    Private m_OverWriteForeColor As Color = SystemColors.WindowText
    <Category("Jalnorex"), _
     Description("上書きモードのフォアカラーの色を選択"), _
     DefaultValue(GetType(Color), "WindowText")> _
    Public Property OverWriteForeColor() As Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(ByVal Value As Color)
            m_OverWriteForeColor = Value
        End Set
    End Property

    Private m_OverWriteBackColor As Color = Color.FromArgb(216, 228, 187)
    <Category("Jalnorex"), _
     Description("上書きモードのバックカラーの色を選択"), _
     DefaultValue(GetType(Color), "216,228,187")> _
    Public Overloads Property OverWriteBackColor() As Color
        Get
            Return m_OverWriteBackColor
        End Get
        Set(ByVal Value As Color)
            m_OverWriteBackColor = Value
        End Set
    End Property

    Private m_UseOverWrite As Boolean = True
    <Category("Jalnorex"), _
     Description("Trueで上書き機能を使用、Falseで上書き機能を不使用"), _
     DefaultValue(True)> _
    Public Property UseOverWrite() As Boolean
        Get
            Return m_UseOverWrite
        End Get
        Set(ByVal Value As Boolean)
            ' While view-only the value is ignored, m_UseOverWrite included; ViewOnly stores the
            ' value it wants restored itself.
            If ViewOnly Then Return
            ' The menu item and the separator after it are hidden and disabled together, so the
            ' context menu keeps no stray separator.
            OverWriteMenu.Enabled = Value
            OverWriteMenu.Visible = Value
            Hyphen.Visible = Value
            m_UseOverWrite = Value
            ' The error state is cleared before the mode colours are applied, so the mode colours
            ' are the last ones set.
            ClearError()
            ' Example: UseOverWrite True with IsOverWrite False gives read-only text on
            ' 216,228,248. With IsOverWrite True the text is editable on 216,228,187. UseOverWrite
            ' False gives editable text in the colours the constructor captured.
            If m_UseOverWrite Then
                If IsOverWrite Then
                    Me.ReadOnly = False
                    Me.ForeColor = m_OverWriteForeColor
                    Me.BackColor = m_OverWriteBackColor
                Else
                    Me.ReadOnly = True
                    Me.ForeColor = m_UseOverWriteForeColor
                    Me.BackColor = m_UseOverWriteBackColor
                End If
            Else
                Me.ReadOnly = False
                Me.ForeColor = DefaultMyForeColor
                Me.BackColor = DefaultMyBackColor
            End If
        End Set
    End Property

    ''' <summary>
    ''' Colours for the feature on but overwrite off, which is the read-only state. The constructor
    ''' applies these, so they are the starting look.
    ''' </summary>
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText
    <Category("Jalnorex"), _
     Description("上書き機能使用時のフォアカラーの色を選択"), _
     DefaultValue(GetType(Color), "WindowText")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal Value As Color)
            m_UseOverWriteForeColor = Value
        End Set
    End Property

    Private m_UseOverWriteBackColor As Color = Color.FromArgb(216, 228, 248)
    <Category("Jalnorex"), _
     Description("上書き機能使用時のバックカラーの色を選択"), _
     DefaultValue(GetType(Color), "216,228,248")> _
    Public Property UseOverWriteBackColor() As Color
        Get
            Return m_UseOverWriteBackColor
        End Get
        Set(ByVal Value As Color)
            m_UseOverWriteBackColor = Value
        End Set
    End Property

    <Category("Jalnorex"), Description("Trueで上書き可能、Falseで上書き不可能"), DefaultValue(False)> _
    Public Property IsOverWrite() As Boolean
        Get
            ' There is no separate field: the menu item's Checked flag is the overwrite state, so
            ' the menu tick and the property cannot disagree.
            Return OverWriteMenu.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' An unchanged value returns early, so no colour work is done and no event is raised.
            If OverWriteMenu.Checked = Value Then Return
            OverWriteMenu.Checked = Value
            ClearError()
            If OverWriteMenu.Checked Then
                Me.ReadOnly = False
                ' While IsActived, the visible colours are left alone and the overwrite colours go
                ' only into holdForeColor and holdBackColor. Otherwise they are applied at once
                ' and also held, so both held fields end up with the mode colours either way.
                If IsActived Then
                    holdForeColor = OverWriteForeColor
                    holdBackColor = OverWriteBackColor
                Else
                    MyBase.ForeColor = OverWriteForeColor
                    MyBase.BackColor = OverWriteBackColor
                    holdForeColor = OverWriteForeColor
                    holdBackColor = OverWriteBackColor
                End If
            Else
                ' Leaving overwrite makes the text read-only again with the feature-on colours,
                ' using the same split between active and inactive.
                Me.ReadOnly = True
                If IsActived Then
                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                Else
                    MyBase.ForeColor = Me.m_UseOverWriteForeColor
                    MyBase.BackColor = Me.m_UseOverWriteBackColor
                    holdForeColor = m_UseOverWriteForeColor
                    holdBackColor = m_UseOverWriteBackColor
                End If
            End If

            RaiseEvent OverWriteCheckedChanged()
        End Set
    End Property
#End Region

#Region "追加ビュープロパティ"

    <Category("Jalnorex"), _
    Description("Trueで表示専用モードを使用、False表示専用モードを不使用（上書き切り替え／手入力モードを不使用）"), _
    DefaultValue(False)> _
    Public Property ViewOnly() As Boolean
        Get
            Return m_ViewOnly
        End Get
        Set(ByVal Value As Boolean)
            ClearError()

            ' Order matters. UseOverWrite = False runs while m_ViewOnly is still False, because
            ' that setter returns early once view-only. It hides the menu, and then m_UseOverWrite
            ' is put back so the choice survives.
            If Value Then
                Dim keepUseOverWrite As Boolean = m_UseOverWrite
                UseOverWrite = False
                m_UseOverWrite = keepUseOverWrite
                Me.ReadOnly = True
                ' View-only uses the fore colour captured by the constructor together with
                ' ViewOnlyBackColor, replacing the colours UseOverWrite has just set.
                Me.ForeColor = DefaultMyForeColor
                Me.BackColor = Me.ViewOnlyBackColor
                m_ViewOnly = True
            Else
                ' m_ViewOnly is cleared first for the same reason. This lets the UseOverWrite
                ' setter run and reapply the menu, ReadOnly and the colours from the remembered
                ' value.
                m_ViewOnly = False
                UseOverWrite = m_UseOverWrite
            End If
        End Set
    End Property

    Private m_ViewOnly As Boolean = False

#End Region

    ''' <summary>
    ''' Back colour used only by the ViewOnly setter.
    ''' </summary>
    <Category("Jalnorex"), _
     Description("上書きモードのバックカラーの色を選択"), _
     DefaultValue(GetType(Color), "220,210,255")> _
    Public Property ViewOnlyBackColor() As Color = Color.FromArgb(220, 210, 255)


#Region "変更後コメント化したプロパティ"
    ''' <summary>
    ''' The DefaultValue matches UseOverWriteBackColor, which the constructor assigns, so the
    ''' designer treats that starting colour as the default and does not serialize it.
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

#End Region

#Region "追加変数"
    ''' <summary>
    ''' Colours the base control has before this constructor replaces them. They are used when
    ''' overwrite is switched off, and the fore colour is also used in view-only.
    ''' </summary>
    Protected DefaultMyForeColor As Color
    Protected DefaultMyBackColor As Color

#End Region

#Region "コンストラクタ"
    Public Sub New()
        ' Starts in the overwrite-off state, read-only, which matches IsOverWrite's default of
        ' False.
        MyBase.ReadOnly = True
        MyBase.ImeMode = ImeMode.NoControl
        ' Field initializers have already run at this point, so the UseOverWrite colours are set.
        ' The base colours are captured before they are replaced.
        DefaultMyForeColor = MyBase.ForeColor
        DefaultMyBackColor = MyBase.BackColor
        BackColor = UseOverWriteBackColor
        ForeColor = UseOverWriteForeColor
        ' Needs MyBase.ContextMenu to exist already. The two items are inserted at the top, ahead
        ' of the base menu's entries.
        EditContextMenu()
    End Sub
#End Region

#Region "追加メニュー関数"
    Private WithEvents OverWriteMenu As MenuItem
    Private Hyphen As MenuItem

    ''' <summary>
    ''' Routes the toggle through IsOverWrite so ReadOnly, the colours and the event follow it; a
    ''' MenuItem does not tick itself.
    ''' </summary>
    Private Sub OverWriteMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click
        If OverWriteMenu.Checked Then
            IsOverWrite = False
        Else
            IsOverWrite = True
        End If
    End Sub

    Private Sub EditContextMenu()
        OverWriteMenu = New MenuItem("上書きする(&W)")
        Hyphen = New MenuItem("-")

        MyBase.ContextMenu.MenuItems.Add(0, OverWriteMenu)
        MyBase.ContextMenu.MenuItems.Add(1, Hyphen)
    End Sub
#End Region

#Region "デザイナーの設定"
    Friend Class ResultTextEditorDesigner
        Inherits JalnorexTextEditor.Design

#Region "デフォルト値の設定"
        ''' <summary>
        ''' Replaces the named property's descriptor with a copy that carries a new
        ''' DefaultValueAttribute built from the given type and string. The designer then sees that
        ''' default while the real property is unchanged.
        ''' </summary>
        Private Sub SetDefaultValue(Of componentType, propertyType)(ByVal properties As IDictionary, _
                                                                     ByVal propertyName As String, _
                                                                     ByVal value As String)
            properties(propertyName) = TypeDescriptor.CreateProperty( _
                                                                     GetType(componentType), _
                                                                     CType(properties(propertyName), PropertyDescriptor), _
                                                                     New Attribute() {New DefaultValueAttribute(GetType(propertyType), value)})
        End Sub

        Protected Overloads Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
            MyBase.PreFilterProperties(properties)
            ' NoControl matches what the constructor sets, so the designer does not write ImeMode
            ' out.
            Me.SetDefaultValue(Of JalnorexResultTextEditor, ImeMode)(properties, "ImeMode", "NoControl")
        End Sub
#End Region

    End Class

#End Region

End Class
