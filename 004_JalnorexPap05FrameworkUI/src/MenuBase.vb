' Base menu form that turns its menu buttons on or off by permission, runs a menu by its typed
' number, and passes function-key presses on to whatever handles this form's events. On load it
' removes Enter from txtMenuOder's shortcuts and enables or disables every JalnorexMenuButton,
' found at any depth, from one permission check. It may turn F3 into a password-setting key, and
' may ask for a subsystem password on the frmNkyMenu and frmNenMenu menus. Pressing Enter in
' txtMenuOder calls ProcessExec, which clicks the enabled button whose MenuNumber matches. On
' close, menu forms record a last-update time through FwkKomonsakiUtilLogicGW.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data
Imports System.Collections
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

<ClassVersionAttribute("11.0.1")> _
Public Class MenuBase
    Inherits FormBase

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Adding the form to the container before InitializeComponent makes the container dispose this
    ''' form when the container itself is disposed.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        container.Add(Me)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Backs UpdateCheckInfos and starts as an empty collection, so the property is never Nothing
    ''' unless a caller sets it so.
    ''' </summary>
    Private UpdateCheckInfo As New UpdateCheckInfosCollect
    ''' <summary>
    ''' MenuIn is True by default and is set False when the password dialog is cancelled or the load fails.
    ''' </summary>
    Private mMenuIn As Boolean = True
    ''' <summary>
    ''' When not Nothing, SetAccessController uses this instead of fetching the permission data from
    ''' AccessController.
    ''' </summary>
    Private permissionData As FwkHasAllPermissionData = Nothing

    Public Property MenuIn() As Boolean
        Get
            Return Me.mMenuIn
        End Get
        Set(ByVal Value As Boolean)
            Me.mMenuIn = Value
        End Set
    End Property

    ''' <summary>
    ''' Content visibility makes the designer write out the items of the collection, not a new
    ''' collection assigned to the property.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public Property UpdateCheckInfos() As UpdateCheckInfosCollect
        Get
            Return UpdateCheckInfo
        End Get
        Set(ByVal Value As UpdateCheckInfosCollect)
            UpdateCheckInfo = Value
        End Set
    End Property

#Region "【自作関数】"

    Private Sub MenuBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The designer also runs Load; returning here keeps it from reaching UserContext and the
        ' permission services.
        If Me.DesignMode Then Return

        Dim accessControllerGW As New FwkAccessControllerLogicGW
        ' Created on every load, but shown only when the subsystem password check below asks for
        ' it.
        Dim passwordForm As New frmFwkSubSystemPassword

        Try
            '半角英数を有効化するためtxtMenuOderのショートカットから
            'Enterを削除する必要がある
            '半角英数とすると変換などのTab Enter ShitTのキー入力も無効になります。
            Me.txtMenuOder.Shortcuts.Remove(CType(Keys.Enter, Keys))
            Me.txtMenuOder.Shortcuts.Remove(CType(Keys.Enter Or Keys.Shift, Keys))

            ' Runs before any dialog, so the buttons already show the right enabled state if the
            ' password prompt appears over this form.
            SetAccessController(Me)
            '2015/08/11 ステータスバーのメッセージ欄を表示
            Me.staMenu.StatusPanelMessageBord = True
            ' F3 starts disabled with no label; only SetF3FunctionKey turns it back on.
            Me.uclBaseFunction.F3Enabled = False
            Me.uclBaseFunction.F3KeyText = ""

            '20140805 管理者パスワード設定でメンテナンス権限を設定されている場合にのみF3キー有効化する処理ををます
            'インスタンス生成時点では、各AccessControllerに値が設定されていないため、
            '管理者パスワード設定で権限を与えられていてもF3は無効のまま
            '委員所変更メニュー、年度更新メニューのみF3でパスワードをを設定できる
            If Me.FormID.Equals("frmNkyMenu") OrElse Me.FormID.Equals("frmNenMenu") Then
                ' Even with the permission, SetF3FunctionKey can still leave F3 off, depending on
                ' the subsystem's version.
                If accessControllerGW.HasManagementPermission(Me.UserContext, Me.UserContext.User.UserID) Then
                    '管理者パスワードのメンテナンス権限を持っている場合のみパスワード設定が有効になる
                    SetF3FunctionKey()
                End If
            End If

            '委員所変更のメニュー以外の時
            If Not Me.UserContext.Komonsaki.IsKomonsakiChange Then
                ' The password prompt applies only to these two menus and is skipped when the load
                ' follows a komonsaki change.
                If (Me.FormID.Equals("frmNkyMenu") OrElse Me.FormID.Equals("frmNenMenu")) Then
                    'サブシステムパスワード設定
                    If AccessController.Instance.IsSubSystemPassword(Me.UserContext, _
                                                                    Me.UserContext.Komonsaki.KomonsakiID, Me.UserContext.SubSystemID) Then
                        ' Exit Try skips the rest of the block, but Finally still runs; MenuIn
                        ' stays True when the dialog closes with any result other than Cancel.
                        If FormController.Instance.ShowDialog(passwordForm, Me, Nothing) = DialogResult.Cancel Then
                            Me.MenuIn = False
                            Exit Try
                        End If
                    End If
                End If
            Else
                ' The flag is cleared here, so the load after a komonsaki change skips the
                ' password prompt once and the next load asks again.
                Me.UserContext.Komonsaki.IsKomonsakiChange = False
            End If
        Catch oExcep As Exception
            ' Errors are logged and not rethrown. MenuIn becomes False, as when the password
            ' dialog is cancelled.
            Logger.Instance.WriteLine(LogLevel.ERR, oExcep.ToString)
            Me.MenuIn = False
        Finally
            ' Only drops the local references; neither object is disposed here.
            accessControllerGW = Nothing
            passwordForm = Nothing
        End Try

    End Sub

    '2008.01.08 アップデートチェックの項目クラス、コレクションを作成 START
    '----->
    <Serializable()> _
    Public Class UpDataCheckInfo
        ''' <summary>
        ''' Hold the update version, the table to check, the fiscal-year date to judge against, and
        ''' how the fiscal year is taken ('0', '1' or Char.MinValue).
        ''' </summary>
        Dim m_UpdateVersion As String
        Dim m_CheckTableName As String
        Dim m_JudgeJigyoNendo As DateTime
        Dim m_CheckJigyoNendoType As Char

        ''' <summary>
        ''' Leaves m_CheckJigyoNendoType at Char.MinValue, the default Char value, which the
        ''' validation below also accepts.
        ''' </summary>
        Public Sub New()
            '何もしない
        End Sub

        ''' <summary>
        ''' Sets every field, but rejects any type character other than '0', '1' or Char.MinValue;
        ''' for example "2"c throws before the object exists.
        ''' </summary>
        Public Sub New(ByVal in_UpdateVersion As String, _
                       ByVal in_CheckTableName As String, _
                       ByVal in_JudgeJigyoNendo As DateTime, _
                       ByVal in_CheckJigyoNendoType As Char)
            'APバージョン
            m_UpdateVersion = in_UpdateVersion
            'tableName
            m_CheckTableName = in_CheckTableName
            '事業年度
            m_JudgeJigyoNendo = in_JudgeJigyoNendo
            '事業年度取り出し方
            If in_CheckJigyoNendoType = "0"c Or _
               in_CheckJigyoNendoType = "1"c Or _
                in_CheckJigyoNendoType.Equals(Char.MinValue) Then

                m_CheckJigyoNendoType = in_CheckJigyoNendoType
            Else
                ' A plain Exception is thrown, so callers cannot catch this validation failure by
                ' a more specific type.
                Throw New Exception("CheckJigyoNendoTypeは'0'、'1'、空文字のいずれかをセットしてください。")
            End If
        End Sub

        Public Property UpdateVersion() As String
            Get
                UpdateVersion = m_UpdateVersion
            End Get
            Set(ByVal Value As String)
                m_UpdateVersion = Value
            End Set
        End Property

        Public Property CheckTableName() As String
            Get
                CheckTableName = m_CheckTableName
            End Get
            Set(ByVal Value As String)
                m_CheckTableName = Value
            End Set
        End Property

        Public Property JudgeJigyoNendo() As DateTime
            Get
                JudgeJigyoNendo = m_JudgeJigyoNendo
            End Get
            Set(ByVal Value As DateTime)
                m_JudgeJigyoNendo = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter applies the same three-value rule as the constructor, so the rule still holds
        ''' after the object is built.
        ''' </summary>
        Public Property CheckJigyoNendoType() As Char
            Get
                CheckJigyoNendoType = m_CheckJigyoNendoType
            End Get
            Set(ByVal value As Char)
                If value = "0"c Or _
                   value = "1"c Or _
                    value.Equals(Char.MinValue) Then

                    m_CheckJigyoNendoType = value
                Else
                    Throw New Exception("CheckJigyoNendoTypeは'0'、'1'、空文字のいずれかをセットしてください。")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' ArrayList with a typed Add and a typed indexer for the designer's collection editor.
    ''' </summary>
    <Serializable()> _
    Public Class UpdateCheckInfosCollect
        Inherits ArrayList

        Public Sub New()
            MyBase.New()
            '何もしない
        End Sub

        Public Sub Add(ByVal Citem As UpDataCheckInfo)
            MyBase.Add(Citem)
        End Sub

        ''' <summary>
        ''' Takes Object(), so these items are not type-checked here; the Item getter's CType throws
        ''' InvalidCastException for any item that is not an UpDataCheckInfo.
        ''' </summary>
        Public Sub AddRange(ByVal Citem As Object())
            MyBase.AddRange(Citem)
        End Sub

        ''' <summary>
        ''' The Editor attribute lets the designer edit the items with the standard
        ''' CollectionEditor.
        ''' </summary>
        <System.ComponentModel.Editor(GetType(System.ComponentModel.Design.CollectionEditor), _
        GetType(System.Drawing.Design.UITypeEditor)), _
        System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public Default Property Item(ByVal index As Integer) As UpDataCheckInfo
            Get
                Return CType(MyBase.Item(index), UpDataCheckInfo)
            End Get
            Set(ByVal Value As UpDataCheckInfo)
                MyBase.Item(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' An index out of range shows a message box and removes nothing, instead of throwing; with
        ''' Count 3, index 3 or -1 only shows the message.
        ''' </summary>
        Public Sub Remove(ByVal index As Integer)
            If index > Count - 1 Or index < 0 Then
                MessageBox.Show("Index　not　valid!")
            Else
                RemoveAt(index)
            End If
        End Sub
    End Class
    '<-----
    '2008.01.08 終了

#End Region

    '20150408 FS9961 
    Protected Friend Delegate Sub F1KeyDownEventHandler()
    Protected Friend Delegate Sub F2KeyDownEventHandler()
    Protected Friend Delegate Sub F3KeyDownEventHandler()
    Protected Friend Delegate Sub F4KeyDownEventHandler()
    Protected Friend Delegate Sub F5KeyDownEventHandler()
    Protected Friend Delegate Sub F6KeyDownEventHandler()
    Protected Friend Delegate Sub F7KeyDownEventHandler()
    Protected Friend Delegate Sub F8KeyDownEventHandler()
    Protected Friend Delegate Sub F9KeyDownEventHandler()
    Protected Friend Delegate Sub F10KeyDownEventHandler()
    Protected Friend Delegate Sub F11KeyDownEventHandler()
    Protected Friend Delegate Sub F12KeyDownEventHandler()
    ''' <summary>
    ''' Each uclBaseFunction handler below raises the matching event, so code that can reach these
    ''' Protected Friend events can react to F1–F12 without handling uclBaseFunction. F3KeyDown is
    ''' never raised on frmNkyMenu or frmNenMenu.
    ''' </summary>
    Protected Friend Event F1KeyDown As F1KeyDownEventHandler
    Protected Friend Event F2KeyDown As F2KeyDownEventHandler
    Protected Friend Event F3KeyDown As F3KeyDownEventHandler
    Protected Friend Event F4KeyDown As F4KeyDownEventHandler
    Protected Friend Event F5KeyDown As F5KeyDownEventHandler
    Protected Friend Event F6KeyDown As F6KeyDownEventHandler
    Protected Friend Event F7KeyDown As F7KeyDownEventHandler
    Protected Friend Event F8KeyDown As F8KeyDownEventHandler
    Protected Friend Event F9KeyDown As F9KeyDownEventHandler
    Protected Friend Event F10KeyDown As F10KeyDownEventHandler
    Protected Friend Event F11KeyDown As F11KeyDownEventHandler
    Protected Friend Event F12KeyDown As F12KeyDownEventHandler

    Protected Friend Delegate Sub SF1KeyDownEventHandler()
    Protected Friend Delegate Sub SF2KeyDownEventHandler()
    Protected Friend Delegate Sub SF3KeyDownEventHandler()
    Protected Friend Delegate Sub SF4KeyDownEventHandler()
    Protected Friend Delegate Sub SF5KeyDownEventHandler()
    Protected Friend Delegate Sub SF6KeyDownEventHandler()
    Protected Friend Delegate Sub SF7KeyDownEventHandler()
    Protected Friend Delegate Sub SF8KeyDownEventHandler()
    Protected Friend Delegate Sub SF9KeyDownEventHandler()
    Protected Friend Delegate Sub SF10KeyDownEventHandler()
    Protected Friend Delegate Sub SF11KeyDownEventHandler()
    Protected Friend Delegate Sub SF12KeyDownEventHandler()
    ''' <summary>
    ''' Shift+function-key counterparts, each raised unconditionally by its uclBaseFunction handler.
    ''' </summary>
    Protected Friend Event SF1KeyDown As SF1KeyDownEventHandler
    Protected Friend Event SF2KeyDown As SF2KeyDownEventHandler
    Protected Friend Event SF3KeyDown As SF3KeyDownEventHandler
    Protected Friend Event SF4KeyDown As SF4KeyDownEventHandler
    Protected Friend Event SF5KeyDown As SF5KeyDownEventHandler
    Protected Friend Event SF6KeyDown As SF6KeyDownEventHandler
    Protected Friend Event SF7KeyDown As SF7KeyDownEventHandler
    Protected Friend Event SF8KeyDown As SF8KeyDownEventHandler
    Protected Friend Event SF9KeyDown As SF9KeyDownEventHandler
    Protected Friend Event SF10KeyDown As SF10KeyDownEventHandler
    Protected Friend Event SF11KeyDown As SF11KeyDownEventHandler
    Protected Friend Event SF12KeyDown As SF12KeyDownEventHandler


    ''' <summary>
    ''' メニュー用アクセスコントローラ初期化
    ''' </summary>
    ''' <param name="TergetControl">ターゲットコントロール</param>
    ''' <remarks></remarks>
    Protected Sub SetAccessController(ByVal TergetControl As Control)

        ' Builds one request from every menu button under TergetControl, sends it in a single
        ' HasAllPermissionDBLess call, and applies each returned Valid flag to the matching
        ' button's Enabled.
        Dim AllModePermission As FwkHasAllPermissionData

        If permissionData Is Nothing Then
            AllModePermission = AccessController.Instance.GetHasAllPermissionData(Me.UserContext)
        Else
            AllModePermission = permissionData
        End If

        ' The empty collection is filled by SetAccessInfoCollection and then replaced by the
        ' result of the permission check.
        Dim AccessControllerColl As New AccessControllerInfoCollection

        ' Every JalnorexMenuButton is gathered, including nested ones, and sent for one permission
        ' check. Each returned item carries Valid for one button.
        AccessControllerColl = AccessController.Instance.HasAllPermissionDBLess(Me.UserContext, SetAccessInfoCollection(TergetControl, AccessControllerColl), AllModePermission)

        Dim PositionTop As Integer = 0

        ' Only buttons that come back in the result collection are changed; any other button keeps
        ' its designer Enabled state.
        For i As Integer = 0 To AccessControllerColl.Count - 1

            Dim ControlInfo As AccessControllerInfoData = AccessControllerColl.GetAccessControllerInfoData(i)

            ' The ControlID is the button's Name, set in SetAccessInfoCollection, so this lookup
            ' depends on button names finding the same buttons again.
            Dim Button As JalnorexMenuButton = CType(UIUtil.FindControl(TergetControl, ControlInfo.ControlID), JalnorexMenuButton)
            Dim toolTip1 As New ToolTip()
            If ControlInfo.Valid = True Then
                Button.Enabled = True
            Else
                Button.Enabled = False
            End If

        Next

    End Sub

    ''' <summary>
    ''' Depth-first walk that adds one AccessControllerInfoData per JalnorexMenuButton. A
    ''' container's children are visited before the container itself is tested. Every call adds to
    ''' and returns the same collection it was given.
    ''' </summary>
    Private Function SetAccessInfoCollection(ByVal HParent As Control, ByVal AccessColl As AccessControllerInfoCollection) As AccessControllerInfoCollection

        Dim ControlID As String

        For Each ctl As Control In HParent.Controls
            If ctl.HasChildren Then
                AccessColl = SetAccessInfoCollection(ctl, AccessColl)
            End If

            If TypeOf (ctl) Is JalnorexMenuButton Then
                Dim Control As JalnorexMenuButton = DirectCast(ctl, JalnorexMenuButton)
                Dim ACinfo As New AccessControllerInfoData

                ControlID = Control.Name
                ACinfo.ControlID = ControlID
                ' FormID is this form's Name, while ControlID is the button's Name.
                ACinfo.FormID = Me.Name
                ACinfo.FuncID = Control.FunctionID
                ACinfo.IsRemoteEnabled = Control.IsRemoteEnabled
                ACinfo.UseKomonsakiUser = Control.UseKomonsakiUser
                ACinfo.IsCloudEnabled = Control.IsCloudEnabled
                ' SubSystemID and UserID come from the current UserContext, so every entry carries
                ' the same user and subsystem.
                ACinfo.SubSystemID = Me.UserContext.SubSystemID
                ACinfo.UserID = Me.UserContext.User.UserID
                AccessColl.add(ACinfo)
            End If
        Next

        Return AccessColl

    End Function

    ''' <summary>
    ''' 業務メニュー画面を開く
    ''' </summary>
    ''' <param name="nextFormID">呼び出し先の業務メニュー画面のフォームID</param>
    ''' <param name="dataHolder">引き渡したいデータ</param>
    ''' <returns>
    ''' フォームが閉じられるときの状態がキャンセルの場合は False、
    ''' それ以外の場合は True を返します。
    ''' </returns>
    ''' <remarks>
    ''' このメソッドの呼び出しによって、呼び出し元フォームは非表示状態になり、
    ''' 呼び出し先フォームを表示します。 呼び出し先フォームが閉じられるときの状態が
    ''' キャンセルの場合は呼び出し元フォームを表示します。
    ''' また、このメソッドでは、2つ以上のフォームが開かれることはありません。
    ''' </remarks>
    Public Function NextFormOpen( _
            ByVal nextFormID As String, _
            Optional ByVal dataHolder As DataHolder = Nothing) As Boolean

        ' Returns whatever FormController.Open returns.
        Return FormController.Instance.Open(nextFormID, Me, dataHolder)

    End Function

    ''' <summary>
    ''' 処理選択の実行
    ''' </summary>
    ''' <param name="processNo">処理番号</param>
    ''' <returns>処理実行の完了状態</returns>
    ''' <remarks>指定された処理番号のメニューボタンのクリックイベントを呼び出します。</remarks>
    Public Function ProcessExec(ByVal processNo As String) As Boolean
        ' Starts the search at the form itself, so buttons inside nested containers are found too.
        Return MenuClick(Me, processNo)
    End Function

    ''' <summary>
    ''' Depth-first search that clicks the first enabled JalnorexMenuButton whose MenuNumber equals
    ''' processNo padded to two digits, and stops at once. A True from any nested call ends the
    ''' whole search.
    ''' </summary>
    Private Function MenuClick(ByVal HParent As Control, ByVal processNo As String) As Boolean

        Dim MenuNo As String
        Dim JalnorexMenuButton As JalnorexMenuButton

        For Each ctl As Control In HParent.Controls
            If ctl.HasChildren Then
                If MenuClick(ctl, processNo) Then Return True
            End If
            If TypeOf (ctl) Is JalnorexMenuButton Then
                JalnorexMenuButton = DirectCast(ctl, JalnorexMenuButton)
                ' "3" becomes "03" and "12" stays "12"; CInt throws InvalidCastException for text
                ' that is not numeric, such as "ab", and neither this method nor
                ' txtMenuOder_KeyDown catches it.
                MenuNo = Microsoft.VisualBasic.Format(CInt(processNo), "00")
                ' A matching but disabled button does not stop the search; it goes on through the
                ' remaining controls.
                If JalnorexMenuButton.MenuNumber = MenuNo And JalnorexMenuButton.Enabled Then
                    JalnorexMenuButton.PerformClick()
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' 処理番号入力でのEnter押下時にメニューを起動する
    ''' </summary>
    ''' <param name="sender">送り主</param>
    ''' <param name="e">e イベント引数を格納するKeyEventArgs</param>
    ''' <remarks></remarks>
    Private Sub txtMenuOder_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMenuOder.KeyDown

        ' Only Enter triggers the lookup. ProcessExec's result is ignored, so a number with no
        ' enabled button does nothing visible.
        If e.KeyCode = Keys.Enter Then

            If txtMenuOder.Text.Equals("") Then
                Return
            End If
            Me.ProcessExec(txtMenuOder.Text)
        End If

    End Sub


    Private Sub uclBaseFunction_F1KeyDown() Handles uclBaseFunction.F1KeyDown

        RaiseEvent F1KeyDown()

    End Sub

    Private Sub uclBaseFunction_F2KeyDown() Handles uclBaseFunction.F2KeyDown

        RaiseEvent F2KeyDown()

    End Sub
    ''' <summary>
    ''' F3イベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F3KeyDown() Handles uclBaseFunction.F3KeyDown
        Try
            ' On the two menus that can hold a subsystem password, F3 opens the password-setting
            ' form; that form is created by type name from Common.UI.dll. Every other menu raises
            ' F3KeyDown instead. Errors from either path are logged and not rethrown.
            If Me.FormID.Equals("frmNkyMenu") _
                OrElse Me.FormID.Equals("frmNenMenu") Then
                Dim sForm As FormBase = CType(InstanceUtil.CreateInstance("Common.UI.dll", _
                                                                          "frmCmmSubsystemPasswordSetti"), FormBase)
                FormController.Instance.ShowDialog(sForm, Me, Nothing)
            Else
                RaiseEvent F3KeyDown()
            End If
        Catch oExcep As Exception
            Logger.Instance.WriteLine(LogLevel.ERR, oExcep.ToString)
        End Try
    End Sub

    Private Sub uclBaseFunction_F4KeyDown() Handles uclBaseFunction.F4KeyDown

        RaiseEvent F4KeyDown()

    End Sub

    Private Sub uclBaseFunction_F5KeyDown() Handles uclBaseFunction.F5KeyDown

        RaiseEvent F5KeyDown()

    End Sub

    Private Sub uclBaseFunction_F6KeyDown() Handles uclBaseFunction.F6KeyDown

        RaiseEvent F6KeyDown()

    End Sub

    Private Sub uclBaseFunction_F7KeyDown() Handles uclBaseFunction.F7KeyDown

        RaiseEvent F7KeyDown()

    End Sub

    Private Sub uclBaseFunction_F8KeyDown() Handles uclBaseFunction.F8KeyDown

        RaiseEvent F8KeyDown()

    End Sub

    Private Sub uclBaseFunction_F9KeyDown() Handles uclBaseFunction.F9KeyDown

        RaiseEvent F9KeyDown()

    End Sub

    Private Sub uclBaseFunction_F10KeyDown() Handles uclBaseFunction.F10KeyDown

        RaiseEvent F10KeyDown()

    End Sub

    Private Sub uclBaseFunction_F11KeyDown() Handles uclBaseFunction.F11KeyDown

        RaiseEvent F11KeyDown()

    End Sub

    Private Sub uclBaseFunction_F12KeyDown() Handles uclBaseFunction.F12KeyDown

        RaiseEvent F12KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF1KeyDown() Handles uclBaseFunction.SF1KeyDown

        RaiseEvent SF1KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF2KeyDown() Handles uclBaseFunction.SF2KeyDown

        RaiseEvent SF2KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF3KeyDown() Handles uclBaseFunction.SF3KeyDown

        RaiseEvent SF3KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF4KeyDown() Handles uclBaseFunction.SF4KeyDown

        RaiseEvent SF4KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF5KeyDown() Handles uclBaseFunction.SF5KeyDown

        RaiseEvent SF5KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF6KeyDown() Handles uclBaseFunction.SF6KeyDown

        RaiseEvent SF6KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF7KeyDown() Handles uclBaseFunction.SF7KeyDown

        RaiseEvent SF7KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF8KeyDown() Handles uclBaseFunction.SF8KeyDown

        RaiseEvent SF8KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF9KeyDown() Handles uclBaseFunction.SF9KeyDown

        RaiseEvent SF9KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF10KeyDown() Handles uclBaseFunction.SF10KeyDown

        RaiseEvent SF10KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF11KeyDown() Handles uclBaseFunction.SF11KeyDown

        RaiseEvent SF11KeyDown()

    End Sub

    Private Sub uclBaseFunction_SF12KeyDown() Handles uclBaseFunction.SF12KeyDown

        RaiseEvent SF12KeyDown()

    End Sub

    ''' <summary>
    ''' Runs every time the form becomes active again, for example after a child form closes, so the
    ''' number box is empty and ready for input.
    ''' </summary>
    Private Sub MenuBase_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        txtMenuOder.Text = ""
        txtMenuOder.Focus()

    End Sub

    Private Sub MenuBase_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Dim MenuFormID As String
        ' For SubSystemID "Nky" this gives "frmNkyMenu". StartsWith also matches longer IDs that
        ' begin that way, and "frmZaiFwMenu" is accepted on its own.
        MenuFormID = "frm" & Me.UserContext.SubSystemID & "Menu"
        Dim komonGW As New FwkKomonsakiUtilLogicGW()
        Dim RetSetShoriKbn As Integer

        If (Me.FormID.StartsWith(MenuFormID) Or Me.FormID = "frmZaiFwMenu") Then
            ' Records the last update time for the current komonsaki's NaibuID and the subsystem;
            ' the returned value is only stored in the local.
            RetSetShoriKbn = komonGW.SetShoriKbnLastUpdateTime(Me.UserContext, _
                                                                  Me.UserContext.Komonsaki.NaibuID, _
                                                                  Me.UserContext.SubSystemID)
        End If

    End Sub

    Public Sub ClearText()
        Me.txtMenuOder.Text = ""
    End Sub

    ''' <summary>
    ''' F3キーのテキストを設定するメソッドです
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetF3FunctionKey()
        ' Called from Load only on frmNkyMenu or frmNenMenu, and only for users with management
        ' permission; subsystems other than "Nky" and "Nen" leave F3 off.
        Dim isFunctionKey As Boolean = False
        Select Case Me.UserContext.SubSystemID
            Case "Nky"
                Dim versionGW As FwkVersionControlLogicGW = New FwkVersionControlLogicGW()
                Dim vcollect As VersionControlDataCollection = versionGW.GetSubSystemVersionHistory(Me.UserContext, Me.UserContext.SubSystemID)
                If vcollect IsNot Nothing Then
                    ' For a maximum revision of "25.1.0", the first part 25 is above 24 and F3 is
                    ' enabled; for "24.9", the 24 is not, so F3 stays off. Nothing happens when no
                    ' version history is returned.
                    Dim revisionParts As String() = Split(vcollect.MaxVersionData.Revision, ".")
                    If 24 < NullReplace.NInt(revisionParts.GetValue(0)) Then
                        isFunctionKey = True
                    End If
                End If
            Case "Nen"
                '2014年度以降は新様式対応
                If Me.UserContext.SubSystemVersion >= 2014 Then
                    isFunctionKey = True
                End If
        End Select

        If isFunctionKey Then
            Me.uclBaseFunction.F3Enabled = True
            ' vbCrLf splits the key label onto two lines.
            Me.uclBaseFunction.F3KeyText = "ﾊﾟｽﾜｰﾄﾞ" & vbCrLf & "設　定"
        End If
    End Sub


    ''' <summary>
    ''' Unlike MenuBase_Activated, this moves focus without clearing the text already typed.
    ''' </summary>
    Public Sub SetMenuOrderFocus()

        Me.txtMenuOder.Select()

    End Sub

End Class
