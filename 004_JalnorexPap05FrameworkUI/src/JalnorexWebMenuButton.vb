' A button control that opens a drop-down web menu with user-lounge help pages, a side-menu reopen
' item, a notification-form item and a remote-survey item. On load it shows, hides or disables
' items based on remote or cloud mode, whether the user is a client user, and the group kind. It
' reads these from the user context of the hosting FormBase. Lounge and remote-survey clicks build
' a menu key and resolve it to a web context through YurikagoUtil before opening the page. Both
' UserContext and every handler depend on ParentFormBase, so the control must sit on a
' FormBase-derived form before any event runs.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.ComponentModel

''' <summary>
''' The constants map the current subsystem ID to a package name, which becomes the suffix on the
''' lounge menu keys sent to YurikagoUtil.
''' </summary>
Public Class JalnorexWebMenuButton

#Region "定数"

    ''' <summary>
    ''' 税務
    ''' </summary>
    Private Const SubSystemIdDss As String = "Dss"
    ''' <summary>
    ''' 顧問先グループ調査系
    ''' </summary>
    Private Const SubSystemIdGsk As String = "Gsk"
    ''' <summary>
    ''' 源泉徴収後
    ''' </summary>
    Private Const SubSystemIdHcs As String = "Hcs"
    ''' <summary>
    ''' 法人後
    ''' </summary>
    Private Const SubSystemIdHts As String = "Hts"
    ''' <summary>
    ''' 法人後
    ''' </summary>
    Private Const SubSystemIdHtt As String = "Htt"
    ''' <summary>
    ''' 顧問先事業所系
    ''' </summary>
    Private Const SubSystemIdJgs As String = "Jgs"
    ''' <summary>
    ''' ＦＡＳ顧問先個人
    ''' </summary>
    Private Const SubSystemIdKkt As String = "Kkt"
    ''' <summary>
    ''' 顧問先個人
    ''' </summary>
    Private Const SubSystemIdKoj As String = "Koj"
    ''' <summary>
    ''' 顧問先
    ''' </summary>
    Private Const SubSystemIdKus As String = "Kus"
    ''' <summary>
    ''' ネック年調
    ''' </summary>
    Private Const SubSystemIdNen As String = "Nen"
    ''' <summary>
    ''' 給与後
    ''' </summary>
    Private Const SubSystemIdNky As String = "Nky"
    ''' <summary>
    ''' 診療報酬後
    ''' </summary>
    Private Const SubSystemIdShz As String = "Shz"
    ''' <summary>
    ''' 財務後
    ''' </summary>
    Private Const SubSystemIdZai As String = "Zai"
    ''' <summary>
    ''' 社保後
    ''' </summary>
    Private Const SubSystemIdSzk As String = "Szk"

    'パッケージ
    ''' <summary>
    ''' 税務
    ''' </summary>
    ''' <remarks>貼付場所：Form上分岐不要</remarks>
    Private Const PackageNameDss As String = "Dss"
    ''' <summary>
    ''' 法人
    ''' </summary>
    ''' <remarks>貼付場所：各サブ（財務後、法人後、顧問先事業所、診療後、FAS顧問先個人）のForm上</remarks>
    Private Const PackageNameHojin As String = "Hojin"
    ''' <summary>
    ''' 個人
    ''' </summary>
    ''' <remarks>貼付場所：各サブ（顧問先、診療後、顧問先個人）のForm上</remarks>
    Private Const PackageNameKojin As String = "Kojin"
    ''' <summary>
    ''' 給与
    ''' </summary>
    ''' <remarks>貼付場所：Form上分岐不要</remarks>
    Private Const PackageNameKyuyo As String = "Kyuyo"
    ''' <summary>
    ''' ネック年調
    ''' </summary>
    ''' <remarks>貼付場所：Form上分岐不要</remarks>
    Private Const PackageNameNencho As String = "Nencho"
    ''' <summary>
    ''' 財務
    ''' </summary>
    ''' <remarks>貼付場所：Form上分岐不要</remarks>
    Private Const PackageNameZaimu As String = "Zaimu"
    ''' <summary>
    ''' 社保
    ''' </summary>
    ''' <remarks>貼付場所：Form上分岐不要</remarks>
    Private Const PackageNameSozoku As String = "Sozoku"


    'メニューアイテム
    ''' <summary>
    ''' ユーザーラウンジ
    ''' </summary>
    ''' <remarks>ユーザーラウンジトップ画面表示</remarks>
    Private Const MenuItemLounge As String = "Lounge"
    ''' <summary>
    ''' ユーザーラウンジ よくある質問
    ''' </summary>
    Private Const MenuItemLoungeFAQ As String = "LoungeFAQ"
    ''' <summary>
    ''' ユーザーラウンジ ワンポイントアドバイス
    ''' </summary>
    Private Const MenuItemLoungeOnePoint As String = "LoungeOnePoint"
    ''' <summary>
    ''' ユーザーラウンジ 動画マニュアル 基本操作編
    ''' </summary>
    Private Const MenuItemLoungeVideoKihon As String = "LoungeVideoKihon"
    ''' <summary>
    ''' ユーザーラウンジ 動画マニュアル 改正・リリース編
    ''' </summary>
    Private Const MenuItemLoungeVideoKaisei As String = "LoungeVideoKaisei"
    ''' <summary>
    ''' ユーザーラウンジ 動画マニュアル 便利機能・活用編
    ''' </summary>
    Private Const MenuItemLoungeVideoBenri As String = "LoungeVideoBenri"
    ''' <summary>
    ''' ユーザーラウンジ 動画マニュアル その他編
    ''' </summary>
    Private Const MenuItemLoungeVideoEtc As String = "LoungeVideoEtc"
    ''' <summary>
    ''' ユーザーラウンジ テクニカルセンターニュース
    ''' </summary>
    Private Const MenuItemLoungeTecNews As String = "LoungeTecNews"
    ''' <summary>
    ''' 顧問先アイコンダブルクリック時の顧問先選択BOX
    ''' </summary>
    ''' <remarks>本来のwebMenu定義と関係ないメニュー</remarks>
    Private Const MenuItemKomonsakiBox As String = "KomonsakiBox"
    ''' <summary>
    ''' リモート調査
    ''' </summary>
    Private Const MenuItemRemoteChousa As String = "RemoteChousa"
#End Region

#Region "フィールド"
    ''' <summary>
    ''' Starts True to match the DefaultValue(True) attribute, so the designer writes the property
    ''' only when it is set to False.
    ''' </summary>
    Private m_IsSelectedKomon As Boolean = True
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' 顧問先が選択されたかを取得または設定します。
    ''' </summary>
    <Category("Jalnorex")> _
    <Description("顧問先が選択されたかを取得 または設定します。")> _
    <DefaultValue(True)> _
    Public Property IsSelectedKomon() As Boolean
        Get
            Return m_IsSelectedKomon
        End Get
        Set(ByVal value As Boolean)
            m_IsSelectedKomon = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until the control is parented to a form; a parent that is not a FormBase
    ''' makes CType throw InvalidCastException.
    ''' </summary>
    Private ReadOnly Property ParentFormBase() As FormBase
        Get
            If Me.ParentForm IsNot Nothing Then
                Return CType(Me.ParentForm, FormBase)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no parent form, and callers dereference the result without
    ''' checking.
    ''' </summary>
    Private ReadOnly Property UserContext() As UserContextData
        Get
            If ParentFormBase IsNot Nothing Then
                Return ParentFormBase.UserContext
            End If
            Return Nothing
        End Get
    End Property
#End Region


#Region "メソッド"

    ''' <summary>
    ''' Later blocks override earlier ones, so their order decides the final state. For example, on
    ''' a client-type system in cloud mode with GroupKbn "1", the first block hides the lounge items
    ''' and the third hides the notification form. The last block then shows the lounge items again,
    ''' all except TecNews.
    ''' </summary>
    Private Sub JalnorexWebMenuButton_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' At design time there is no parent user context, so all visibility logic is skipped.
        If DesignMode Then
            Return
        End If
        Try

            'リモート調査で、かつ顧問先でのログイン時は無効にする
            If AccessController.Instance.isRemote() AndAlso UserContext.User.IsKomonsakiUser = True Then
                Me.Enabled = False
            End If

            '顧問先系システム選択時は非表示
            If AccessController.Instance.IsKomonsakiSystem(UserContext) Then
                sepLoungeOver.Visible = False
                mnuItemLounge.Visible = False
                mnuItemLoungeFAQ.Visible = False
                mnuItemLoungeOnePoint.Visible = False
                mnuItemLoungeTecNews.Visible = False
                mnuItemLoungeVideo.Visible = False
            End If

            'クラウド
            '親のみ、届出フォームの非表示
            If AccessController.Instance.isCloud() AndAlso UserContext.User.GroupKbn = "1" Then
                sepTodokedeOver.Visible = False
                mnuItemTodokede.Visible = False
            End If

            'クラウド
            '途中ログイン中の顧問先ユーザ（ゆりかご）時は非表示
            If AccessController.Instance.isCloud() AndAlso UserContext.User.IsKomonsakiUser Then
                sepTodokedeOver.Visible = False
                mnuItemTodokede.Visible = False

                sepLoungeOver.Visible = False
                mnuItemLounge.Visible = True
                mnuItemLoungeFAQ.Visible = True
                mnuItemLoungeOnePoint.Visible = True
                mnuItemLoungeTecNews.Visible = False
                mnuItemLoungeVideo.Visible = True
            End If

            'クラウド（ユーザーラウンジのサブメニュー表示をする）
            '親のみ、ユーザーラウンジサブメニュー
            If AccessController.Instance.isCloud() AndAlso UserContext.User.GroupKbn = "1" Then
                sepLoungeOver.Visible = True
                mnuItemLounge.Visible = True
                mnuItemLoungeFAQ.Visible = True
                mnuItemLoungeOnePoint.Visible = True
                mnuItemLoungeTecNews.Visible = False
                mnuItemLoungeVideo.Visible = True
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnWebMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWebMenu.Click
        ' Cursor.Position is in screen coordinates, so it is converted to this control's
        ' coordinates before the menu is shown relative to Me.
        mnuWeb.Show(Me, PointToClient(Cursor.Position))
    End Sub

    Private Sub mnuItemSideMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemSideMenu.Click
        'サイドメニュー再表示処理
        SideMenuController.OpenSideMenu(UserContext, True)
    End Sub

    ''' <summary>
    ''' The in-app form opens only when a client is selected and the user's login setting allows the
    ''' application-form feature. Otherwise the work goes to YurikagoUtil.ShowTodokede.
    ''' </summary>
    Private Sub mnuItemTodokede_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemTodokede.Click
        Dim _gw As New ServiceGateway.FwkYurikagoLogicGW()
        '申請書の業務が利用可能な場合はフォームを起動(CADUXに対応するため)
        If (IsSelectedKomon = True) AndAlso _gw.GetLoginSetting(UserContext, UserContext.User.UserID).YurikagoMemberSetting = FwkConst.YurikagoMember.UsageShinseisho Then
            '申請書の業務が利用可能な場合はフォームを起動
            If ParentFormBase.IsModalDialog Then
                Dim _assemblyName As String = "Common.UI.dll"
                Dim _className As String = "frmCmmTodokedeRenkei"
                Dim _form As FormBase
                Dim _uiPath As String = PathInfo.GetUIAssemblyPath(False)
                _form = CType(InstanceUtil.CreateInstance(_assemblyName, _className, New Object() {}), FormBase)
                If _form Is Nothing Then
                    ' CreateInstance returning Nothing means the class could not be loaded, and
                    ' this is raised as an operation error.
                    Throw New Pap05InvalidOperationException("クラス名 : " & _className & " が見つかりませんでした。")
                End If
                FormController.Instance.ShowDialog(_form, CType(ParentForm, FormBase), Nothing)
                _form.Dispose()
            Else
                FormController.Instance.OpenAppend("frmCmmTodokedeRenkei", ParentFormBase, Nothing)
            End If
        Else
            '首都圏ゆりかごで表示する処理
            Dim _util As New YurikagoUtil
            _util.ShowTodokede(UserContext, UserContext.User.UserID, ParentFormBase)
        End If


    End Sub

    ''' <summary>
    ''' One handler serves every lounge item and the remote-survey item. Every request goes to the
    ''' same site kind (Hiroba) and site ID, and only the menu key changes.
    ''' </summary>
    Private Sub mnuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemLoungeTecNews.Click, mnuItemLoungeVideoEtc.Click, mnuItemLoungeVideoKihon.Click, mnuItemLoungeVideoKaisei.Click, mnuItemLoungeVideoBenri.Click, mnuItemLoungeFAQ.Click, mnuItemLoungeOnePoint.Click, mnuItemLounge.Click, mnuItemRemoteChousa.Click
        Dim _siteShurui As YurikagoUtil.siteShuruiEnum = YurikagoUtil.siteShuruiEnum.Hiroba
        Dim _siteId As String = "HirobaWebMenu"
        Dim _menuName As String

        _menuName = GetSelectMenuName(sender)

        ' Lounge, TecNews and RemoteChousa use their bare key; every other item gets the package
        ' suffix. For example, FAQ with subsystem "Zai" gives "LoungeFAQZaimu", and VideoKihon
        ' with "Koj" gives "LoungeVideoKihonKojin". An unmatched subsystem adds an empty suffix.
        If sender IsNot mnuItemLounge AndAlso sender IsNot mnuItemLoungeTecNews AndAlso sender IsNot mnuItemRemoteChousa Then
            _menuName &= GetPackageName()
        End If
        Dim _yurikagoUtil As New YurikagoUtil

        Try
            ' Only the context lookup and the page opening are inside the Try, so failures here
            ' show a generic URL-retrieval error. Without an internet connection, the message
            ' "Cmm_Err_Internet" is shown instead.
            Dim _contextData As WebMenuContextData = _yurikagoUtil.GetWebMenuContext(UserContext, _siteShurui, _siteId, _menuName)

            '■首都圏ゆりかご起動
            If _contextData.IsInternetConnect Then
                _yurikagoUtil.ShowWeb(_contextData, _siteShurui)
            Else
                UIUtil.ShowMessage(UserContext, "Cmm_Err_Internet", "", "", "", "", "", "")
            End If
        Catch ex As Exception
            UIUtil.ShowErrorMessage("URL情報を取得する際にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    ''' <summary>
    ''' Select Case True compares references in order and takes the first match. A sender that is
    ''' not one of the listed items returns an empty string.
    ''' </summary>
    Private Function GetSelectMenuName(ByVal mnuItem As Object) As String
        Dim _menuName As String = String.Empty

        Select Case True
            Case mnuItem Is mnuItemLounge
                _menuName = MenuItemLounge
            Case mnuItem Is mnuItemLoungeFAQ
                _menuName = MenuItemLoungeFAQ
            Case mnuItem Is mnuItemLoungeOnePoint
                _menuName = MenuItemLoungeOnePoint
            Case mnuItem Is mnuItemLoungeVideoKihon
                _menuName = MenuItemLoungeVideoKihon
            Case mnuItem Is mnuItemLoungeVideoKaisei
                _menuName = MenuItemLoungeVideoKaisei
            Case mnuItem Is mnuItemLoungeVideoBenri
                _menuName = MenuItemLoungeVideoBenri
            Case mnuItem Is mnuItemLoungeVideoEtc
                _menuName = MenuItemLoungeVideoEtc
            Case mnuItem Is mnuItemLoungeTecNews
                _menuName = MenuItemLoungeTecNews
            Case mnuItem Is mnuItemRemoteChousa
                _menuName = MenuItemRemoteChousa
        End Select

        Return _menuName
    End Function

    '■パッケージ名を返す(一覧は上部)
    Private Function GetPackageName() As String
        ' Maps UserContext.SubSystemID by exact, case-sensitive string match. Several subsystems
        ' share a package: Kus, Jgs, Htt and Hts give Hojin, and Nen and Hcs give Nencho. Any ID
        ' not listed returns an empty string.
        Dim _packageName As String = String.Empty

        Dim _subsystem As String = UserContext.SubSystemID
        Select Case _subsystem
            Case SubSystemIdZai
                _packageName = PackageNameZaimu
            Case SubSystemIdKus, SubSystemIdJgs, SubSystemIdHtt, SubSystemIdHts
                _packageName = PackageNameHojin
            Case SubSystemIdShz, SubSystemIdGsk
                ' Shz and Gsk depend on the selected client. Kubun 1 gives Kojin and any other
                ' value gives Hojin, so "Gsk" with Kubun 2 yields "Hojin".
                If UserContext.Komonsaki.Kubun = 1 Then
                    _packageName = PackageNameKojin
                Else
                    _packageName = PackageNameHojin
                End If
            Case SubSystemIdKoj, SubSystemIdKkt
                _packageName = PackageNameKojin
            Case SubSystemIdNen, SubSystemIdHcs
                _packageName = PackageNameNencho
            Case SubSystemIdNky
                _packageName = PackageNameKyuyo
            Case SubSystemIdDss
                _packageName = PackageNameDss
            Case SubSystemIdSzk
                _packageName = PackageNameSozoku

        End Select

        Return _packageName
    End Function

    Private Sub mnuWeb_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuWeb.Opening
        ' Runs only on the first opening, because AutoSize is switched off here. From then on the
        ' menu keeps the auto-computed size with one extra pixel of height.
        If mnuWeb.AutoSize Then
            mnuWeb.AutoSize = False
            mnuWeb.Size = New Size(mnuWeb.Width, mnuWeb.Height + 1)
        End If
    End Sub

#End Region


End Class
