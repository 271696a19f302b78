Option Strict Off
Option Explicit On

Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

''' <summary>
''' UserControl that sizes its children in proportion to its own width. Most methods dereference
''' m_MyParent directly, so it must be hosted on a FormBase and only works fully after
''' HeaderControl_Load has attached that parent.
''' </summary>
Public Class JalnorexHeaderControl
    Inherits System.Windows.Forms.UserControl

#Region "コントロール定数の定義"
    ''' <summary>
    ''' Fixed height applied on Load; every child is centred vertically against it with (Height -
    ''' child.Height) \ 2.
    ''' </summary>
    Private Const CONTROL_HEIGHT As Integer = 36

    ''' <summary>
    ''' Pixel gap inserted when a child's Left is chained from the right edge of the previous child.
    ''' </summary>
    Private Const BETWEEN_CONTROLS As Integer = 2

    ''' <summary>
    ''' Width shares of the main row. The six used in totalRatio (all except
    ''' SIZE_RATIO_GYOMUCOMMONBTN) add up to 121, so lblKomon gets 41/121 of baseWidth.
    ''' </summary>
    Private Const SIZE_RATIO_KOMON As Integer = 41
    Private Const SIZE_RATIO_NENDO As Integer = 37
    Private Const SIZE_RATIO_KOMONBTN As Integer = 13
    Private Const SIZE_RATIO_CHANGEBTN As Integer = 10
    Private Const SIZE_RATIO_TODOKEDEBTN As Integer = 9
    Private Const SIZE_RATIO_HELPBTN As Integer = 11
    ''' <summary>
    ''' Used with a hard-coded divisor of 126 for every button when the Komonsaki info and change
    ''' buttons are not both displayed.
    ''' </summary>
    Private Const SIZE_RATIO_GYOMUCOMMONBTN As Integer = 15

    ''' <summary>
    ''' Shares of lblKomon's inner width for the number, name and 法人/個人 labels; they sum to 102.
    ''' </summary>
    Private Const SIZE_RATIO_KOMON_NUMBER As Integer = 15
    Private Const SIZE_RATIO_KOMON_NAME As Integer = 74
    Private Const SIZE_RATIO_KOMON_KUBUN As Integer = 13

    ''' <summary>
    ''' Shares of lblNendo's inner width for the From, separator and To labels; they sum to 97.
    ''' </summary>
    Private Const SIZE_RATIO_NENDO_FROM As Integer = 46
    Private Const SIZE_RATIO_NENDO_TO As Integer = 46
    Private Const SIZE_RATIO_NENDO_KARA As Integer = 5
#End Region

    ''' <summary>
    ''' Palette that GetSubSystemData indexes by Komonsaki.BusinessKbn. Index 0 is the fallback used
    ''' on Load, for unknown codes and when no context exists. Indexes 2 and 6 hold the same colour.
    ''' </summary>
    Private m_SubSysColorList() As Color = {Color.FromArgb(255, 237, 242, 242), _
                                            Color.FromArgb(255, 118, 179, 96), _
                                            Color.FromArgb(255, 91, 126, 183), _
                                            Color.FromArgb(255, 209, 109, 101), _
                                            Color.FromArgb(255, 171, 193, 206), _
                                            Color.FromArgb(255, 179, 214, 182), _
                                            Color.FromArgb(255, 91, 126, 183), _
                                            Color.FromArgb(255, 126, 199, 216)}

    ''' <summary>
    ''' Text colour with red 255, green 48, blue 48. SetControlPosition gives it to the Komonsaki
    ''' and Nendo labels while m_IsKanendo is True.
    ''' </summary>
    Private m_KanendoTextColor As System.Drawing.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))

#Region "コンストラクタ"
    ''' <summary>
    ''' Only builds the designer children and sets anchoring and focus behaviour; size, parent
    ''' binding and data are all set later in HeaderControl_Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Anchoring lets the control stretch with the form. m_MyParent_Resize also sets Width
        ' explicitly to enforce the 640 minimum.
        Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        'コントロール自体をTabで遷移できないようにする
        Me.TabStop = False
        ' Clearing Selectable keeps the UserControl itself from taking focus; its child buttons
        ' can still be focused.
        Me.SetStyle(ControlStyles.Selectable, False)

    End Sub
#End Region


#Region "プロパティ"

    '親フォーム
    Private WithEvents m_MyParent As FormBase = Nothing

    Public Event KomonsakiChanged()

    ''' <summary>
    ''' 親フォームのタイトルバー表示
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Description("親フォームのタイトルバーに表示する文字列")> _
    <System.ComponentModel.Category("Jalnorex")> _
    Public Property FormTitle() As String
        Get
            Return m_FormTitle
        End Get
        Set(ByVal Value As String)
            m_FormTitle = Value
            ' Before Load attaches the parent this field is Nothing, so a title set then is only
            ' stored. Load itself does not push it to the parent's Text.
            If Not m_MyParent Is Nothing Then
                m_MyParent.Text = m_FormTitle
            End If
        End Set
    End Property

    Private m_FormTitle As String = ""

    <System.ComponentModel.Browsable(False)> _
    Public Property SubSystemColor() As Color
        Get
            Return Me.m_SubSystemColor
        End Get
        Set(ByVal Value As Color)
            ' The stored colour lasts only until the next RedrawByContextData or GetSubSystemData
            ' run, because both overwrite m_SubSystemColor from the context. Load also resets it.
            Me.m_SubSystemColor = Value
            ' Refresh repaints the whole control. The picSystemColor paint runs myRefresh, which
            ' applies this colour through SetControlColor.
            Me.Refresh()
        End Set
    End Property
    Private m_SubSystemColor As Color = Color.White

    <System.ComponentModel.Browsable(False)> _
    Public Property IsKanendo() As Boolean
        Get
            Return Me.m_IsKanendo
        End Get
        Set(ByVal Value As Boolean)
            ' SetUserContext also overwrites this from UserContext.IsKanendo. SetControlPosition
            ' reads the flag to choose the label text colours.
            Me.m_IsKanendo = Value
            Me.Refresh()
        End Set
    End Property
    Private m_IsKanendo As Boolean = False

    <System.ComponentModel.Browsable(False)> _
    Public Property ColumnColor() As Color
        Get
            Return Me.m_ColumnColor
        End Get
        Set(ByVal Value As Color)
            Me.m_ColumnColor = Value
            Me.Refresh()
        End Set
    End Property
    Private m_ColumnColor As Color = Color.White

    <System.ComponentModel.Browsable(False)> _
    Public Property KubunColor() As Color
        Get
            Return Me.m_KubunColor
        End Get
        Set(ByVal Value As Color)
            ' GetSubSystemData resets m_KubunColor to the subsystem colour, so a value set here
            ' lasts only until the next context redraw. SetControlColor paints lblKomonKubun with
            ' it.
            Me.m_KubunColor = Value
            Me.Refresh()
        End Set
    End Property
    Private m_KubunColor As Color = Color.Lime

    ''業務コード
    <System.ComponentModel.Browsable(False)> _
    Public Property ActiveSubSystem() As String
        Get
            Return m_ActiveSubSystem
        End Get
        Set(ByVal Value As String)
            ' GetSubSystemData takes its colour and dates from the parent's UserContext, not from
            ' this string. With no context available, it returns False and changes nothing.
            m_ActiveSubSystem = Value

            'データセット
            GetSubSystemData(m_ActiveSubSystem, Me)

            '再表示
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Holds this value only until SetUserContext replaces it with UserContext.SubSystemID.
    ''' </summary>
    Private m_ActiveSubSystem As String = "NON"

    '顧問先№
    <System.ComponentModel.Browsable(False)> _
    Public Property KomonNumber() As String
        Get
            ' The number, name and Nendo properties read and write label text directly.
            ' SetUserContext overwrites that text on every RedrawByContextData.
            Return Me.lblKomonNo.Text
        End Get
        Set(ByVal Value As String)
            Me.lblKomonNo.Text = Value
        End Set
    End Property

    '顧問先名称
    <System.ComponentModel.Browsable(False)> _
    Public Property KomonName() As String
        Get
            Return Me.lblKomonName.Text
        End Get
        Set(ByVal Value As String)
            Me.lblKomonName.Text = Value
        End Set
    End Property

    '顧問先区分
    <System.ComponentModel.Browsable(False)> _
    Public Property KomonKubun() As Integer
        Get
            ' The value is decoded from whatever text the label holds. An empty label, which
            ' SetUserContext writes for Kubun values other than 0 and 1, reads back as 0, the same
            ' as 法人.
            If Me.lblKomonKubun.Text = "法人" Then
                Return 0
            ElseIf Me.lblKomonKubun.Text = "個人" Then
                Return 1
            Else
                Return CType(0, Byte)
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Any nonzero value writes 個人.
            If Value = 0 Then
                Me.lblKomonKubun.Text = "法人"
            Else
                Me.lblKomonKubun.Text = "個人"
            End If
        End Set
    End Property

#Region "年度開始、終"
    '年度開始(スタートレニアル方式)
    <System.ComponentModel.Browsable(False)> _
    Public Property NendoFrom() As String
        Get
            Return Me.lblNendoFrom.Text
        End Get
        Set(ByVal Value As String)
            Me.lblNendoFrom.Text = Value
        End Set
    End Property

    '年度終
    <System.ComponentModel.Browsable(False)> _
    Public Property NendoTo() As String
        Get
            Return Me.lblNendoTo.Text
        End Get
        Set(ByVal Value As String)
            Me.lblNendoTo.Text = Value
        End Set
    End Property
#End Region

    '関与先切替イメージの取得と設定
    <System.ComponentModel.Browsable(False)> _
    Public Property KanendoImage() As Image
        Get

        End Get
        Set(ByVal Value As Image)
        End Set
    End Property

    ''' <summary>
    ''' 顧問先基本情報ボタンを有効にするか取得/設定
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("顧問先基本情報ボタンを有効にするかを取得 または設定します。"), _
   System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Category("Jalnorex")> _
    Public Property EnableBtnKomonInfo As Boolean
        Get
            Return Me.m_EnableBtnKomonInfo
        End Get
        Set(ByVal value As Boolean)
            ' Takes effect only when SetControlInfo runs on the next picSystemColor paint. Even
            ' then it applies only if the user holds the KmnF permission read on Load.
            Me.m_EnableBtnKomonInfo = value
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_EnableBtnKomonInfo As Boolean = True

    ''' <summary>
    ''' 顧問先切替ボタンを有効にするか取得/設定
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("顧問先切替ボタンを有効にするかを取得 または設定します。")> _
    Public Property EnableBtnChangeKomon As Boolean
        Get
            Return Me.m_EnableBtnChangeKomon
        End Get
        Set(ByVal value As Boolean)
            ' SetControlInfo copies this to btnChangeKomon.Enabled on the next repaint, without
            ' any permission check.
            Me.m_EnableBtnChangeKomon = value
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_EnableBtnChangeKomon As Boolean = True

    ''' <summary>
    ''' 届出フォームボタンを表示するか取得/設定
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(True)> _
      <System.ComponentModel.Description("Webメニューボタンの表示/非表示を設定します。")> _
    <System.ComponentModel.Category("Jalnorex")> _
    Public Property IsDisplayBtnTodokede As Boolean
        Get
            ' Reports btnWebMenu only, because SetControlInfo hides btnTodokede on every repaint
            ' whatever is written here.
            Return Me.btnWebMenu.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.btnTodokede.Visible = value
            Me.btnWebMenu.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' 顧問先情報を表示するかを取得 または設定します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
       <System.ComponentModel.DefaultValue(True)> _
        <System.ComponentModel.Description("項目ヘルプ・届出フォーム以外の顧問先情報を表示するかを取得 または設定します。")> _
    Public Property IsDisplayKomonInfo As Boolean
        Get
            Return Me.m_IsDisplayKomonInfo
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsDisplayKomonInfo = value
            ' Passes the same flag to btnWebMenu. The repaint then lets SetControlInfo hide or
            ' show the Komonsaki and Nendo labels and both Komonsaki buttons.
            btnWebMenu.IsSelectedKomon = value
            '再表示
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_IsDisplayKomonInfo As Boolean = True

    ''' <summary>
    ''' 業務処理名を表示するかを取得/設定します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Category("Jalnorex")> _
      <System.ComponentModel.Description("業務処理名を表示するかを取得 または設定します。")> _
    Public Property IsDisplayGyomuName As Boolean
        Get
            Return Me.m_IsDisplayGyomuName
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsDisplayGyomuName = value
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_IsDisplayGyomuName As Boolean = True

    '画面の最小幅
    Private m_MinWidth As Integer

    ''' <summary>
    ''' 業務処理名を取得/設定します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
       <System.ComponentModel.Description("業務処理名を取得 または設定します。"), _
       System.ComponentModel.DefaultValue("")> _
    Public Property GyomuName() As String
        Get
            Return Me.lblGyomu.Text
        End Get
        Set(ByVal Value As String)
            Me.lblGyomu.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' 複数顧問先選択を使用するか取得/設定
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex"), _
      System.ComponentModel.DefaultValue(False), _
    System.ComponentModel.Description("複数顧問先選択を使用するかの設定を取得 または設定します。")> _
    Public Property IsMultiSelect() As Boolean
        Get
            Return Me.m_IsMultiSelect
        End Get
        Set(ByVal value As Boolean)
            ' Affects the btnChangeKomon caption set by SetControlInfo and the context flag
            ' btnChangeKomon_Click sets before its selection dialog. SetUserContext also sets the
            ' caption from Komonsaki.MultiSelect, but the SetControlInfo caption on the following
            ' paint replaces it.
            Me.m_IsMultiSelect = value
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_IsMultiSelect As Boolean = False

    <System.ComponentModel.Description("顧問先基本情報ボタンを表示するかの設定を取得 または設定します。"), _
        System.ComponentModel.Category("Jalnorex") _
        , System.ComponentModel.DefaultValue(False)> _
    Public Property IsDisplayBtnKomonInfo() As Boolean
        Get
            Return Me.m_IsDisplayBtnKomonInfo
        End Get
        Set(ByVal value As Boolean)
            ' Load turns this on for the listed menu forms. Together with IsDisplayBtnChangeKomon,
            ' it decides which button layout SetControlPosition uses.
            Me.m_IsDisplayBtnKomonInfo = value
            '再表示
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_IsDisplayBtnKomonInfo As Boolean = False


    <System.ComponentModel.DefaultValue(False), _
        System.ComponentModel.Description("顧問先切替ボタンを表示するかの設定を取得 または設定します。"), _
        System.ComponentModel.Category("Jalnorex")> _
    Public Property IsDisplayBtnChangeKomon() As Boolean
        Get
            Return Me.m_IsDisplayBtnChangeKomon
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsDisplayBtnChangeKomon = value
            '再表示
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_IsDisplayBtnChangeKomon As Boolean = False

    ''' <summary>
    ''' Set once on Load from AccessController for the KmnF key. While it is False, btnKomonInfo
    ''' stays disabled regardless of EnableBtnKomonInfo.
    ''' </summary>
    Private HasFuncPermissionFlg As Boolean = False

    ''' <summary>
    ''' Set once on Load from the user record. It disables btnTodokede and, in remote sessions,
    ''' btnSearch.
    ''' </summary>
    Private IsKomonsakiUserFlg As Boolean = False

    ''' <summary>
    ''' 事業年度領域を【全年度共通】を表示するか取得/設定します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Description("事業年度領域を【全年度共通】を表示するか設定、または設定します。")> _
     <System.ComponentModel.Category("Jalnorex")> _
     Public Property IsDisplayAllNendo() As Boolean
        Get
            Return Me.m_IsDisplayAllNendo
        End Get
        Set(ByVal value As Boolean)
            ' When True, SetControlInfo shows lblAllNendo in place of the From/To labels, the same
            ' as it does for the Nmb subsystem.
            Me.m_IsDisplayAllNendo = value
            Me.picSystemColor.Refresh()
        End Set
    End Property
    Private m_IsDisplayAllNendo As Boolean = False
#End Region

    'ロード時の処理
    Private Sub HeaderControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' CType throws if the hosting form is not a FormBase. Assigning the WithEvents field also
        ' hooks m_MyParent_Resize and m_MyParent_Load to the parent.
        Me.m_MyParent = CType(Me.ParentForm, FormBase)
        ' 640 pixels is the narrowest the header goes. A parent with a narrower display area
        ' leaves the header wider than that area.
        Me.m_MinWidth = 640
        ' Colours go back to their defaults before RedrawByContextData replaces them from the
        ' context.
        Me.m_ColumnColor = Color.White
        Me.m_KubunColor = Color.Lime
        Me.m_SubSystemColor = m_SubSysColorList(0)

        Dim userData As UserContextData

        'メニュー画面の場合は顧問先基本情報ボタンを表示する
        Select Case m_MyParent.FormID
            Case "frmKojMenu", "frmKktMenu", "frmShzMenu", "frmShzMenuHojin", "frmHtsMenu", _
                 "frmGskMenu", "frmGskMenuKojin", "frmHttMenu", "frmKusMenu", "frmJgsMenu", _
                 "frmNenMenu", "frmHcsMenu", "frmZaiFwMenu", "frmNkyMenu", "frmSzkMenu"
                IsDisplayBtnKomonInfo = True
            ' frmDssMenu gets the button only when the context's Komonsaki.NaibuID is nonzero.
            Case "frmDssMenu"
                If m_MyParent.UserContext.Komonsaki.NaibuID <> 0 Then
                    IsDisplayBtnKomonInfo = True
                End If
        End Select

        ' Placed at the top-left of the parent's display area and sized to its width, with the 640
        ' minimum applied.
        Me.Location = m_MyParent.DisplayRectangle.Location
        If m_MyParent.DisplayRectangle.Width >= m_MinWidth Then
            Me.Width = m_MyParent.DisplayRectangle.Width
        Else
            Me.Width = m_MinWidth
        End If
        Me.Height = CONTROL_HEIGHT

        ' Any repaint this triggers runs before the permission flags below are read. The myRefresh
        ' at the end lays out again with the real flags.
        RedrawByContextData()

        ' In the designer the flags stay False, which keeps btnKomonInfo disabled and avoids
        ' calling AccessController.
        If Not Me.DesignMode Then
            userData = GetUserContext()
            ' The KmnF permission gates btnKomonInfo.Enabled in SetControlInfo.
            HasFuncPermissionFlg = AccessController.Instance.HasFuncPermission(userData, userData.User.UserID, "KmnF")
            IsKomonsakiUserFlg = userData.User.IsKomonsakiUser
        End If

        myRefresh()
    End Sub

    ''' <summary>
    ''' A resize changes baseWidth, so picSystemColor is repainted to rerun the proportional layout.
    ''' </summary>
    Private Sub picSystemColor_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSystemColor.Resize
        Me.picSystemColor.Refresh()
    End Sub

    ''' <summary>
    ''' Apart from the two Load handlers, painting is what triggers myRefresh. That is why setters
    ''' apply their layout, visibility and colour changes by repainting picSystemColor.
    ''' </summary>
    Private Sub picSystemColor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picSystemColor.Paint
        myRefresh()
    End Sub

    '再表示
    Private Sub myRefresh()
        ' Does nothing while the parent is hidden. The parent's Load handler and later paints lay
        ' the control out again.
        If Not m_MyParent.Visible Then
            Return
        End If

        ' The order matters. SetControlInfo sets visibility and captions, SetControlColor sets the
        ' backgrounds, and SetControlPosition then lays out and sets text colours. Layout is
        ' suspended so the many Left and Width writes do not each cause a layout pass.
        Me.SuspendLayout()
        SetControlInfo()
        SetControlColor()
        SetControlPosition()
        Me.ResumeLayout()
    End Sub

    '親フォームのリサイズ
    Private Sub m_MyParent_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_MyParent.Resize
        Dim ctrl As Control = CType(sender, Control)
        Dim rect As Rectangle = m_MyParent.DisplayRectangle

        ' Uses the same 640 minimum as Load. Only Width changes; Height stays at CONTROL_HEIGHT.
        If rect.Width >= m_MinWidth Then
            Me.Width = m_MyParent.DisplayRectangle.Width
        Else
            Me.Width = m_MinWidth
        End If
    End Sub

    'コントロールの配置
    Private Sub SetControlPosition()
        ' totalRatio is 41 + 37 + 13 + 10 + 9 + 11 = 121. With a baseWidth of 605, lblKomon gets
        ' 205 and lblNendo 185 pixels, and the four buttons get 65, 50, 45 and 55.
        Dim totalRatio As Integer = SIZE_RATIO_KOMON + SIZE_RATIO_NENDO + SIZE_RATIO_KOMONBTN + SIZE_RATIO_CHANGEBTN + SIZE_RATIO_TODOKEDEBTN + SIZE_RATIO_HELPBTN
        Dim changeKomonLeft As Integer
        Dim baseWidth As Integer
        Dim helpLeft As Integer
        Dim komonInfoLeft As Integer
        Dim komonLeft As Integer
        Dim nendoLeft As Integer
        Dim komonRatio As Integer
        Dim nendoRatio As Integer
        Dim komonKubunLeft As Integer
        Dim komonWidth As Integer
        Dim komonNameLeft As Integer
        Dim komonNoLeft As Integer
        Dim nendoFromLeft As Integer
        Dim nendoKaraLeft As Integer
        Dim nendoWidth As Integer
        Dim nendoToLeft As Integer
        Dim todokedeLeft As Integer
        Dim commonTodokedeLeft As Integer
        Dim commonBtnRatio As Integer
        Dim commonBtnWidth As Integer

        With Me
            ' Subtracts 16 pixels and btnSearch's width before sharing out the rest. btnSearch's
            ' Left is not changed in this method, only its Top.
            baseWidth = .Width - 16 - btnSearch.Size.Width

            '業務名
            With .lblGyomu
                ' lblGyomu gets 88/121 of baseWidth plus 8 pixels (448 for a baseWidth of 605). It
                ' starts at the same Left as lblKomon, and the IsDisplayGyomuName and
                ' IsDisplayKomonInfo flags decide which of them is visible.
                .Left = BETWEEN_CONTROLS
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(baseWidth * (88 / totalRatio)) + 8
            End With

            '顧問先
            komonLeft = BETWEEN_CONTROLS
            With .lblKomon
                .Left = komonLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(baseWidth * (SIZE_RATIO_KOMON / totalRatio))
            End With

            ' komonWidth leaves 12 pixels for gaps. With lblKomon at 205, komonWidth is 193, so
            ' the number, name and 法人/個人 labels get CInt of 193 × 15/102, 74/102 and 13/102, which
            ' is 28, 140 and 25 pixels.
            komonRatio = SIZE_RATIO_KOMON_NUMBER + SIZE_RATIO_KOMON_NAME + SIZE_RATIO_KOMON_KUBUN
            komonWidth = .lblKomon.Width - 12
            komonNoLeft = komonLeft + BETWEEN_CONTROLS
            With .lblKomonNo
                .Left = komonNoLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(komonWidth * (SIZE_RATIO_KOMON_NUMBER / komonRatio))
                komonNameLeft = .Left + .Width + BETWEEN_CONTROLS
            End With

            With .lblKomonName
                .Left = komonNameLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(komonWidth * (SIZE_RATIO_KOMON_NAME / komonRatio))
                komonKubunLeft = .Left + .Width + BETWEEN_CONTROLS
            End With

            With .lblKomonKubun
                .Left = komonKubunLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(komonWidth * (SIZE_RATIO_KOMON_KUBUN / komonRatio))
            End With

            '年度
            nendoLeft = komonLeft + .lblKomon.Width + BETWEEN_CONTROLS
            ' lblNendo starts right after lblKomon, so its position depends on the lblKomon width
            ' computed above.
            With .lblNendo
                .Left = nendoLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(baseWidth * (SIZE_RATIO_NENDO / totalRatio))
            End With

            ' Inset 2 pixels on every side of lblNendo, so lblAllNendo fills the same frame when
            ' it replaces the From/To labels.
            With .lblAllNendo
                .Left = lblNendo.Left + 2
                .Top = lblNendo.Top + 2
                .Height = lblNendo.Height - 4
                .Width = lblNendo.Width - 4
            End With

            ' With lblNendo at 185, nendoWidth is 181 and lblNendoFrom gets CInt(181 × 46 / 97) =
            ' 86 pixels. The separator and To labels follow it with no gap.
            nendoRatio = SIZE_RATIO_NENDO_FROM + SIZE_RATIO_NENDO_TO + SIZE_RATIO_NENDO_KARA
            nendoWidth = .lblNendo.Width - 4
            nendoFromLeft = nendoLeft + BETWEEN_CONTROLS
            With .lblNendoFrom
                .Left = nendoFromLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(nendoWidth * (SIZE_RATIO_NENDO_FROM / nendoRatio))
                nendoKaraLeft = .Left + .Width
            End With

            With .lblNendoKara
                .Left = nendoKaraLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(nendoWidth * (SIZE_RATIO_NENDO_KARA / komonRatio))
                nendoToLeft = .Left + .Width
            End With

            With .lblNendoTo
                .Left = nendoToLeft
                .Top = (Me.Height - .Height) \ 2
                .Width = CInt(nendoWidth * (SIZE_RATIO_NENDO_TO / komonRatio))
            End With

            'ボタン
            If m_IsDisplayBtnChangeKomon And m_IsDisplayBtnKomonInfo Then
                ' Both Komonsaki buttons displayed: four buttons in a row after lblNendo, each
                ' sized from its own share of totalRatio and separated by BETWEEN_CONTROLS.
                komonInfoLeft = nendoLeft + .lblNendo.Width + BETWEEN_CONTROLS
                With .btnKomonInfo
                    .Left = komonInfoLeft
                    .Top = (Me.Height - .Height) \ 2
                    .Width = CInt(baseWidth * (SIZE_RATIO_KOMONBTN / totalRatio))
                End With

                changeKomonLeft = komonInfoLeft + .btnKomonInfo.Width + BETWEEN_CONTROLS
                With .btnChangeKomon
                    .Left = changeKomonLeft
                    .Top = (Me.Height - .Height) \ 2
                    .Width = CInt(baseWidth * (SIZE_RATIO_CHANGEBTN / totalRatio))
                End With

                todokedeLeft = changeKomonLeft + .btnChangeKomon.Width + BETWEEN_CONTROLS
                With .btnTodokede
                    .Left = todokedeLeft
                    .Top = (Me.Height - .Height) \ 2
                    .Width = CInt(baseWidth * (SIZE_RATIO_TODOKEDEBTN / totalRatio))
                End With

                helpLeft = todokedeLeft + .btnTodokede.Width + BETWEEN_CONTROLS
                With .btnHelp
                    .Left = helpLeft
                    .Top = (Me.Height - .Height) \ 2
                    .Width = CInt(baseWidth * (SIZE_RATIO_HELPBTN / totalRatio))
                End With
            Else
                ' Otherwise every button gets 15/126 of baseWidth, which is 72 pixels for a
                ' baseWidth of 605. btnKomonInfo and btnChangeKomon share the slot right after
                ' lblNendo, and btnTodokede and btnHelp always start one button width later,
                ' whether or not that slot is used.
                commonBtnRatio = 126
                commonBtnWidth = CInt(baseWidth * (SIZE_RATIO_GYOMUCOMMONBTN / commonBtnRatio))

                If m_IsDisplayBtnKomonInfo Then
                    komonInfoLeft = nendoLeft + .lblNendo.Width + BETWEEN_CONTROLS
                    With .btnKomonInfo
                        .Left = komonInfoLeft
                        .Top = (Me.Height - .Height) \ 2
                        .Width = CInt(baseWidth * (SIZE_RATIO_GYOMUCOMMONBTN / commonBtnRatio))
                    End With
                End If

                If m_IsDisplayBtnChangeKomon Then
                    changeKomonLeft = nendoLeft + .lblNendo.Width + BETWEEN_CONTROLS
                    With .btnChangeKomon
                        .Left = changeKomonLeft
                        .Top = (Me.Height - .Height) \ 2
                        .Width = CInt(baseWidth * (SIZE_RATIO_GYOMUCOMMONBTN / commonBtnRatio))
                    End With
                End If

                commonTodokedeLeft = nendoLeft + .lblNendo.Width + BETWEEN_CONTROLS + commonBtnWidth + BETWEEN_CONTROLS
                With .btnTodokede
                    .Left = commonTodokedeLeft
                    .Top = (Me.Height - .Height) \ 2
                    .Width = CInt(baseWidth * (SIZE_RATIO_GYOMUCOMMONBTN / commonBtnRatio))
                End With

                helpLeft = commonTodokedeLeft + .btnTodokede.Width + BETWEEN_CONTROLS
                With .btnHelp
                    .Left = helpLeft
                    .Top = (Me.Height - .Height) \ 2
                    .Width = CInt(baseWidth * (SIZE_RATIO_GYOMUCOMMONBTN / commonBtnRatio))
                End With
            End If

            btnSearch.Top = (Me.Height - btnSearch.Height) \ 2

            ' btnWebMenu is stacked exactly on btnTodokede. Because SetControlInfo always hides
            ' btnTodokede, this slot shows btnWebMenu whenever btnWebMenu is visible.
            btnWebMenu.Left = btnTodokede.Left
            btnWebMenu.Top = btnTodokede.Top
            btnWebMenu.Width = btnTodokede.Width

            '過年度の場合は文字色を変更する
            If m_IsKanendo Then
                ' Only these seven labels change colour; lblNendo, lblAllNendo and lblGyomu keep
                ' theirs.
                lblKomon.ForeColor = m_KanendoTextColor
                lblKomonNo.ForeColor = m_KanendoTextColor
                lblNendoFrom.ForeColor = m_KanendoTextColor
                lblNendoKara.ForeColor = m_KanendoTextColor
                lblNendoTo.ForeColor = m_KanendoTextColor
                lblKomonKubun.ForeColor = m_KanendoTextColor
                lblKomonName.ForeColor = m_KanendoTextColor
            Else
                lblKomon.ForeColor = SystemColors.ControlText
                lblKomonNo.ForeColor = SystemColors.ControlText
                lblNendoFrom.ForeColor = SystemColors.ControlText
                lblNendoKara.ForeColor = SystemColors.ControlText
                lblNendoTo.ForeColor = SystemColors.ControlText
                lblKomonKubun.ForeColor = SystemColors.ControlText
                lblKomonName.ForeColor = SystemColors.ControlText
            End If
        End With
    End Sub

    'コントロールの表示設定
    Private Sub SetControlInfo()
        ' Each Komonsaki and Nendo label first follows IsDisplayKomonInfo. The Nendo block at the
        ' end then chooses between the From/To labels and lblAllNendo.
        lblKomon.Visible = m_IsDisplayKomonInfo
        lblKomonNo.Visible = m_IsDisplayKomonInfo
        lblNendoFrom.Visible = m_IsDisplayKomonInfo
        lblNendoKara.Visible = m_IsDisplayKomonInfo
        lblNendoTo.Visible = m_IsDisplayKomonInfo
        lblKomonKubun.Visible = m_IsDisplayKomonInfo
        lblKomonName.Visible = m_IsDisplayKomonInfo
        lblNendo.Visible = m_IsDisplayKomonInfo
        lblAllNendo.Visible = m_IsDisplayKomonInfo

        lblGyomu.Visible = m_IsDisplayGyomuName

        ' A Komonsaki button is visible only when both the general info flag and its own display
        ' flag are True. btnKomonInfo is enabled only when the user has KmnF and
        ' EnableBtnKomonInfo is True.
        btnKomonInfo.Visible = m_IsDisplayKomonInfo And m_IsDisplayBtnKomonInfo
        If HasFuncPermissionFlg Then
            btnKomonInfo.Enabled = m_EnableBtnKomonInfo
        Else
            btnKomonInfo.Enabled = False
        End If

        btnChangeKomon.Visible = m_IsDisplayKomonInfo And m_IsDisplayBtnChangeKomon
        btnChangeKomon.Enabled = m_EnableBtnChangeKomon
        ' The caption follows this control's IsMultiSelect flag and replaces the one
        ' SetUserContext wrote from the context.
        If m_IsMultiSelect Then
            btnChangeKomon.Text = "複数顧問先選択"
        Else
            btnChangeKomon.Text = "顧問先切替"
        End If

        ' btnTodokede is hidden on every refresh, so IsDisplayBtnTodokede in effect controls only
        ' btnWebMenu. btnTodokede's Enabled state is still kept current for Komonsaki users.
        btnTodokede.Visible = False
        If IsKomonsakiUserFlg Then
            btnTodokede.Enabled = False
        Else
            btnTodokede.Enabled = True
        End If

        ' The DesignMode check keeps AccessController from being called in the designer. btnSearch
        ' is only ever disabled here and is not re-enabled by this class.
        If Not Me.DesignMode AndAlso AccessController.Instance.isRemote() AndAlso IsKomonsakiUserFlg Then
            btnSearch.Enabled = False
        End If

        If m_IsDisplayKomonInfo Then
            ' SubSystemID is compared with Nmb case-sensitively, unlike the ToUpper comparisons in
            ' btnChangeKomon_Click.
            If m_MyParent.UserContext.SubSystemID = "Nmb" OrElse m_IsDisplayAllNendo Then
                lblNendoFrom.Visible = False
                lblNendoKara.Visible = False
                lblNendoTo.Visible = False
                lblAllNendo.Visible = True
            Else
                lblNendoFrom.Visible = m_IsDisplayKomonInfo
                lblNendoKara.Visible = m_IsDisplayKomonInfo
                lblNendoTo.Visible = m_IsDisplayKomonInfo
                lblAllNendo.Visible = False
            End If
        End If
    End Sub

    'コントロールの色設定
    Private Sub SetControlColor()
        ' lblGyomu copies picSystemColor's background. lblKomonKubun uses m_KubunColor, which
        ' GetSubSystemData sets to the same colour on each context redraw.
        picSystemColor.BackColor = m_SubSystemColor
        lblKomonKubun.BackColor = m_KubunColor
        lblGyomu.BackColor = picSystemColor.BackColor
    End Sub

    ''' <summary>
    ''' ユーザーコンテキストの内容で再描画します。
    ''' </summary>
    Public Sub RedrawByContextData()
        ' With no parent or no context, only the colour is reset to the palette default and the
        ' labels keep their current text. The final Refresh reaches myRefresh through the paint
        ' handler.
        Dim userData As UserContextData = GetUserContext()
        If userData IsNot Nothing Then
            SetUserContext(userData, Me)
        Else
            m_SubSystemColor = m_SubSysColorList(0)
        End If
        Me.picSystemColor.Refresh()
    End Sub

    '親フォームのユーザーコンテキストを取得
    Private Function GetUserContext() As UserContextData
        ' Before Load attaches the parent this returns Nothing, and callers treat that as having
        ' no context.
        If m_MyParent Is Nothing Then
            Return Nothing
        End If
        Return m_MyParent.UserContext
    End Function

    'ユーザーコンテキストの内容をコントロールに設定
    Private Sub SetUserContext(ByVal UserData As UserContextData, ByVal ctrl As JalnorexHeaderControl)
        ' The labels written belong to the control passed in. m_ActiveSubSystem, m_IsKanendo, the
        ' btnChangeKomon caption and the colours GetSubSystemData sets all belong to this
        ' instance. Called with another header, only that header's Komonsaki labels and Nendo
        ' dates change.
        ctrl.lblKomonNo.Text = UserData.Komonsaki.KomonsakiID
        ctrl.lblKomonName.Text = UserData.Komonsaki.Name

        ' Kubun 0 and 1 map to 法人 and 個人; any other value leaves the label empty.
        If UserData.Komonsaki.Kubun = 0 Then
            ctrl.lblKomonKubun.Text = "法人"
        ElseIf UserData.Komonsaki.Kubun = 1 Then
            ctrl.lblKomonKubun.Text = "個人"
        Else
            ctrl.lblKomonKubun.Text = ""
        End If

        m_ActiveSubSystem = UserData.SubSystemID
        GetSubSystemData(m_ActiveSubSystem, ctrl, UserData)

        ' SetControlPosition reads this on the next paint to recolour the text.
        m_IsKanendo = UserData.IsKanendo

        If UserData.Komonsaki.MultiSelect Then
            btnChangeKomon.Text = "複数顧問先選択"
        Else
            btnChangeKomon.Text = "顧問先切替"
        End If
    End Sub

    '業務区分ごとの色と年度を設定
    Private Function GetSubSystemData(ByVal SysName As String, ByVal ctrl As JalnorexHeaderControl, Optional ByVal UserData As UserContextData = Nothing) As Boolean
        ' Falls back to the parent's context when none is passed. With neither available it
        ' returns False and leaves colours and dates unchanged.
        If UserData Is Nothing Then
            UserData = GetUserContext()
        End If
        If UserData Is Nothing Then
            Return False
        End If

        Dim fromNendo As DateTime
        Dim toNendo As DateTime

        ' For example, BusinessKbn H gives palette index 1, but index 6 when AccessController
        ' reports a cloud setup and the user's GroupKbn is 1. Codes not listed fall to index 0.
        Select Case UserData.Komonsaki.BusinessKbn
            Case "H"
                m_SubSystemColor = m_SubSysColorList(1)
                If AccessController.Instance.isCloud() AndAlso UserData.User.GroupKbn = "1" Then
                    m_SubSystemColor = m_SubSysColorList(6)
                End If
            Case "K"
                m_SubSystemColor = m_SubSysColorList(2)
                If AccessController.Instance.isCloud() AndAlso UserData.User.GroupKbn = "1" Then
                    m_SubSystemColor = m_SubSysColorList(6)
                End If
            Case "N"
                m_SubSystemColor = m_SubSysColorList(3)
            Case "C1"
                m_SubSystemColor = m_SubSysColorList(4)
            Case "C2"
                m_SubSystemColor = m_SubSysColorList(5)
            Case "CLK"
                m_SubSystemColor = m_SubSysColorList(6)
            Case "S"
                m_SubSystemColor = m_SubSysColorList(7)
            Case Else
                m_SubSystemColor = m_SubSysColorList(0)
        End Select
        ' The 法人/個人 label background follows the subsystem colour, replacing any KubunColor set
        ' earlier.
        m_KubunColor = m_SubSystemColor

        fromNendo = UserData.Komonsaki.FromJigyoNendo
        toNendo = UserData.Komonsaki.ToJigyoNendo
        ' Both Nendo labels are rewritten on every call, on the control passed in, not necessarily
        ' this one.
        ctrl.lblNendoFrom.Text = GetDateString(fromNendo)
        ctrl.lblNendoTo.Text = GetDateString(toNendo)

        Return True
    End Function

    '和暦文字列に変換
    Private Function GetDateString(ByVal DateData As DateTime) As String
        ' 顧問先を選んでいない (年度のない) 画面では空にします。
        If DateData = Nothing Then Return ""
        ' A new DateUtil is created on each call, and only the Text of its era result is returned.
        Dim dateUtil As New DateUtil()
        Return dateUtil.ToJapaneseEra(DateData).Text
    End Function

    '顧問先切替
    Private Sub btnChangeKomon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeKomon.Click
        ' Switches the parent's Komonsaki in place. It snapshots the context, lets the selection
        ' form edit it, checks the new choice, converts data for some subsystems, then opens the
        ' same form ID with the new context. Every early exit copies the snapshot back into the
        ' live context object, so the parent keeps its original Komonsaki.
        Dim backupContext As UserContextData = Nothing
        Dim assemblyName As String = "Common.UI.dll"
        Dim className As String = "frmCmmKomonsakiSelect"

        Try
            ' The snapshot that every cancel and failure path restores from. It has to be taken
            ' before any of the flags below are written.
            backupContext = FormController.Instance.Copy2NewUserContext(m_MyParent.UserContext)
            ' These context flags tell the selection form whether it runs in multi-select or
            ' single-change mode.
            If m_IsMultiSelect Then
                m_MyParent.UserContext.Komonsaki.MultiSelect = True
            Else
                m_MyParent.UserContext.Komonsaki.IsKomonsakiChange = True
            End If

            '顧問先選択画面を表示
            Dim selectForm As FormBase = CType(InstanceUtil.CreateInstance2(assemblyName, className, InstanceUtil.PathType.Default, False, False, New Object() {Me.ParentForm}), FormBase)
            If selectForm Is Nothing Then
                Throw New Pap05InvalidOperationException("クラス名 : " & className & " が見つかりませんでした。")
            End If

            ' The version is zeroed while the selection dialog runs and is recomputed below from
            ' the new Komonsaki's ShoriKbn data.
            m_MyParent.UserContext.SubSystemVersion = 0
            Dim result As DialogResult
            Try
                result = FormController.Instance.ShowDialog(selectForm, m_MyParent, Nothing)
                ' Cancel copies the snapshot back. The Finally disposes the selection form on
                ' every path, including this early Return.
                If result = DialogResult.Cancel Then
                    Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
                    Return
                End If
            Finally
                selectForm.Dispose()
            End Try

            ' Clears the change flag given to the selection form; it is set again just before the
            ' form is reopened.
            m_MyParent.UserContext.Komonsaki.IsKomonsakiChange = False
            ' In multi-select mode the context edited by the dialog is kept, and no version
            ' update, checks, conversion or reopen follow.
            If m_IsMultiSelect Then
                Return
            End If

            Dim komonsakiGW As New FwkKomonsakiUtilLogicGW()
            Dim subSystemID As String = m_MyParent.UserContext.SubSystemID
            ' The version and Nendo range come from the new Komonsaki's ShoriKbn data for the
            ' current subsystem.
            Dim shoriKbn As ShoriKbnData = komonsakiGW.ShoriKbnInfo(m_MyParent.UserContext).GetShoriKbnData(subSystemID)
            m_MyParent.UserContext.SubSystemVersion = shoriKbn.DataVersion
            m_MyParent.UserContext.Komonsaki.FromJigyoNendo = shoriKbn.FromJigyoNendo
            m_MyParent.UserContext.Komonsaki.ToJigyoNendo = shoriKbn.ToJigyoNendo

            Dim komonsakiUtil As New FwkKomonsakiUtil()
            ' UpdateContextBySubSystem returns a context that replaces the parent's. For
            ' subsystems other than DSS, CMM and NMB, compared in upper case, the version is then
            ' read again from the gateway.
            m_MyParent.UserContext = komonsakiUtil.UpdateContextBySubSystem(m_MyParent.UserContext, subSystemID)
            If subSystemID.ToUpper() <> "DSS" And subSystemID.ToUpper() <> "CMM" And subSystemID.ToUpper() <> "NMB" Then
                m_MyParent.UserContext.SubSystemVersion = komonsakiGW.GetSubSystemDataVersion(m_MyParent.UserContext, subSystemID)
            End If

            '同じ顧問先が選択された場合は何もしない
            If backupContext.Komonsaki.NaibuID = m_MyParent.UserContext.Komonsaki.NaibuID Then
                ' Komonsaki identity is compared by NaibuID. Restoring the snapshot also undoes
                ' the version and Nendo values written above.
                Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
                Return
            End If

            'サブシステムパスワード
            If AccessController.Instance.IsSubSystemPassword(m_MyParent.UserContext, m_MyParent.UserContext.Komonsaki.KomonsakiID, m_MyParent.UserContext.SubSystemID) Then
                ' Shown only when AccessController reports a password for this Komonsaki and
                ' subsystem; cancelling it restores the snapshot.
                Dim passwordForm As New frmFwkSubSystemPassword()
                If FormController.Instance.ShowDialog(passwordForm, m_MyParent, Nothing) = DialogResult.Cancel Then
                    Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
                    Return
                End If
            End If

            '排他チェック
            Dim exclusion As New ExclusionController()
            ' Two Komonsaki-level exclusion checks run on the new NaibuID, first with DelF and
            ' then with KhkF. If either fails, the snapshot is restored and the same message is
            ' shown.
            Dim exclusionParam As New ExclusionResultData.ExclusionParameters()
            exclusionParam.JimushoID = m_MyParent.UserContext.JimushoID
            exclusionParam.DetailesFuncID = "DelF"
            exclusionParam.NaibuID = m_MyParent.UserContext.Komonsaki.NaibuID
            Dim exclusionResult As ExclusionResultData = exclusion.ExclusionCheck(m_MyParent.UserContext, exclusionParam, ExclusionResultData.ExclusionLevel.Komonsaki, False)
            If Not exclusionResult.CheckResult Then
                Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
                UIUtil.ShowErrorMessage("顧問先切替ができませんでした。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                Return
            End If

            exclusionParam.DetailesFuncID = "KhkF"
            exclusionResult = exclusion.ExclusionCheck(m_MyParent.UserContext, exclusionParam, ExclusionResultData.ExclusionLevel.Komonsaki, False)
            If Not exclusionResult.CheckResult Then
                Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
                UIUtil.ShowErrorMessage("顧問先切替ができませんでした。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                Return
            End If

            '切替後の顧問先の法人個人区分チェック
            Dim komonsakiInfo As System.Data.DataSet = komonsakiGW.GetKomonsakiInfoAllByNaibuID(m_MyParent.UserContext)
            ' A missing row means the new Komonsaki was not found. Otherwise the row's
            ' HojinKojinKbn and the old Kubun, both read through NullReplace.NBool, must be equal,
            ' and the message shown on a mismatch depends on the old value.
            Dim komonsakiRow As System.Data.DataRow = Nothing
            Dim isKojinNew As Boolean = False
            Dim isKojinOld As Boolean = False
            If komonsakiInfo.Tables.Count > 0 AndAlso komonsakiInfo.Tables(0).Rows.Count > 0 Then
                komonsakiRow = komonsakiInfo.Tables(0).Rows(0)
                isKojinNew = NullReplace.NBool(komonsakiRow("HojinKojinKbn"))
                isKojinOld = NullReplace.NBool(backupContext.Komonsaki.Kubun)
                If isKojinOld <> isKojinNew Then
                    Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
                    If isKojinOld Then
                        UIUtil.ShowErrorMessage("個人の顧問先ではありません。顧問先切替ができませんでした。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                        Return
                    End If
                    UIUtil.ShowErrorMessage("法人の顧問先ではありません。顧問先切替ができませんでした。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                    Return
                End If
            Else
                Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
                UIUtil.ShowErrorMessage("切替後の顧問先が存在していません。削除された可能性がありますので、顧問先切替ができませんでした。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                Return
            End If

            'データの変換処理
            Try
                ' For ZAI with the Koj subsystem in use, the context is pointed at Koj only to run
                ' ConvertTable3. The Finally copies the pre-Koj context back whether or not the
                ' conversion succeeded.
                If subSystemID.ToUpper() = "ZAI" AndAlso komonsakiGW.ShoriKbnInfo(m_MyParent.UserContext).GetShoriKbnData("Koj").SubSystemUseFlg Then
                    Dim kojBackupContext As UserContextData = FormController.Instance.Copy2NewUserContext(m_MyParent.UserContext)
                    Try
                        m_MyParent.UserContext.SubSystemID = "Koj"
                        m_MyParent.UserContext.SubSystemVersion = komonsakiGW.ShoriKbnInfo(m_MyParent.UserContext).GetShoriKbnData("Koj").DataVersion
                        m_MyParent.UserContext = FwkKomonsakiUtil.UpdateContextBySubSystem(m_MyParent.UserContext, "Koj")
                        m_MyParent.UserContext.SubSystemVersion = komonsakiGW.GetSubSystemDataVersion(m_MyParent.UserContext, "Koj")
                        FwkKomonsakiUtil.ConvertTable3(m_MyParent.UserContext, m_MyParent, False)
                    Catch ex As Exception
                        Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                        UIUtil.ShowErrorMessage("データの変換処理に失敗しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                    Finally
                        Me.CopyProperties(Of UserContextData)(kojBackupContext, m_MyParent.UserContext)
                    End Try
                End If

                ' Subsystem IDs are upper-cased, so these matches ignore case. Conversion errors
                ' are logged and shown, but the switch still goes on to reopen the form.
                If subSystemID.ToUpper() = "HTS" Then
                    FwkKomonsakiUtil.ConvertTable2(m_MyParent.UserContext, m_MyParent)
                End If

                If subSystemID.ToUpper() = "KKT" Or subSystemID.ToUpper() = "KOJ" Or subSystemID.ToUpper() = "NEN" Or subSystemID.ToUpper() = "HCS" Or subSystemID.ToUpper() = "SZK" Then
                    FwkKomonsakiUtil.ConvertTable3(m_MyParent.UserContext, m_MyParent)
                End If
            Catch ex As Exception
                Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                UIUtil.ShowErrorMessage("データの変換処理に失敗しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            End Try

            '画面の再表示
            Dim formID As String = m_MyParent.FormID
            ' For Dss the form is reopened under the top parent form. The top form carries a copy
            ' of the new context for Open, the current form gets its snapshot back and closes
            ' silently, and the Finally restores the top form's own context.
            If m_MyParent.UserContext.SubSystemID = "Dss" Then
                Dim topForm As FormBase = FormController.Instance.FindParentForm(m_MyParent)
                Dim topBackupContext As UserContextData = FormController.Instance.Copy2NewUserContext(topForm.UserContext)
                topForm.UserContext = FormController.Instance.Copy2NewUserContext(m_MyParent.UserContext)
                m_MyParent.UserContext = backupContext
                m_MyParent.IsSilentClose = True
                m_MyParent.Close()
                Try
                    FormController.Instance.Open(formID, topForm, CType(Nothing, DataHolder))
                    Return
                Finally
                    topForm.UserContext = topBackupContext
                End Try
            End If

            ' CheckZaimuMenuClose is given the snapshot, so it looks for other open forms on the
            ' previous Komonsaki. If one exists, a new form is opened alongside; otherwise the
            ' current form is replaced.
            Dim isOpenNew As Boolean = Not CheckZaimuMenuClose(backupContext)
            ' The flag is set for the form being opened. The snapshot restored after Open puts the
            ' current form's context back to its old Komonsaki.
            m_MyParent.UserContext.Komonsaki.IsKomonsakiChange = True
            If isOpenNew Then
                FormController.Instance.Open(formID, m_MyParent, CType(Nothing, DataHolder))
            Else
                FormController.Instance.OpenReplace(formID, m_MyParent, CType(Nothing, DataHolder))
            End If
            Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)

            ' If FormController reports nothing was opened, the current form stays open. Otherwise
            ' a replaced form is closed without prompting.
            If Not FormController.Instance.IsOpend Then
                Return
            End If
            If Not isOpenNew Then
                m_MyParent.IsSilentClose = True
                m_MyParent.Close()
            End If

        Catch ex As Exception
            ' Any unexpected error restores the snapshot and logs the assembly and class involved.
            Me.CopyProperties(Of UserContextData)(backupContext, m_MyParent.UserContext)
            Logger.Instance.WriteTrace(LogLevel.Error, "顧問先切替できませんでした。([" & assemblyName & "] " & className & ")")
            Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
            UIUtil.ShowErrorMessage("顧問先切替できませんでした。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    '項目ヘルプ
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Toggles HelpController's item-help mode for the parent form.
        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ClearItemHelpMode(m_MyParent)
        Else
            HelpController.Instance.SetItemHelpMode(m_MyParent)
        End If
    End Sub

    '各フォームのヘッダーを再設定
    Private Sub RefreshFormsHeader(ByVal forms As ArrayList)
        ' Looks for header controls among each form's direct children by type name, so headers
        ' nested in containers are not found. Matches are refreshed from this control's own
        ' context, not each form's.
        For i As Integer = 0 To forms.Count - 1
            With CType(forms(i), FormBase)
                For j As Integer = 0 To .Controls.Count - 1
                    If .Controls(j).GetType().Name = "JalnorexHeaderControl" Then
                        SetUserContext(GetUserContext(), CType(.Controls(j), JalnorexHeaderControl))
                    End If
                Next
            End With
        Next
    End Sub

    '届出フォーム
    Private Sub btnTodokede_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTodokede.Click
        Dim yurikagoGW As New FwkYurikagoLogicGW()
        ' And does not short-circuit, so GetLoginSetting is queried even when Komonsaki info is
        ' hidden. Members with Komonsaki info shown get frmCmmTodokedeRenkei; everyone else goes
        ' through YurikagoUtil.ShowTodokede.
        If IsDisplayKomonInfo And yurikagoGW.GetLoginSetting(m_MyParent.UserContext, m_MyParent.UserContext.User.UserID).YurikagoMemberSetting = FwkConst.YurikagoMember.Member Then
            If m_MyParent.IsModalDialog Then
                Dim assemblyName As String = "Common.UI.dll"
                Dim className As String = "frmCmmTodokedeRenkei"
                Dim todokedeForm As FormBase = CType(InstanceUtil.CreateInstance2(assemblyName, className, InstanceUtil.PathType.Default, False, False, New Object() {}), FormBase)
                If todokedeForm Is Nothing Then
                    Throw New Pap05InvalidOperationException("クラス名 : " & className & " が見つかりませんでした。")
                End If
                FormController.Instance.ShowDialog(todokedeForm, CType(Me.ParentForm, FormBase), Nothing)
                todokedeForm.Dispose()
            Else
                FormController.Instance.OpenAppend("frmCmmTodokedeRenkei", m_MyParent, CType(Nothing, DataHolder))
            End If
        Else
            Dim yurikago As New YurikagoUtil()
            yurikago.ShowTodokede(m_MyParent.UserContext, m_MyParent.UserContext.User.UserID, m_MyParent)
        End If
    End Sub

    '顧問先基本情報
    Private Sub btnKomonInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKomonInfo.Click
        ' Closes the menu, shows the Komonsaki info dialog, then reopens the menu. The parent must
        ' be a MenuBase, because its FormID and Kubun are read through that cast.
        Dim assemblyName As String = "Common2.UI.dll"
        Dim orgSubSystemID As String
        Dim orgSubSystemVersion As Integer
        Dim className As String = Nothing
        Dim komonKubun As Integer
        Dim menuFormID As String = CType(Me.ParentForm, MenuBase).FormID
        Dim subSystemID As String = m_MyParent.UserContext.SubSystemID
        komonKubun = CType(Me.ParentForm, MenuBase).UserContext.Komonsaki.Kubun

        ' The top form borrows the menu's context object while the menu closes, so the dialog and
        ' the reopened menu see the current Komonsaki. backupContext restores the top form's own
        ' context on each exit except a closed top form.
        Dim topForm As FormBase = FormController.Instance.FindParentForm(m_MyParent)
        Dim topFormID As String = topForm.FormID
        Dim backupContext As UserContextData = FormController.Instance.Copy2NewUserContext(topForm.UserContext)
        topForm.UserContext = m_MyParent.UserContext
        m_MyParent.Close()

        Dim dataHolder As GeneralDataHolder
        Dim infoForm As FormBase

        Try
            ' Kubun 0 picks the 法人 screen, and any other value the 個人 one.
            If komonKubun = 0 Then
                className = "frmCmmKomonsakiInfo"
            Else
                className = "frmCmmKomonsakiInfoKojin"
            End If

            dataHolder = New GeneralDataHolder()
            ' The original subsystem ID reaches the dialog through GeneralData, because the
            ' context's SubSystemID is switched to Cmm below.
            dataHolder.GeneralData.Add(subSystemID)

            infoForm = CType(InstanceUtil.CreateInstance(assemblyName, className, CType(Nothing, Object())), FormBase)
            ' A Nothing instance, or any exception while creating or showing the dialog, reopens
            ' the menu and restores the top form's context with the same not-found message.
            If infoForm Is Nothing Then
                UIUtil.ShowErrorMessage("顧問先情報画面が見つかりませんでした。[" & assemblyName & "][" & className & "]", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                FormController.Instance.Open(menuFormID, topForm, CType(Nothing, DataHolder))
                topForm.UserContext = backupContext
                Return
            End If

            orgSubSystemID = topForm.UserContext.SubSystemID
            orgSubSystemVersion = topForm.UserContext.SubSystemVersion
            ' Cmm with version 0 is set only for the dialog; the original ID and version are put
            ' back afterwards.
            topForm.UserContext.SubSystemID = "Cmm"
            topForm.UserContext.SubSystemVersion = 0
            FormController.Instance.ShowDialog(infoForm, topForm, dataHolder)
        Catch ex As Exception
            UIUtil.ShowErrorMessage("顧問先情報画面が見つかりませんでした。[" & assemblyName & "][" & className & "]", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            FormController.Instance.Open(menuFormID, topForm, CType(Nothing, DataHolder))
            topForm.UserContext = backupContext
            Return
        End Try

        ' If the dialog closed the top form, nothing is reopened and the top form's context is not
        ' restored.
        If topForm.IsClosed Then
            Return
        End If

        topForm.UserContext.SubSystemID = orgSubSystemID
        topForm.UserContext.SubSystemVersion = orgSubSystemVersion
        ' Before the menu is reopened on the top form, the context is reloaded through
        ' FwkKomonsakiUtil.GetUserContextData.
        topForm.UserContext = FwkKomonsakiUtil.GetUserContextData(topForm.UserContext)
        FormController.Instance.Open(menuFormID, topForm, CType(Nothing, DataHolder))
        topForm.UserContext = backupContext
    End Sub

    ''' <summary>
    ''' Lays the control out again when the parent loads, covering the case where myRefresh returned
    ''' early because the parent was still hidden.
    ''' </summary>
    Private Sub m_MyParent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_MyParent.Load
        myRefresh()
    End Sub

    'FAQ検索
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Errors from the lounge search are shown to the user, not propagated.
        Try
            SideMenuController.OpenLoungeSearch(GetUserContext(), m_MyParent)
        Catch ex As Exception
            UIUtil.ShowErrorMessage("FAQクリック時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    ''' <summary>
    ''' 財務系のメニューを閉じてよいか判定します。
    ''' 同じ顧問先の財務系画面が開いている場合は False を返します。
    ''' </summary>
    Private Function CheckZaimuMenuClose(ByVal userContext As UserContextData) As Boolean
        ' Returns True, meaning replace, when the AlwaysReplaceForm setting is on or the subsystem
        ' is not ZAI in any letter case.
        If LocalSettings.Instance.AlwaysReplaceForm OrElse userContext.SubSystemID.ToUpper() <> "ZAI" Then
            Return True
        End If

        ' Scans every open FormBase other than the parent for a module name starting with ZAI.,
        ' SHZ., KOJ. or PCKAIKEI. after upper-casing. One on the same JimushoID and NaibuID makes
        ' the result False.
        For Each frm As Form In Application.OpenForms
            If frm IsNot Me AndAlso frm.GetType().IsSubclassOf(GetType(FormBase)) AndAlso frm IsNot Me.ParentForm Then
                Dim moduleName As String = frm.GetType().Module.Name.ToUpper()
                If moduleName.StartsWith("ZAI.") OrElse moduleName.StartsWith("SHZ.") OrElse moduleName.StartsWith("KOJ.") OrElse moduleName.StartsWith("PCKAIKEI.") Then
                    Dim openForm As FormBase = CType(frm, FormBase)
                    If openForm.UserContext.JimushoID = userContext.JimushoID AndAlso openForm.UserContext.Komonsaki.NaibuID = userContext.Komonsaki.NaibuID Then
                        Return False
                    End If
                End If
            End If
        Next

        Return True
    End Function

    '読み書き可能なプロパティをコピー
    Private Sub CopyProperties(Of T As Class)(ByVal source As T, ByVal destination As T)
        ' Copies each public instance property that has both a getter and a setter.
        ' Reference-typed values are assigned as they are, not cloned, and read-only properties
        ' are skipped. Writing into the destination object, instead of replacing it, keeps every
        ' holder of that context reference in step.
        Dim props As System.Reflection.PropertyInfo() = GetType(T).GetProperties(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
        For Each prop As System.Reflection.PropertyInfo In props
            If prop.CanRead AndAlso prop.CanWrite Then
                Dim value As Object = prop.GetValue(source, Nothing)
                prop.SetValue(destination, value, Nothing)
            End If
        Next
    End Sub

End Class
