' User control with two buttons that open the eTax and eLTax data creation forms through the host
' MenuBase. On load it decides whether the whole group box or each button stays enabled, based on
' the login user context, cloud access rules and a registry setting. On a MenuBase parent the
' check is attached to the parent form's Load; on any other parent it runs at once. Init records
' the designer sizes after InitializeComponent, and the Resize handler scales both buttons from
' those sizes when resizeFlg is True.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("14.0.0")> _
Public Class JalnorexDssMenu

    Dim myDefaultControlSize As System.Drawing.Size ' デフォルトコントロールサイズ（W,H)
    Dim myDefaultEtaxButtonSize As System.Drawing.Size ' デフォルトeTaxボタンサイズ（W,H)
    Dim myDefaultELtaxButtonSize As System.Drawing.Size ' デフォルトeLtaxボタンサイズ（W,H)
    Private resizeFlg As Boolean = False '変動リサイズフラグ
    Private enableFlg As Boolean = False

#Region " 初期化 "
    ''' <summary>
    ''' Must run after InitializeComponent, as the constructor does, so the stored sizes are the
    ''' designed ones that the Resize handler scales from.
    ''' </summary>
    Private Sub Init()
        '// 初期化処理
        myDefaultControlSize = MyBase.Size
        myDefaultEtaxButtonSize = Me.btnEtax.Size
        myDefaultELtaxButtonSize = Me.btnELtax.Size
    End Sub
#End Region

#Region " 親フォームベースの取得 "
    ''' <summary>
    ''' CType needs the parent form to be a FormBase; any other form type raises
    ''' InvalidCastException instead of returning Nothing.
    ''' </summary>
    Private ReadOnly Property ParentFormBase() As FormBase
        Get
            If Not Me.ParentForm Is Nothing Then
                Return CType(Me.ParentForm, FormBase)
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region

#Region " ログインユーザーコンテキスト取得 "
    ''' <summary>
    ''' Returns Nothing when the control has no parent form, which makes ParentForm_Load disable the
    ''' group box.
    ''' </summary>
    Private ReadOnly Property UserContext() As UserContextData
        Get
            If Not Me.ParentFormBase Is Nothing Then
                Return Me.ParentFormBase.UserContext
            End If
            Return Nothing
        End Get
    End Property
#End Region

#Region " Eタックス有効 "
    ''' <summary>
    ''' True by default; setting it False only disables the button during ParentForm_Load and never
    ''' re-enables one.
    ''' </summary>
    Private m_EnabledEtax As Boolean = True
    <System.ComponentModel.Description("国税ボタンが有効かどうかを示します。") _
    , System.ComponentModel.Category("Jalnorex") _
    , System.ComponentModel.DefaultValueAttribute("")> _
    Public Property EnabledEtax() As Boolean
        Get
            Return m_EnabledEtax
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledEtax = Value
        End Set
    End Property
#End Region

#Region " Eエルタックス有効値 "
    Private m_EnabledELtax As Boolean = True
    <System.ComponentModel.DefaultValueAttribute(""), _
      System.ComponentModel.Description("地方税ボタンが有効かどうかを示します。"), _
      System.ComponentModel.Category("Jalnorex")> _
      Public Property EnabledELtax() As Boolean
        Get
            Return m_EnabledELtax
        End Get
        Set(ByVal Value As Boolean)
            m_EnabledELtax = Value
        End Set
    End Property
#End Region

#Region " コンストラクタ "
    Public Sub New()
        InitializeComponent()
        Init()
    End Sub
#End Region


    '-------#Region " Load([メニューボタン]のロード)"
    Private Sub JalnorexDssMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' At design time, or with no parent, all permission checks are skipped and both buttons
        ' stay as designed.
        If Me.DesignMode = True Then Exit Sub

        If Me.Parent Is Nothing Then
            '単独で動かしている場合は権限確認無し
            Exit Sub
        End If

        ' For a MenuBase parent the check is deferred by attaching to the parent form's Load; for
        ' other parents it runs now with Nothing arguments, which the handler does not use.
        If TypeOf Me.Parent Is MenuBase Then
            AddHandler Me.ParentForm.Load, AddressOf ParentForm_Load
        Else
            '他の画面上の場合には、親FORMロード時の処理は行わない
            Call ParentForm_Load(Nothing, Nothing)
        End If
    End Sub

    Private Sub ParentForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not Me.UserContext Is Nothing Then

            ' In cloud mode the group box stays usable only for GroupKbn "0" with a user that
            ' IsKomonsakiUser rejects, or for GroupKbn "1". For example, GroupKbn "2" disables it
            ' and skips the button checks.
            If AccessController.Instance.isCloud Then
                If Not (AccessController.Instance.isCloud AndAlso _
                        Not AccessController.Instance.IsKomonsakiUser(UserContext, UserContext.User.UserID) AndAlso _
                        UserContext.User.GroupKbn = "0") Then
                    If Not AccessController.Instance.isCloud OrElse Not "1".Equals(UserContext.User.GroupKbn) Then
                        Me.JalnorexGroupBox1.Enabled = False
                        Exit Sub
                    End If
                End If
            End If


            '-------------------------------------------------------------------------
            '
            ' ログインユーザーに対する[電子申告業務]権限を制御する
            '
            '-------------------------------------------------------------------------
            '/*  Eタックス、Eエルタックス有効ボタンの使用を制御している場合は、最優先で実行  */
            '/*  タブレット用データ作成が使用できない場合   */
            '/*  (またはサブシステム状態がモバイル時の場合 */
            If Not UseDssForMobile() Then
                Me.btnEtax.Enabled = False
                Me.btnELtax.Enabled = False
                Exit Sub
            End If

            'Eタックス権限
            If Me.btnEtax.Enabled Then
                If Not Me.EnabledEtax Then
                    Me.btnEtax.Enabled = False
                End If
            End If

            'Eエルタックス権限
            If Me.btnELtax.Enabled Then
                If Not Me.EnabledELtax Then
                    Me.btnELtax.Enabled = False
                End If
            End If
        Else
            Me.JalnorexGroupBox1.Enabled = False
        End If
    End Sub
    '-------#End Region

    Private Sub btnEtax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEtax.Click
        '// 次のフォームを開く                                                  
        CType(Me.ParentForm, MenuBase).NextFormOpen("frmDssMakeEtaxData", Nothing)
    End Sub

    Private Sub btnELtax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnELtax.Click
        '// 次のフォームを開く                                                  
        CType(Me.ParentForm, MenuBase).NextFormOpen("frmDssMakeELtaxData", Nothing)
    End Sub

#Region " コントロールリサイズ制御 "

#Region " コントロールがリサイズされた場合のコントロールの拡大縮小計算 "
    Private Sub JalnorexDssMenu_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim s As System.Drawing.Size
        ' Scaling runs only when resizeFlg is True and both stored default dimensions are
        ' positive, which keeps the ratios finite.
        If Me.resizeFlg AndAlso Me.myDefaultControlSize.Width > 0 AndAlso Me.myDefaultControlSize.Height > 0 Then

            ' Integer / in VB yields a Double, so R and T keep fractions. For example, a default
            ' of 400x100 resized to 600x150 gives R = T = 1.5, and a 150x40 button becomes 225x60.
            Dim R As Double = CDbl(MyBase.Width / Me.myDefaultControlSize.Width)
            Dim T As Double = CDbl(MyBase.Height / Me.myDefaultControlSize.Height)

            With s
                'タイトルバーを呼ぶ場合ボタンオブジェクトがリサイズされない。
                'デフォルトサイズ/リサイズ後サイズで実行後実際のボタンにセット
                .Width = CInt(myDefaultEtaxButtonSize.Width * R)
                .Height = CInt(myDefaultEtaxButtonSize.Height * T)
                Me.btnEtax.Size = s
                .Width = CInt(myDefaultELtaxButtonSize.Width * R)
                .Height = CInt(myDefaultELtaxButtonSize.Height * T)
                Me.btnELtax.Size = s
            End With
            ' Keeps the eLTax button 8 pixels to the right of the scaled eTax button, at its
            ' current Y position.
            Dim location As System.Drawing.Point = Me.btnELtax.Location
            location.X = Me.btnEtax.Location.X + Me.btnEtax.Size.Width + 8
            Me.btnELtax.Location = location

            Me.Refresh()
        End If

    End Sub
#End Region

#End Region

    '/************************************************************************************************************/
    '/*  PROCEDURE     : Private Function UseDssForMobile() As Boolean                                           */
    '/*  Process       : ドキュメント作成データ取得可能かどうか返す                                        */
    '/************************************************************************************************************/
    '/*  date          : 2010.02.02                                                                              */
    '/************************************************************************************************************/
    Private Function UseDssForMobile() As Boolean
        UseDssForMobile = True
        ' Returns False only when LocalType is 3 and IsGetDss is "0"; every other combination
        ' keeps the default True. CInt requires LocalType to hold a number.
        If CInt(RegUtil.GetSettingString("LocalType", "SystemInfo")) = 3 Then
            If RegUtil.GetSettingString("IsGetDss", "MobileInfo") = "0" Then
                Return False
            End If
        End If
    End Function

End Class
