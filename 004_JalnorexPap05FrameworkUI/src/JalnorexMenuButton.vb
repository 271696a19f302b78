' Button that carries menu settings: a function ID, a menu number, a form class name and three
' enable flags. The class only stores these values and nothing here reads them; the constructor
' turns off ExecuteEnterClick inherited from JalnorexButton.
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("11.0.0")> _
Public Class JalnorexMenuButton
    Inherits JalnorexButton


    Public Sub New()

        MyBase.New()

        ' Set after MyBase.New, so this value replaces any value the base constructor assigned.
        Me.ExecuteEnterClick = False

    End Sub
    ''' <summary>
    ''' The string fields start as "" to match DefaultValue(""), so an untouched property is not
    ''' serialised.
    ''' </summary>
    Private m_FunctionID As String = ""
    <Description("機能ID存在する場合は、機能IDを設定する。"), Category("Jalnorex"), DefaultValue("")> _
    Public Property FunctionID() As String
        Get
            Return Me.m_FunctionID
        End Get
        Set(ByVal value As String)
            Me.m_FunctionID = value
        End Set
    End Property

    Private m_MenuNumber As String = ""
    <DefaultValue(""), Description("処理番号入力時に使用される番号を設定する。（2桁フォーマット）"), Category("Jalnorex")> _
    Public Property MenuNumber() As String
        Get
            Return Me.m_MenuNumber
        End Get
        Set(ByVal value As String)
            Me.m_MenuNumber = value
        End Set
    End Property

    Private m_FormID As String = ""
    <Category("Jalnorex"), DefaultValue(""), Description("ボタンから呼び出すフォームのクラス名を設定する。")> _
    Public Property FormID() As String
        Get
            Return Me.m_FormID
        End Get
        Set(ByVal value As String)
            Me.m_FormID = value
        End Set
    End Property

    ''' <summary>
    ''' The three flags start True and their DefaultValue(True) matches, so the designer serialises
    ''' only a False setting.
    ''' </summary>
    Private m_IsRemoteEnabled As Boolean = True
    <DefaultValue(True), Description("リモート接続時、True:活性化、False:非活性化。"), Category("Jalnorex")> _
    Public Property IsRemoteEnabled() As Boolean
        Get
            Return m_IsRemoteEnabled
        End Get
        Set(ByVal value As Boolean)
            m_IsRemoteEnabled = value
        End Set
    End Property

    Private m_UseKomonsakiUser As Boolean = True
    <Category("Jalnorex"), DefaultValue(True), Description("顧問先ユーザの場合、True:活性化、False:非活性化。")> _
    Public Property UseKomonsakiUser() As Boolean
        Get
            Return m_UseKomonsakiUser
        End Get
        Set(ByVal value As Boolean)
            m_UseKomonsakiUser = value
        End Set
    End Property

    Private m_IsCloudEnabled As Boolean = True
    <Category("Jalnorex"), DefaultValue(True), Description("クラウド接続時、True:活性化、False:非活性化。")> _
    Public Property IsCloudEnabled() As Boolean
        Get
            Return m_IsCloudEnabled
        End Get
        Set(ByVal value As Boolean)
            m_IsCloudEnabled = value
        End Set
    End Property

End Class
