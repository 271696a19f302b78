' Shows a tree of nodes beside a scrolling panel, and for the selected node shows a page control
' whose type name comes from the node's comma-separated Tag. Any selection (click, move buttons,
' F2/F3 or CreateInstance) runs treBase_BeforeSelect. It checks whether the current page may be
' left, then creates or reuses the target page in pnlBaseApp. It evicts the least recently shown
' page past MaxInstancePage and places the icon buttons listed for that page. NodeInfoCollection
' mirrors the tree in pre-order for navigation and check-state lookups. Load must run before
' CreateInstance, which loads saved check states; Closing saves them.
Imports Jalnorex.Pap05.Framework.Library
Imports System.ComponentModel
Imports System.Reflection

Public Class TreeInputBase2
    Inherits FormBase

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        CType(Me.chkBaseMoveItem, System.Windows.Forms.Control).Visible = False
    End Sub

#Region "デリゲート"

    ''' <summary>
    ''' Handlers receive the tree's own BeforeSelect arguments, so setting Cancel in a handler keeps
    ''' the current page and restores the previous active node.
    ''' </summary>
    Public Delegate Sub PageBeforeSelectedEventHandler(ByVal e As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs)

#End Region

#Region "属性"

    ''' <summary>
    ''' Raised from treBase_BeforeSelect only after the current page's own PageBeforeSelect check
    ''' passes, and only once a real page (not the initial placeholder) is current.
    ''' </summary>
    Public Event PageBeforeSelected As PageBeforeSelectedEventHandler

    Protected m_UseFixedArea As Boolean = False
    ''' <summary>
    ''' When True, navigation skips unchecked nodes, check states feed NodeInfoCollection, and
    ''' states are loaded and saved for the user; when False every NodeInfo.CheckState stays False.
    ''' </summary>
    Protected m_UseCheckNode As Boolean = True
    Protected m_MaxInstancePage As Integer = 0
    ''' <summary>
    ''' Flat pre-order list of NodeInfo for every node in treBase, rebuilt by MakeNodeInfoCollection
    ''' and kept in sync with user checks by treBase_AfterCheck.
    ''' </summary>
    Private NodeInfoCollection As New ArrayList
    ''' <summary>
    ''' PageInstanceInfo entries for each page currently held in pnlBaseApp, with the time each was
    ''' last shown, used to pick the page to evict.
    ''' </summary>
    Private PageCollection As New ArrayList
    ''' <summary>
    ''' Starts as a bare TreePageBase2 placeholder so the name and type checks in
    ''' treBase_BeforeSelect work before any real page exists.
    ''' </summary>
    Private nowUclInstance As New TreePageBase2
    ''' <summary>
    ''' Created and shown in Load and closed by CreateInstance's Finally block, so CreateInstance
    ''' must not run before Load.
    ''' </summary>
    Private PrgFrm As JalnorexProgressDialog
    ''' <summary>
    ''' Re-entrancy guard: while a selection is being processed, any nested BeforeSelect caused by
    ''' setting ActiveNode is cancelled.
    ''' </summary>
    Private IsActiveState As Boolean = False
    Private m_KeepCheckState As Boolean = True
    Private m_IsExpansion As Boolean = False
    Private m_PanelUser1Visible As Boolean = False
    Private m_PanelUser2Visible As Boolean = False
    ''' <summary>
    ''' Icon buttons created per page; stays Nothing until Load, and is only read after m_Node is
    ''' set, which happens after Load.
    ''' </summary>
    Private contTable As List(Of ContInfo) = Nothing
    ''' <summary>
    ''' Page name whose icon buttons are currently shown; empty means Resize and splitter moves have
    ''' no icons to reposition.
    ''' </summary>
    Private m_Node As String = ""


    Protected Friend Event F1KeyDown()
    Protected Friend Event F2KeyDown()
    Protected Friend Event F3KeyDown()
    Protected Friend Event F4KeyDown()
    Protected Friend Event F5KeyDown()
    Protected Friend Event F6KeyDown()
    Protected Friend Event F7KeyDown()
    Protected Friend Event F8KeyDown()
    Protected Friend Event F9KeyDown()
    Protected Friend Event F10KeyDown()
    Protected Friend Event F11KeyDown()
    Protected Friend Event F12KeyDown()
    Protected Friend Event SF1KeyDown()
    Protected Friend Event SF2KeyDown()
    Protected Friend Event SF3KeyDown()
    Protected Friend Event SF4KeyDown()
    Protected Friend Event SF5KeyDown()
    Protected Friend Event SF6KeyDown()
    Protected Friend Event SF7KeyDown()
    Protected Friend Event SF8KeyDown()
    Protected Friend Event SF9KeyDown()
    Protected Friend Event SF10KeyDown()
    Protected Friend Event SF11KeyDown()
    Protected Friend Event SF12KeyDown()
    Protected Friend Event Click_btnBaseMoveNext()
    Protected Friend Event Click_btnBaseMovePrevious()

    Private IsShokaiFlg As Boolean = True

#End Region

#Region "フォームコントロールプロパティ"

    <Category("Jalnorex")> _
    <Description( _
        "チェックが付いているノードのみ移動する場合はTrue、全てのノードを移動する場合はFalse。")> _
    <DefaultValue(True)> _
    Public Property UseCheckNode() As Boolean
        Get
            Return m_UseCheckNode
        End Get
        Set(ByVal Value As Boolean)
            ' Changing this does not rebuild NodeInfoCollection; the new value is applied the next
            ' time MakeNodeInfoCollection runs.
            m_UseCheckNode = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Jalnorex")> _
    <Description( _
        "固定領域を使用する場合はTrue、使用しない場合はFalse。")> _
    <DefaultValue(False)> _
    Public Property UseFixedArea() As Boolean
        Get
            Return m_UseFixedArea
        End Get
        Set(ByVal Value As Boolean)
            m_UseFixedArea = Value
            ' The fixed area is shown or hidden purely by height: 80 pixels when used, 0 when not.
            If m_UseFixedArea Then
                pnlBaseFixedArea.Height = 80
            Else
                pnlBaseFixedArea.Height = 0
            End If

            Me.Invalidate()
        End Set
    End Property

    <Category("Jalnorex"), [Description]("現在のページのインスタンスを公開するプロパティ"), Browsable(False)> _
    Public ReadOnly Property CurrentPage() As TreePageBase2
        Get
            ' Before the first selection this returns the placeholder TreePageBase2 instance, not
            ' a page created from a node Tag.
            Return nowUclInstance
        End Get
    End Property

    <Category("Jalnorex")> _
    <Description( _
        "ページの同時インスタンス数の最大値を指定します。0の場合は無制限。")> _
    <DefaultValue(0)> _
    Public Property MaxInstancePage() As Integer
        Get
            Return m_MaxInstancePage
        End Get
        Set(ByVal Value As Integer)
            ' Only read in treBase_BeforeSelect, so a lower value takes effect at the next
            ' selection, evicting at most one page each time.
            m_MaxInstancePage = Value
        End Set
    End Property

    <Description("画面の拡大を行うかを設定します")> _
    <DefaultValue(False)> _
    Public Property IsExpansion() As Boolean
        Get
            Return m_IsExpansion
        End Get
        Set(ByVal Value As Boolean)
            m_IsExpansion = Value
        End Set
    End Property

    <Category("Jalnorex")> _
    <Description( _
    "ユーザ領域１を使用する場合はTrue、使用しない場合はFalse。")> _
    <DefaultValue(False)> _
    Public Property PanelUser1Visible() As Boolean
        Get
            Return m_PanelUser1Visible
        End Get
        Set(ByVal Value As Boolean)
            m_PanelUser1Visible = Value
            ' The user area is collapsed to height 0 instead of being hidden, so layout docking
            ' around it stays in place.
            If Value Then
                pnlBaseUser1.Height = 32
            Else
                pnlBaseUser1.Height = 0
            End If
        End Set
    End Property

    <Category("Jalnorex")> _
    <Description( _
    "ユーザ領域２を使用する場合はTrue、使用しない場合はFalse。")> _
    <DefaultValue(False)> _
    Public Property PanelUser2Visible() As Boolean
        Get
            Return m_PanelUser2Visible
        End Get
        Set(ByVal Value As Boolean)
            m_PanelUser2Visible = Value
            If Value Then
                pnlBaseUser2.Height = 32
            Else
                pnlBaseUser2.Height = 0
            End If
        End Set
    End Property

    <Category("Jalnorex")> _
    <DefaultValue("True")> _
    <Description( _
        "Treeのチェック状態を保存するかを指定します。")> _
    Public Property KeepCheckState() As Boolean
        Get
            Return m_KeepCheckState
        End Get
        Set(ByVal Value As Boolean)
            ' Saving on Closing and loading in CreateInstance both also require UseCheckNode to be
            ' True.
            m_KeepCheckState = Value
        End Set
    End Property

#End Region

#Region "フォームコントロールイベント"

    Private Sub TreeInputBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'デザインモードの場合はすぐに終了
        If Me.DesignMode Then Return

        'デフォルトのSF2キーアクションを無効にする
        Me.treBase.KeyActionMappings.Clear()

        ' A missing setting counts as "N"; any stored value is trimmed and upper-cased, so " y "
        ' also turns expansion on.
        Dim UISizeDemo As String = RegUtil.GetSettingString("UISizeDemo", Nothing)
        If UISizeDemo Is Nothing Then UISizeDemo = "N" Else UISizeDemo = UISizeDemo.Trim().ToUpper()
        If m_IsExpansion OrElse UISizeDemo = "Y" Then

            'コントロールのサイズを１．５倍にする
            'タブオーダーも自動設定する
            SizeChangeController.FormExpansion(Me, Me.UserContext, False)

            ' Window resizing after expansion is skipped for modal dialogs and for forms that do
            ' not keep their size.
            If Me.KeepSize AndAlso Not Me.IsModalDialog Then
                AdjustWindowSize(Me)
            End If
        End If

        PrgFrm = New JalnorexProgressDialog()
        PrgFrm.Title = "インフォメーション"
        PrgFrm.Message = vbCrLf & "画面を表示します。しばらくお待ちください．．．"
        PrgFrm.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
        PrgFrm.TextVisible = True
        PrgFrm.Show()
        ' Progress is stepped from 20 here up to 99 in CreateInstance; the dialog stays open until
        ' CreateInstance closes it.
        PrgFrm.Value = 20
        ' The icon table is created only here, outside design mode, so icon code must only run
        ' after Load.
        contTable = New List(Of ContInfo)()
    End Sub

    ''' <summary>
    ''' Call after the tree has been filled: it applies saved check states, rebuilds
    ''' NodeInfoCollection and selects a first node, whose selection loads the first page.
    ''' </summary>
    Protected Sub CreateInstance()
        Dim firstNodeKey As String
        Try
            PrgFrm.Value = 40
            ' With no nodes nothing is selected, but Finally still closes the progress dialog.
            If treBase.GetNodeCount(True) = 0 Then
                Return
            End If
            If m_KeepCheckState Then RefreshNodeState()
            PrgFrm.Value = 50

            'ＣＩＦの初期フォーム
            '処理順はノードに表示された順です。
            MakeNodeInfoCollection(treBase.Nodes)
            ' With UseCheckNode on, the first checked node in pre-order is chosen, e.g. with A, B
            ' (checked), C the start page is B's.
            For Each nodeItem As NodeInfo In NodeInfoCollection
                If m_UseCheckNode AndAlso nodeItem.CheckState Then
                    firstNodeKey = nodeItem.NodeKey
                    Exit For
                End If
            Next
            PrgFrm.Value = 60
            ' Fallback when no node is checked or UseCheckNode is off: the first node in pre-order
            ' that has a Tag, since untagged nodes show no page.
            If firstNodeKey = "" Then
                '先頭のキーを持ってくる
                For Each nodeItem As NodeInfo In NodeInfoCollection
                    If treBase.GetNodeByKey(nodeItem.NodeKey).Tag IsNot Nothing Then
                        firstNodeKey = nodeItem.NodeKey
                        Exit For
                    End If
                Next
            End If
            PrgFrm.Value = 70
            ' Selecting the node triggers treBase_BeforeSelect, which builds and shows the page.
            treeActiveControl(firstNodeKey)
            PrgFrm.Value = 90
            Me.Activate()
            PrgFrm.Value = 99
        Catch exc As Exception
            Throw exc
        Finally
            ' Runs on both success and failure, so the progress dialog never outlives this call.
            PrgFrm.Close()
        End Try
    End Sub

#Region "Treeのチェック状態を維持する"

    ''' <summary>
    ''' Overlays the user's saved check states onto the tree; saved keys missing from the tree are
    ''' ignored, and nodes with no saved row keep their designed state.
    ''' </summary>
    Protected Sub RefreshNodeState()

        If m_UseCheckNode Then
            'カレントユーザに対するノードチェック状態を検出する
            Dim svc As New ServiceGateway.FwkTreeBaseLogicGW
            ' Read back from the store written by TreeInputBase_Closing, keyed by user context and
            ' FormID.
            Dim nodeStates() As Data.TreeBaseData = svc.GetCheckState(Me.UserContext, Me.FormID)

            'ノードの状態をカレントユーザの状態に更新する
            For Each nodeState As Data.TreeBaseData In nodeStates
                If treBase.GetNodeByKey(nodeState.NodeKey) IsNot Nothing Then
                    If nodeState.NodeChecked Then
                        treBase.GetNodeByKey(nodeState.NodeKey).CheckedState = CheckState.Checked
                    Else
                        treBase.GetNodeByKey(nodeState.NodeKey).CheckedState = CheckState.Unchecked
                    End If

                End If
            Next
        End If
    End Sub
#End Region

    Protected Sub btnBaseMoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBaseMoveNext.Click
        ' ActiveNode is assumed set whenever nodes exist, as CreateInstance selects one.
        If treBase.GetNodeCount(True) = 0 Then
            Return
        End If

        ' Subscribers are notified before the move, while the old page is still current.
        RaiseEvent Click_btnBaseMoveNext()
        treeActiveControl(GetNextNodeKey(treBase.ActiveNode.Key))

    End Sub

    Protected Sub btnBaseMovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBaseMovePrevious.Click

        If treBase.GetNodeCount(True) = 0 Then
            Return
        End If

        RaiseEvent Click_btnBaseMovePrevious()
        treeActiveControl(GetPreviousNodeKey(treBase.ActiveNode.Key))

    End Sub

    Private Sub treBase_BeforeSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs) Handles treBase.BeforeSelect

        'イベントの発生によるTree再選択時に再度このイベントが発生するのを防ぐ
        If IsActiveState Then
            ' This event was raised by this handler's own ActiveNode or Selected changes, so it is
            ' cancelled to avoid recursion.
            e.Cancel = True
            Return
        End If

        Try
            IsActiveState = True
            '選択が無い場合(クリックされた場所にノードが在ることが条件)は以降のルーチンを実行しない
            If e.NewSelections.Count = 0 Then
                Return
            End If
            'タグの無いノードは無視
            If e.NewSelections(0).Tag Is Nothing Then
                Return
            End If

            Dim nodeTag As TagInfo = SplitTag(e.NewSelections(0).Tag)
            Dim usrName As String = nodeTag.PageName
            Dim loc As String = nodeTag.LocationName
            Dim focus As String = nodeTag.FocusName
            Dim uclShow As Boolean = True

            ' Reselecting the node of the page already shown lets the page decide, through
            ' RaisePageSelect, whether the leave checks and re-show run at all.
            If nowUclInstance.Name = usrName Then
                uclShow = nowUclInstance.RaisePageSelect
            End If

            If uclShow Then

                ' The page may veto leaving; the selection is cancelled and the active node put
                ' back to the still-selected old node.
                If nowUclInstance.PageBeforeSelect Then
                    e.Cancel = True
                    Me.treBase.ActiveNode = Me.treBase.SelectedNodes(0)
                    Return
                End If

                ' The placeholder page from the constructor is skipped, so PageBeforeSelected is
                ' never raised on the very first selection.
                If Not (nowUclInstance.GetType.Equals(GetType(TreePageBase2))) Then
                    RaiseEvent PageBeforeSelected(e)
                    If e.Cancel = True Then
                        Me.treBase.ActiveNode = Me.treBase.SelectedNodes(0)
                        Return
                    End If
                End If
            End If

            Dim fIsFirst As Boolean = True

            ' Every control in pnlBaseApp is cast to TreePageBase2, so the panel must only hold
            ' pages.
            For Each uclInstance As TreePageBase2 In pnlBaseApp.Controls
                If uclInstance.Name = usrName Then
                    fIsFirst = False
                    Exit For
                End If
            Next
            If fIsFirst Then
                'ページの新規生成
                Dim pageType As System.Type = Me.GetType.Assembly.GetType(Me.GetType.Namespace.Replace(Me.GetType.Name, "") & "." & usrName)
                Dim ucl As TreePageBase2 = CType(Activator.CreateInstance(pageType), TreePageBase2) 'ucl class
                ' Added hidden and linked to this form; it becomes visible only in the show step
                ' below.
                ucl.Visible = False
                ucl.TreeBase = Me
                pnlBaseApp.Controls.Add(ucl)
                ' The time stored here is when the page was last shown; the Else branch refreshes
                ' it on reuse, making eviction least recently shown.
                PageCollection.Add(New PageInstanceInfo(ucl, Date.Now))
            Else
                'インスタンスの表示時間を更新
                For Each pageInfo As PageInstanceInfo In PageCollection
                    If pageInfo.TreePage.Name = usrName Then
                        pageInfo.CreateTime = Date.Now
                        Exit For
                    End If
                Next
            End If
            'ユーザコントロールの生成終了
            If uclShow Then
                treBase.Refresh()
                treBase.Focus()

                'ユーザコントロールの生成終了
                'スクリーンを隠し画面のちらつきを低減する（再描画をロック）
                For Each uclInstance As TreePageBase2 In pnlBaseApp.Controls
                    If uclInstance.Name = usrName Then
                        uclInstance.Visible = True
                        Exit For
                    End If
                Next
                ' The panel is hidden while pages change visibility to reduce flicker; it is shown
                ' again after scrolling and sizing.
                pnlBaseApp.Hide()

                For Each uclInstance As TreePageBase2 In pnlBaseApp.Controls
                    uclInstance.Visible = False
                    'ユーザコントロールを表示
                    If uclInstance.Name = usrName Then

                        ' Only the shown page keeps a TreeBase reference; every other page gets
                        ' Nothing, so only the current page can reach this form.
                        uclInstance.TreeBase = Me
                        nowUclInstance = uclInstance

                        Me.HelpID = uclInstance.Name
                        '「Me.UserContext.FormID = uclInstance.Name」は Name - FormID (NodeKey) が一致していない場合があるため削除

                        nowUclInstance.PageAfterSelect()
                    Else
                        uclInstance.TreeBase = Nothing
                    End If
                Next
            End If

            If m_MaxInstancePage <> 0 Then
                ' Example: MaxInstancePage 2 with pages A (shown 10:00), B (10:05) and current C
                ' gives A as the oldest, removed along with its icons.
                If PageCollection.Count > m_MaxInstancePage Then
                    Dim oldestPage As TreePageBase2 = Nothing
                    Dim oldestPageTime As Date = Date.MaxValue
                    Dim removeIndex As Integer = 0
                    Dim i As Integer = 0
                    For Each pageInfo As PageInstanceInfo In PageCollection
                        ' The current page is never chosen, even when it has the oldest time.
                        If pageInfo.CreateTime < oldestPageTime AndAlso pageInfo.TreePage.Name <> nowUclInstance.Name Then
                            oldestPage = pageInfo.TreePage
                            oldestPageTime = pageInfo.CreateTime
                            removeIndex = i
                        End If
                        i += 1
                    Next
                    If Not oldestPage Is Nothing Then
                        PageCollection.RemoveAt(removeIndex)
                        pnlBaseApp.Controls.Remove(oldestPage)
                        Dim l As New List(Of ContInfo)
                        ' Icons are matched to the evicted page by case-insensitive node name and
                        ' disposed with it.
                        l = contTable.Where(Function(row) row.Node.ToUpper = oldestPage.Name.ToUpper).ToList()

                        For Each obj As ContInfo In l
                            obj.KinoIconControl.Dispose()
                            contTable.Remove(obj)
                        Next
                        oldestPage.Dispose()
                    End If
                End If
            End If
            ' Places the page at the panel's current scroll offset, so after the scroll reset
            ' below it lines up with the panel's top.
            nowUclInstance.Location = pnlBaseApp.AutoScrollPosition
            If loc <> "" Then
                ' Scrolls so the Tag's location control sits 10 pixels below the top edge of the
                ' panel.
                pnlBaseApp.AutoScrollPosition = New Point(0, UIUtil.FindControl(nowUclInstance, loc).Location.Y - 10)
            Else
                pnlBaseApp.AutoScrollPosition = New Point(0, 0)
            End If
            If focus <> "" Then
                ' Sets the page's initial focus to the control named in the third part of the Tag,
                ' when given.
                nowUclInstance.ActiveControl = UIUtil.FindControl(nowUclInstance, focus)
            End If

            nowUclInstance.Visible = True
            pnlBaseApp.Show()
            ' Sizing runs after the page is visible so PageShift works on the page now current.
            PageShift()


            'ボタン生成
            KinokyokaButtonCreate(nodeTag.PageName)

            nowUclInstance.Focus()
        Catch exc As Exception
            Throw exc
        Finally
            IsActiveState = False
        End Try

    End Sub

    ''' <summary>
    ''' Shows icon buttons next to page controls that have an entry for this node, unless the
    ''' display-management table has a matching row. The first call per node creates them, later
    ''' calls reposition and show the existing ones. Failures are logged as warnings, not thrown.
    ''' </summary>
    Private Sub KinokyokaButtonCreate(ByVal Node As String)

        If Me.DesignMode Then Return

        Try
            Dim slLib As String

            ' Or evaluates every test; an empty ID, "NMB", or one of the listed IDs at
            ' SubSystemVersion 0 uses the "Cmm" library, any other ID uses itself.
            If UserContext.SubSystemID = "" Or UserContext.SubSystemID.ToUpper() = "NMB" Or _
            (UserContext.SubSystemID.ToUpper() = "HTS" And UserContext.SubSystemVersion = 0) Or _
            (UserContext.SubSystemID.ToUpper() = "KKT" And UserContext.SubSystemVersion = 0) Or _
            (UserContext.SubSystemID.ToUpper() = "KOJ" And UserContext.SubSystemVersion = 0) Or _
            (UserContext.SubSystemID.ToUpper() = "NEN" And UserContext.SubSystemVersion = 0) Or _
            (UserContext.SubSystemID.ToUpper() = "HCS" And UserContext.SubSystemVersion = 0) Or _
            (UserContext.SubSystemID.ToUpper() = "SHZ" And UserContext.SubSystemVersion = 0) Or _
            (UserContext.SubSystemID.ToUpper() = "SZK" And UserContext.SubSystemVersion = 0) Then
                slLib = "Cmm"
            Else
                slLib = UserContext.SubSystemID
            End If

            Dim infos As New List(Of Library.IconInfo)

            infos = HelpController.Instance.GetFormKinoKyokaInfo(slLib, Node, UserContext.SubSystemVersion) 'フォーム内に存在する機能許可ボタン格納テーブル取得
            Dim dst As DataSet = HelpController.Instance.GetKinoKyokaDispManageInfo(UserContext) 'M_FwkKinoKyokaDispManageInfoテーブルの全量取得
            ' Control names are matched case-insensitively, so ControlID values need not match the
            ' designer's case.
            Dim frmhCont As New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)
            frmhCont = HelpController.Instance.GetAllControlsAndVisible(Me, frmhCont) 'フォーム内に存在するコントロール格納テーブル取得

            If infos Is Nothing OrElse infos.Count = 0 Then
                Exit Sub
            End If

            ' Recorded before creating anything so Resize and splitter moves reposition this
            ' node's icons.
            Me.m_Node = Node
            Dim l As List(Of ContInfo) = contTable.Where(Function(row) row.Node.ToUpper = Node.ToUpper).ToList()
            Dim loopChk As Boolean = False

            If infos.Count <> 0 Then

                Me.SuspendLayout()

                ' Any existing entry for this node sets loopChk, which skips the creation branch;
                ' buttons are therefore created only on a node's first visit.
                For Each dat As ContInfo In l
                    If dat.KinoIconControl.FormID.ToUpper = Node.ToUpper Then
                        ' A row matching library, revisions, form node and control name means the
                        ' icon must stay hidden; only unmatched icons are repositioned and shown.
                        Dim dsw() As DataRow = dst.Tables("M_FwkKinoKyokaDispManageInfo").Select("SubSystemID = '" & slLib & "' And Revision1 = " & dat.KinoIconControl.Revision1 & " And Revision2 = " & dat.KinoIconControl.Revision2 & " And FormNodeID = '" & dat.KinoIconControl.FormID & "' And ControlName = '" & dat.TargetControl.Name & "'")
                        'サブシステムID・バージョン・フォームノードID・コントロール名が合致している情報がある
                        If dsw.Length = 0 Then 'M_FwkKinoKyokaDispManageInfo に 格納されていない場合のみ
                            KinokyokaIconLocationChange(dat.TargetControl, dat.KinoIconControl)
                            dat.KinoIconControl.Visible = True
                        End If
                    End If
                    loopChk = True
                Next

                If Not loopChk Then
                    For i As Integer = 0 To infos.Count - 1

                        If frmhCont.ContainsKey(infos(i).ControlID) Then

                            Dim tsc As Control = frmhCont(infos(i).ControlID)
                            If l.Count = 0 Then
                                ' Icons are only created for controls that are visible when the
                                ' page is first shown.
                                If tsc.Visible = False Then Continue For
                                Dim dsw() As DataRow = dst.Tables("M_FwkKinoKyokaDispManageInfo").Select("SubSystemID = '" & slLib & "' And Revision1 = " & infos(i).Revision1 & " And Revision2 = " & infos(i).Revision2 & " And FormNodeID = '" & infos(i).FormID & "' And ControlName = '" & infos(i).ControlID & "'")
                                'サブシステムID・バージョン・フォームノードID・コントロール名が合致している情報がある
                                If dsw.Length = 0 Then 'M_FwkKinoKyokaDispManageInfo に 格納されていない場合のみ

                                    Dim dc As New JalnorexKinokyokaInfoButton()
                                    Dim iconTop As New Point(0, 0)
                                    Dim lv_CID As Integer = 0
                                    Dim lv_PID As Integer = 0

                                    dc.Usercontext = UserContext
                                    dc.SubSystemID = slLib
                                    dc.Revision1 = infos(i).Revision1
                                    dc.Revision2 = infos(i).Revision2
                                    dc.Revision3 = infos(i).Revision3
                                    dc.FormID = infos(i).FormID
                                    dc.ControlID = infos(i).ControlID
                                    dc.InfoKbn = infos(i).InfoKbn
                                    dc.LinkURL = infos(i).LinkURL
                                    dc.LocationX = infos(i).LocationX
                                    dc.LocationY = infos(i).LocationY

                                    '対象コントロールの【親Form内】での位置関係の計算
                                    Dim targetCont As Control = tsc
                                    ' Sums the Location of every ancestor up to the top-level
                                    ' control, then subtracts the form's own Location so only the
                                    ' inner offsets remain.
                                    Dim lc_tsc As Control = tsc
                                    While Not targetCont.Parent Is Nothing
                                        lv_CID += targetCont.Parent.Location.X
                                        lv_PID += targetCont.Parent.Location.Y

                                        targetCont = targetCont.Parent
                                    End While

                                    lv_CID = lv_CID - Me.Location.X
                                    lv_PID = lv_PID - Me.Location.Y

                                    ' Target origin in the top-level control's client area;
                                    ' subtracting the summed offsets gives the target's position
                                    ' inside its own parent.
                                    iconTop = targetCont.PointToClient(lc_tsc.PointToScreen(New Point(0, 0)))

                                    ' Example: target at (10,5) in a panel at (20,30) on a form at
                                    ' (200,100), width 80, LocationX 4: offsets 20,30, client
                                    ' point (30,35), so X = 30-20+80+4 = 94 and Y = 5, just right
                                    ' of the target.
                                    Dim lv_spointX As Integer = iconTop.X - lv_CID + lc_tsc.Size.Width + NullReplace.NInt(infos(i).LocationX)
                                    Dim lv_spointY As Integer = iconTop.Y - lv_PID + NullReplace.NInt(infos(i).LocationY)

                                    dc.Name = "btnKinoAppeal" & tsc.Name
                                    dc.Location = New Point(lv_spointX, lv_spointY)
                                    ' The icon shares the target's parent, which is why the
                                    ' coordinates above are relative to that parent.
                                    dc.Parent = tsc.Parent

                                    dc.ToolTipSetting(dc, infos(i).ToolTip)
                                    If AccessController.Instance.isRemote And Me.UserContext.User.IsKomonsakiUser Then dc.ContextMenuStrip1.Items("ToolStripMenuItem1").Visible = False

                                    tsc.Parent.Controls.Add(dc)

                                    Dim cont As New ContInfo()
                                    cont.Node = Node
                                    cont.TargetControl = tsc
                                    cont.KinoIconControl = dc
                                    ' Recorded per node so eviction can dispose it and later
                                    ' visits reuse it.
                                    contTable.Add(cont)
                                    ' Brought to the front so it is not covered by the control it
                                    ' sits next to.
                                    dc.BringToFront()
                                End If
                            End If
                        End If

                    Next
                End If


                ' False skips an immediate layout pass; the added icons have explicit locations.
                Me.ResumeLayout(False)
            End If

        Catch exc As Exception
            Logger.Instance.WriteLine(LogLevel.Warning, exc.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Same placement formula as the creation branch of KinokyokaButtonCreate, using the icon's
    ''' stored LocationX and LocationY as the offset. Called after resizes and splitter moves so the
    ''' icon follows its target.
    ''' </summary>
    Private Sub KinokyokaIconLocationChange(ByVal MotoCont As Control, ByVal IconCont As JalnorexKinokyokaInfoButton)

        ' A disposed target cannot be measured, so its icon is disposed too.
        If MotoCont.IsDisposed Then
            IconCont.Dispose()
            Exit Sub
        End If

        Dim lv_CID As Integer = 0
        Dim lv_PID As Integer = 0
        Dim iconTop As New Point(0, 0)

        '対象コントロールの【親Form内】での位置関係の計算
        Dim targetCont As Control = MotoCont
        Dim lc_tsc As Control = MotoCont
        While Not targetCont.Parent Is Nothing
            lv_CID += targetCont.Parent.Location.X
            lv_PID += targetCont.Parent.Location.Y

            targetCont = targetCont.Parent
        End While

        lv_CID = lv_CID - Me.Location.X
        lv_PID = lv_PID - Me.Location.Y

        iconTop = targetCont.PointToClient(lc_tsc.PointToScreen(New Point(0, 0)))

        Dim lv_spointX As Integer = iconTop.X - lv_CID + lc_tsc.Size.Width + IconCont.LocationX
        Dim lv_spointY As Integer = iconTop.Y - lv_PID + IconCont.LocationY

        IconCont.Location = New Point(lv_spointX, lv_spointY)

    End Sub

    Private Sub treBase_AfterCheck(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles treBase.AfterCheck
        ' Keeps NodeInfoCollection in step with user clicks, so navigation and the save on Closing
        ' see the live check state.
        For Each nodeItem As NodeInfo In NodeInfoCollection
            If nodeItem.NodeKey = e.TreeNode.Key Then
                If e.TreeNode.CheckedState = CheckState.Checked Then
                    nodeItem.CheckState = True
                Else
                    nodeItem.CheckState = False
                End If
            End If
        Next
    End Sub

    Private Sub TreeInputBase_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing the form also disposes the progress dialog if CreateInstance never ran.
        If PrgFrm IsNot Nothing Then PrgFrm.Dispose()
        If m_KeepCheckState AndAlso m_UseCheckNode Then


            'カレントユーザに対するノードチェック状態を記録する
            Dim ParamCount As Integer
            Dim svc As New ServiceGateway.FwkTreeBaseLogicGW
            Dim tData As Data.TreeBaseData
            ' One entry per node in NodeInfoCollection, so every node's state, checked or not, is
            ' written for this user and form.
            Dim TreeDatas(NodeInfoCollection.Count - 1) As Data.TreeBaseData
            ParamCount = 0
            For Each nodeItem As NodeInfo In NodeInfoCollection
                tData = New Data.TreeBaseData()

                'ノードキーを格納する
                tData.NodeKey = nodeItem.NodeKey
                'チェック状態を格納する
                tData.NodeChecked = nodeItem.CheckState
                TreeDatas(ParamCount) = tData
                ParamCount += 1

            Next
            svc.SetCheckState(Me.UserContext, Me.FormID, TreeDatas)
        End If
    End Sub

    ''' <summary>
    ''' ノードコレクションから、各ノードの状態を持つArrayListへコレクション情報を作成する関数。
    ''' </summary>
    ''' <param name="NodeColection">作成するノードコレクション。
    ''' (指定がない場合にはぶら下がっている全てのノードにしてしまうと、通常、『すべての』が行う対処が、
    ''' 一部非表示のノードが存在する場合に、一部のチェック対象が消えたリ反転してしまう)</param>
    Private Sub MakeNodeInfoCollection(ByVal NodeColection As Infragistics.Win.UltraWinTree.TreeNodesCollection)

        ' Only the top-level call (with the root collection) clears the list; recursive calls
        ' append, giving pre-order with each parent before its children.
        If Me.treBase.Nodes Is NodeColection Then
            NodeInfoCollection.Clear()
        End If

        Dim nodes As Infragistics.Win.UltraWinTree.TreeNodesCollection
        Dim info As NodeInfo
        Dim nodeTag As TagInfo

        Dim objNodes As Infragistics.Win.UltraWinTree.NodeEnumerator = NodeColection.GetEnumerator()
        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode
        Do While objNodes.MoveNext()
            node = objNodes.Current

            info = New NodeInfo
            info.CheckState = False
            ' With UseCheckNode off, all entries are stored unchecked, whatever the tree shows.
            If m_UseCheckNode AndAlso node.CheckedState = CheckState.Checked Then
                info.CheckState = True
            End If
            info.NodeKey = node.Key
            ' Untagged nodes get an empty PageName from SplitTag, which LastPageSerch uses to skip
            ' them.
            nodeTag = SplitTag(node.Tag)
            info.PageName = nodeTag.PageName
            NodeInfoCollection.Add(info)

            nodes = node.Nodes
            MakeNodeInfoCollection(nodes)
        Loop

    End Sub

#End Region

#Region "Treeのメソッド"

    ''' <summary>
    ''' 現在の、Real子ノード全てを一例に格納するArrayListへ繰り返し、次のNodeKeyを返す関数。
    ''' </summary>
    ''' <param name="NowActiveNodeKey">カレントのノードキー</param>
    ''' <returns>次のRealノードキー</returns>
    Private Function GetNextNodeKey(ByVal NowActiveNodeKey As String) As String
        ' Returns the node after the active one in NodeInfoCollection, wrapping to the start. With
        ' UseCheckNode on, it returns the next checked node instead, or the active node itself if
        ' none is checked.
        Dim n As Integer
        Dim i As Integer = 0

        '現在のノードからターゲットのノードはコレクションの何番目か値を渡す(商品処記載Noの１つの為)
        For Each nodeItem As NodeInfo In NodeInfoCollection
            If NowActiveNodeKey = DirectCast(NodeInfoCollection.Item(i), NodeInfo).NodeKey Then
                Exit For
            End If
            i += 1
        Next

        'Arrylistの次のIndex値
        n = i + 1
        ' Wraps from the last entry back to the first.
        If n > NodeInfoCollection.Count - 1 Then
            n = 0
        End If

        If m_UseCheckNode Then
            Dim calledCheck As Boolean = False
            Dim isFinalRound As Boolean = False
            While Not calledCheck
                ' Example: 5 nodes, active index 3, only index 1 checked: index 4 fails, the loop
                ' restarts at 0 in the final round and returns index 1.
                For n = n To NodeInfoCollection.Count - 1
                    If CType(NodeInfoCollection.Item(n), NodeInfo).CheckState Then
                        Exit While
                    End If
                    ' Only in the second pass does reaching the active index end the search,
                    ' returning the active node when nothing is checked.
                    If isFinalRound AndAlso n = i Then
                        '全てのノードがチェック無し
                        Exit While
                    End If
                Next
                n = 0
                isFinalRound = True
            End While
        End If

        ' Untagged nodes may be returned; selecting them is ignored by treBase_BeforeSelect, so
        ' the page stays the same.
        Return DirectCast(NodeInfoCollection.Item(n), NodeInfo).NodeKey
    End Function

    ''' <summary>
    ''' 現在の、子ノード全てを一例に格納するArrayListへ繰り返し、前のNodeKeyを返す関数。
    ''' </summary>
    ''' <param name="NowActiveNodeKey">カレントのノードキー</param>
    ''' <returns>前のノードキー</returns>
    Private Function GetPreviousNodeKey(ByVal NowActiveNodeKey As String) As String

        Dim n As Integer
        Dim i As Integer = 0

        '現在のノードからターゲットのノードはコレクションの何番目か値を渡す(商品処記載Noの１つの為)
        For Each nodeItem As NodeInfo In NodeInfoCollection
            If NowActiveNodeKey = nodeItem.NodeKey Then
                Exit For
            End If
            i += 1
        Next

        'Arrylistの次のIndex値
        n = i - 1
        If 0 > n Then
            n = NodeInfoCollection.Count - 1
        End If

        If m_UseCheckNode Then
            Dim calledCheck As Boolean = False
            Dim isFinalRound As Boolean = False
            While Not calledCheck
                For n = n To 0 Step -1
                    If CType(NodeInfoCollection.Item(n), NodeInfo).CheckState Then
                        Exit While
                    End If
                    If isFinalRound AndAlso n = i Then
                        '全てのノードがチェック無し
                        Exit While
                    End If
                Next
                ' Second pass restarts at the last entry; reaching the active index in this pass
                ' ends the search.
                n = NodeInfoCollection.Count - 1
                isFinalRound = True
            End While
        End If

        Return DirectCast(NodeInfoCollection.Item(n), NodeInfo).NodeKey
    End Function

    Protected Sub treeActiveControl(ByVal ActiveNodeKey As String)
        Dim selNodeKey As String = ActiveNodeKey
        ' Expands every ancestor so the node is visible before it is made active.
        While Not treBase.GetNodeByKey(selNodeKey).Parent Is Nothing
            treBase.GetNodeByKey(selNodeKey).Parent.Expanded = True
            selNodeKey = treBase.GetNodeByKey(selNodeKey).Parent.Key
        End While
        treBase.ActiveNode = treBase.GetNodeByKey(ActiveNodeKey)
        ' Selecting the node raises the tree's selection events, through which
        ' treBase_BeforeSelect loads its page.
        treBase.ActiveNode.Selected = True
    End Sub
#End Region

#Region "ファンクションキー"

    Private Sub uclBaseFunction_F1KeyDown() Handles uclBaseFunction.F1KeyDown
        RaiseEvent F1KeyDown()
    End Sub

    Private Sub uclBaseFunction_F2KeyDown() Handles uclBaseFunction.F2KeyDown
        ' F2 notifies subscribers first, then moves to the previous node.
        RaiseEvent F2KeyDown()
        MovePrevious()
    End Sub

    Private Sub uclBaseFunction_F3KeyDown() Handles uclBaseFunction.F3KeyDown
        RaiseEvent F3KeyDown()
        ' F3 notifies subscribers first, then moves to the next node.
        MoveNext()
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

#End Region

    ''' <summary>
    ''' ユーザーコントロールの縦横幅の設定
    ''' </summary>
    Private Sub PageShift()

        ' Example: panel 800x600 with page initial size 1000x500 takes the second branch; width
        ' stays 1000 and height becomes 600 less the scroll bar height less 3, leaving room for
        ' the horizontal scroll bar.
        If pnlBaseApp.Width <= nowUclInstance.initWidth And pnlBaseApp.Height <= nowUclInstance.initHeight Then
            pnlBaseApp.AutoScroll = True
            nowUclInstance.Height = nowUclInstance.initHeight
            nowUclInstance.Width = nowUclInstance.initWidth
        ElseIf pnlBaseApp.Width <= nowUclInstance.initWidth And pnlBaseApp.Height > nowUclInstance.initHeight Then
            pnlBaseApp.AutoScroll = True
            nowUclInstance.Height = pnlBaseApp.Height - SystemInformation.HorizontalScrollBarHeight - 3
            nowUclInstance.Width = nowUclInstance.initWidth
        ElseIf pnlBaseApp.Width > nowUclInstance.initWidth And pnlBaseApp.Height <= nowUclInstance.initHeight Then
            pnlBaseApp.AutoScroll = True
            nowUclInstance.Height = nowUclInstance.initHeight
            nowUclInstance.Width = pnlBaseApp.Width - SystemInformation.VerticalScrollBarWidth - 3
        Else
            ' Only when the panel exceeds the page's initial size in both directions is scrolling
            ' turned off and the page stretched to fill it.
            pnlBaseApp.AutoScroll = False
            nowUclInstance.Height = pnlBaseApp.Height
            nowUclInstance.Width = pnlBaseApp.Width
        End If
    End Sub

    Private Sub TreeInputBase_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Page size is recomputed first, so icons are placed against the new layout.
        PageShift()

        If m_Node <> "" Then
            Dim l As List(Of ContInfo) = contTable.Where(Function(row) row.Node.ToUpper = m_Node.ToUpper).ToList()

            'ボタン位置の再計算
            For Each objCont As ContInfo In l
                KinokyokaIconLocationChange(objCont.TargetControl, objCont.KinoIconControl)
            Next
        End If

    End Sub

    Private Sub treBaseSplitter_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles treBaseSplitter.SplitterMoved
        Try

            ' Same sequence as Resize; errors here are only logged so dragging the splitter cannot
            ' end the form.
            PageShift()

            If m_Node <> "" Then
                Dim l As List(Of ContInfo) = contTable.Where(Function(row) row.Node.ToUpper = m_Node.ToUpper).ToList()
                'ボタン位置の再計算
                For Each objCont As ContInfo In l
                    KinokyokaIconLocationChange(objCont.TargetControl, objCont.KinoIconControl)
                Next
            End If

        Catch exc As Exception
            Logger.Instance.WriteLine(LogLevel.Warning, exc.ToString())
        End Try

    End Sub

#Region "セキュリティ用メソッド"

    ''' <summary>
    ''' 現在よりランク的には以前のノード(チェックが入っているノードがターゲット)を返す処理。
    ''' </summary>
    ''' <returns>以前のノード</returns>
    Private Function LastPageSerch() As NodeInfo
        ' Returns the last node in pre-order with a page name, preferring checked nodes when
        ' UseCheckNode is on. An empty NodeInfo comes back if no node has a page name.
        Dim rtnInfo As New NodeInfo
        If UseCheckNode Then
            For Each nodeItem As NodeInfo In NodeInfoCollection

                If nodeItem.PageName <> "" Then
                    If nodeItem.CheckState Then
                        rtnInfo = nodeItem
                    End If
                End If
            Next
        End If

        If rtnInfo.PageName = "" Then
            For Each nodeItem As NodeInfo In NodeInfoCollection
                If nodeItem.PageName <> "" Then
                    rtnInfo = nodeItem
                End If
            Next
        End If
        Return rtnInfo
    End Function

    ''' <summary>
    ''' 現在よりランク的には以前のノード(チェックが入っているノードがターゲット)のPAge名と、
    ''' 指定してきたPAge名がマッチするかを調べる処理。
    ''' </summary>
    ''' <param name="PageName">参照するページ名</param>
    ''' <returns>マッチ状態</returns>
    Public Function LastPageSerch(ByVal PageName As String) As Boolean

        '現在のPage名でマッチするかを調べる
        Dim tmp As NodeInfo = Me.LastPageSerch()
        Dim lp_act_flag As Boolean
        Dim ArrListWork As New ArrayList
        lp_act_flag = False

        '現在のPageからターゲットのPageまでの迄を抽出
        For Each nodeItem As NodeInfo In NodeInfoCollection
            ' The work list starts at the first node whose page name equals the reference page and
            ' runs to the end; e.g. order A,B,C,D with reference C gives C,D.
            If nodeItem.PageName = tmp.PageName Then
                lp_act_flag = True
            End If
            If lp_act_flag = True Then
                ArrListWork.Add(nodeItem)
            End If
        Next

        '現在のPageから数えている為、Tragetは下位となり-1された値である
        For Each nodeItem As NodeInfo In ArrListWork
            ' True only when the page is at or after the reference point, so with C,D "D" matches
            ' and "B" does not.
            If nodeItem.PageName = PageName Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' 現在よりランク的には以前のノード(チェックが入っているノードがターゲット)の
    ''' ノードキーと、指定してきたノードキーがマッチするかを調べる処理。
    ''' </summary>
    ''' <param name="NodeKey">参照するノードキー</param>
    ''' <returns>マッチ状態</returns>
    Public Function LastNodeSerch(ByVal NodeKey As String) As Boolean

        '現在のノードキーでマッチするかを調べる
        Dim tmp As NodeInfo = Me.LastPageSerch()
        Dim lp_act_flag As Boolean
        Dim ArrListWork As New ArrayList
        lp_act_flag = False

        '現在のノードキーからターゲットのノードキーまでの迄を抽出
        For Each nodeItem As NodeInfo In NodeInfoCollection
            ' Same tail rule as LastPageSerch(PageName), compared by node key instead of page
            ' name.
            If nodeItem.NodeKey = tmp.NodeKey Then
                lp_act_flag = True
            End If
            If lp_act_flag = True Then
                ArrListWork.Add(nodeItem)
            End If
        Next

        '現在のノードキーから数えている為、Tragetは下位となり-1された値である
        For Each nodeItem As NodeInfo In ArrListWork
            If nodeItem.NodeKey = NodeKey Then
                Return True
            End If
        Next

        Return False

    End Function
#End Region

#Region "内部メソッド"

    ''' <summary>
    ''' Tag文字列を解釈する処理
    ''' </summary>
    ''' <param name="Tag">文字列</param>
    Private Function SplitTag(ByVal Tag As Object) As TagInfo
        ' Example: "PageA,,txtName" gives PageName "PageA", LocationName "" and FocusName
        ' "txtName"; Nothing or more than three parts leave all three empty.
        Dim t As New TagInfo
        If Tag IsNot Nothing Then
            ' The Tag must hold a String; it is split on every comma.
            Dim Tags() As String = CType(Tag, String).Split(","c)
            Select Case Tags.Length
                Case 1
                    '表示するページが指定されているが、他に指定がない場合
                    t.PageName = Tags(0)
                Case 2
                    '表示するページと位置指定
                    t.PageName = Tags(0)
                    t.LocationName = Tags(1)
                Case 3
                    '表示するページと位置指定とフォーカス指定
                    t.PageName = Tags(0)
                    t.LocationName = Tags(1)
                    t.FocusName = Tags(2)
            End Select
        End If
        Return t
    End Function

    ''' <summary>
    ''' 次のノードへ移動する(F3キーダウンイベントからも呼び出し)
    ''' </summary>
    Protected Friend Sub MoveNext()
        '要素なし(全商品非表示)　場合は何もしない
        If treBase.GetNodeCount(True) = 0 Then Exit Sub
        ' Same move as the next button but without raising Click_btnBaseMoveNext.
        treeActiveControl(GetNextNodeKey(treBase.ActiveNode.Key))
    End Sub

    ''' <summary>
    ''' 前のノードへ移動する(F2キーダウンイベントからも呼び出し)
    ''' </summary>
    Protected Friend Sub MovePrevious()
        '要素なし(全商品非表示)　場合は何もしない
        If treBase.GetNodeCount(True) = 0 Then Exit Sub
        ' Same move as the previous button but without raising Click_btnBaseMovePrevious.
        treeActiveControl(GetPreviousNodeKey(treBase.ActiveNode.Key))
    End Sub

    Private Sub TreeInputBase_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed

    End Sub

    Public Function NodeAdd(ByVal Key As String, _
                            ByVal Text As String, _
                            Optional ByVal TagUserControl As String = "", _
                            Optional ByVal TagLocationControl As String = "", _
                            Optional ByVal TagFocusControl As String = "", _
                            Optional ByVal NodeState As Infragistics.Win.UltraWinTree.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard, _
                            Optional ByVal CheckState As Windows.Forms.CheckState = Windows.Forms.CheckState.Unchecked, _
                            Optional ByVal TargetKey As String = "", _
                            Optional ByVal IsChild As Boolean = False _
                                        ) As Boolean
        ' Keys must be unique across the whole tree; a duplicate returns False and adds nothing.
        If treBase.GetNodeByKey(Key) IsNot Nothing Then
            Return False
        End If

        ' A named target that does not exist also returns False without changes.
        If TargetKey <> "" AndAlso treBase.GetNodeByKey(TargetKey) Is Nothing Then
            Return False
        End If
        Dim node As New Infragistics.Win.UltraWinTree.UltraTreeNode
        node.Key = Key
        node.Text = Text
        node.Override.NodeStyle = NodeState
        node.CheckedState = CheckState
        If TagUserControl = "" Then
            node.Tag = Nothing
        Else
            ' Always three parts once a page is named, e.g. "PageA,," when location and focus are
            ' omitted.
            node.Tag = TagUserControl & "," & TagLocationControl & "," & TagFocusControl
        End If
        ' An empty TargetKey equals Nothing in VB string comparison, so the node is appended at
        ' the root.
        If TargetKey = Nothing Then
            treBase.Nodes.Add(node)
        Else
            If IsChild Then
                treBase.GetNodeByKey(TargetKey).Nodes.Add(node)
            Else
                If treBase.GetNodeByKey(TargetKey).Parent Is Nothing Then
                    ' Non-child nodes go directly after the target among its siblings, at root or
                    ' under its parent.
                    treBase.Nodes.Insert(treBase.Nodes.IndexOf(TargetKey) + 1, node)
                Else
                    treBase.GetNodeByKey(TargetKey).Parent.Nodes.Insert(treBase.GetNodeByKey(TargetKey).Parent.Nodes.IndexOf(TargetKey) + 1, node)
                End If
            End If
        End If
        ' The full rebuild takes check states from the tree, so the new node's CheckState is
        ' included.
        MakeNodeInfoCollection(treBase.Nodes)
        Return True
    End Function

    Public Function NodeRemove(ByVal Key As String) As Boolean
        If treBase.GetNodeByKey(Key) Is Nothing Then
            Return False
        End If
        ' The active node cannot be removed; False is returned and the tree is unchanged.
        If Object.ReferenceEquals(treBase.ActiveNode, treBase.GetNodeByKey(Key)) Then
            Return False
        End If
        If treBase.GetNodeByKey(Key).Parent Is Nothing Then
            treBase.Nodes.Remove(treBase.GetNodeByKey(Key))
        Else
            treBase.GetNodeByKey(Key).Parent.Nodes.Remove(treBase.GetNodeByKey(Key))
        End If
        ' Only the tree and NodeInfoCollection change; any page already created for the node stays
        ' in pnlBaseApp.
        MakeNodeInfoCollection(treBase.Nodes)
        Return True
    End Function

#End Region

#Region "内部クラス"

    ''' <summary>
    ''' ノード情報クラス
    ''' </summary>
    Private Class NodeInfo
        Public Property CheckState() As Boolean
        Public Property NodeKey() As String
        Public Property PageName() As String


    End Class

    ''' <summary>
    ''' Pairs a page held in pnlBaseApp with the time it was last shown, used for eviction.
    ''' </summary>
    Private Class PageInstanceInfo
        Public Sub New(ByVal TreePage As TreePageBase2, ByVal CreateTime As Date)
            m_TreePage = TreePage
            m_CreateTime = CreateTime
        End Sub

        Private m_TreePage As TreePageBase2
        Public Property TreePage() As TreePageBase2
            Get
                Return m_TreePage
            End Get
            Set(ByVal Value As TreePageBase2)
                m_TreePage = Value
            End Set
        End Property

        Private m_CreateTime As Date
        Public Property CreateTime() As Date
            Get
                Return m_CreateTime
            End Get
            Set(ByVal Value As Date)
                m_CreateTime = Value
            End Set
        End Property
    End Class
    Private Class TagInfo
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Defaults are empty strings so missing Tag parts compare equal to "" in
        ''' treBase_BeforeSelect.
        ''' </summary>
        Public Property PageName() As String = ""
        Public Property LocationName() As String = ""
        Public Property FocusName() As String = ""
    End Class

    ''' <summary>
    ''' Links an icon button to the control it sits beside and the page name it belongs to, for
    ''' repositioning and disposal.
    ''' </summary>
    Private Class ContInfo
        Public Property Node() As String
        Public Property TargetControl() As System.Windows.Forms.Control
        Public Property KinoIconControl() As JalnorexKinokyokaInfoButton
    End Class

#End Region

End Class
