' Hosts a set of page user controls behind a tree: each tree node's string Tag names a page, and
' can also name a control to scroll to and a control to focus. Selecting a node hides the current
' page and shows the named one. CreateInstunce creates the pages by type name through reflection,
' after Load has flattened the tree into NodeInfoCollection in depth-first order. That list drives
' Next and Previous navigation, the choice of the first page and the last-page checks. When
' UseCheckNode is on, node check states are loaded from the tree-base service gateway on Load,
' kept up to date as boxes change, and written back on Closing. A wait dialog opened by the
' constructor advances as pages are created and closes when CreateInstunce ends.
Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' ツリータイプ画面ベースフォーム
''' </summary>
''' <remarks></remarks>
Partial Public Class TreeInputBase : Inherits FormBase

#Region "内部クラス定義"
    ''' <summary>
    ''' 内部クラス定義  ノード情報を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class NodeInfo
        ''' <summary>CheckState</summary>
        Private m_CheckState As Boolean
        ''' <summary>NodeKey</summary>
        Private m_NodeKey As String
        ''' <summary>PageName</summary>
        Private m_PageName As String
        ' <summary>
        '     コンストラクタ - NodeInfo()
        ' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' プロパティ - CheckState
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CheckState() As Boolean
            Get
                Return m_CheckState
            End Get
            Set(ByVal Value As Boolean)
                m_CheckState = Value
            End Set
        End Property
        ''' <summary>
        ''' プロパティ - NodeKey
        ''' </summary>
        ''' <remarks></remarks>
        Public Property NodeKey() As String
            Get
                Return m_NodeKey
            End Get
            Set(ByVal Value As String)
                m_NodeKey = Value
            End Set
        End Property
        ''' <summary>
        ''' プロパティ - PageName
        ''' </summary>
        ''' <remarks></remarks>
        Public Property PageName() As String
            Get
                Return m_PageName
            End Get
            Set(ByVal Value As String)
                m_PageName = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' 内部クラス定義　Tag情報を保持するクラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class TagInfo
        ''' <summary>PageName</summary>
        Private m_PageName As String
        ''' <summary>LocationName</summary>
        Private m_LocationName As String
        ''' <summary>FocusName</summary>
        Private m_FocusName As String
        ' <summary>
        '     コンストラクタ - TagInfo()
        ' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' The fields start as empty strings, so a part that a tag did not supply can be
            ' compared with "" in BeforeSelect and LastPageSerch without a null check.
            Me.m_PageName = ""
            Me.m_LocationName = ""
            Me.m_FocusName = ""
        End Sub
        ''' <summary>
        ''' プロパティ - PageName
        ''' </summary>
        ''' <remarks></remarks>
        Public Property PageName() As String
            Get
                Return m_PageName
            End Get
            Set(ByVal Value As String)
                m_PageName = Value
            End Set
        End Property
        ''' <summary>
        ''' プロパティ - LocationName
        ''' </summary>
        ''' <remarks></remarks>
        Public Property LocationName() As String
            Get
                Return m_LocationName
            End Get
            Set(ByVal Value As String)
                m_LocationName = Value
            End Set
        End Property
        ''' <summary>
        ''' プロパティ - FocusName
        ''' </summary>
        ''' <remarks></remarks>
        Public Property FocusName() As String
            Get
                Return m_FocusName
            End Get
            Set(ByVal Value As String)
                m_FocusName = Value
            End Set
        End Property
    End Class
#End Region

#Region " イベント定義 "

    ' F1キー押下
    Protected Friend Event F1KeyDown()
    ' F2キー押下
    Protected Friend Event F2KeyDown()
    ' F3キー押下
    Protected Friend Event F3KeyDown()
    ' F4キー押下
    Protected Friend Event F4KeyDown()
    ' F5キー押下
    Protected Friend Event F5KeyDown()
    ' F6キー押下
    Protected Friend Event F6KeyDown()
    ' F7キー押下
    Protected Friend Event F7KeyDown()
    ' F8キー押下
    Protected Friend Event F8KeyDown()
    ' F9キー押下
    Protected Friend Event F9KeyDown()
    ' F10キー押下
    Protected Friend Event F10KeyDown()
    ' F11キー押下
    Protected Friend Event F11KeyDown()
    ' F12キー押下
    Protected Friend Event F12KeyDown()
    ' SHIFT+F1キー押下
    Protected Friend Event SF1KeyDown()
    ' SHIFT+F2キー押下
    Protected Friend Event SF2KeyDown()
    ' SHIFT+F3キー押下
    Protected Friend Event SF3KeyDown()
    ' SHIFT+F4キー押下
    Protected Friend Event SF4KeyDown()
    ' SHIFT+F5キー押下
    Protected Friend Event SF5KeyDown()
    ' SHIFT+F6キー押下
    Protected Friend Event SF6KeyDown()
    ' SHIFT+F7キー押下
    Protected Friend Event SF7KeyDown()
    ' SHIFT+F8キー押下
    Protected Friend Event SF8KeyDown()
    ' SHIFT+F9キー押下
    Protected Friend Event SF9KeyDown()
    ' SHIFT+F10キー押下
    Protected Friend Event SF10KeyDown()
    ' SHIFT+F11キー押下
    Protected Friend Event SF11KeyDown()
    ' SHIFT+F12キー押下
    Protected Friend Event SF12KeyDown()

#End Region

#Region " メンバー変数定義 "

    ' UserControlの名前
    Private m_UserControlNames As String()

    ' チェック状態表示変更の可否
    Private m_UseCheckNode As Boolean = True

    ' ノード情報を格納する配列
    Private NodeInfoCollection As New ArrayList

    ' 現在表示中の画面
    Private nowUclInstance As New TreePageBase

    'プログレスバーを追加
    Private prgWaitMsg As JalnorexProgressDialog = Nothing

#End Region

#Region " コンストラクタ - New()"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The move-item check box is hidden on every tree form. The wait dialog shown next stays
        ' open until the Finally block of CreateInstunce closes it.
        Me.chkBaseMoveItem.Visible = False
        ' プログレスバーを表示
        ShowWaitMsg()
    End Sub
#End Region

#Region " プロパティ - UserControlNames"

    ''' <summary>
    ''' プロパティ - UserControlNames
    ''' メイン画面に張りつけるユーザーコントロールを指定
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex"), _
   System.ComponentModel.Description("メイン画面に張りつけるユーザーコントロールを全て書いてください。")> _
    Public Property UserControlNames() As String()
        Get
            ' Each name is matched against simple class names in the concrete form's assembly by
            ' CreateInstunce, and yields at most one page control.
            Return m_UserControlNames
        End Get
        Set(ByVal value As String())
            m_UserControlNames = value
        End Set
    End Property

#End Region

#Region " プロパティ - UseCheckNode"
    ''' <summary>
    ''' プロパティ - UseCheckNode
    ''' チェックボックスの状態表示を変更するか否か
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.Description("チェックが付いているノードのみ移動する場合はTrue、全てのノードを移動する場合はFalse。"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property UseCheckNode() As Boolean
        Get
            Return m_UseCheckNode
        End Get
        Set(ByVal value As Boolean)
            m_UseCheckNode = value
            ' Setting this only repaints. The check states in NodeInfoCollection were taken at
            ' Load under the value in force then, while navigation and Closing read the current
            ' value.
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region " プロパティ - UseFixedArea"
    ' 固定領域を使用するかのフラグ
    Private m_UseFixedArea As Boolean = False
    ''' <summary>
    ''' プロパティ - UseFixedArea
    ''' 画面の下部の固定領域にラベルやテキストボックス等総て配置できる
    ''' </summary>
    ''' <remarks>下部の押さえておくべきところに注意事項や備考等を書ける。</remarks>
    <System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.Description("固定領域を使用する場合はTrue、使用しない場合はFalse。"), _
    System.ComponentModel.DefaultValue(False)> _
    Public Property UseFixedArea() As Boolean
        Get
            Return m_UseFixedArea
        End Get
        Set(ByVal Value As Boolean)
            'プロパティが設定されたことを記録
            m_UseFixedArea = Value
            If m_UseFixedArea Then
                ' The fixed bottom area is 80 pixels tall when enabled and collapsed to zero
                ' height otherwise.
                Me.pnlBaseFixedArea.Height = 80
            Else
                Me.pnlBaseFixedArea.Height = 0
            End If

            ' 強制的に画面を更新する(レイアウトをリセット）
            Me.Invalidate()

        End Set
    End Property
#End Region

#Region " イベント - TreeInputBase_Load(EventHandler)"
    ''' <summary>
    ''' Runs once at load: it optionally restores saved check states, then builds
    ''' NodeInfoCollection, which CreateInstunce and the navigation functions depend on.
    ''' </summary>
    Private Sub TreeInputBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' デザインモード時には処理、表示しない。
        If Me.DesignMode Then Exit Sub

        ' F2ボタンで表示される移動していいかのダイアログを消すため
        treBase.KeyActionMappings.Clear()

        If m_UseCheckNode Then

            Dim treeBaseLogicGw As New ServiceGateway.FwkTreeBaseLogicGW
            ' Saved states are fetched per user context and form ID, the same pair that Closing
            ' uses to store them.
            Dim treeBaseDataList() As TreeBaseData = treeBaseLogicGw.GetCheckState(UserContext, FormID)
            For Each treeBaseDatum As TreeBaseData In treeBaseDataList
                ' Saved entries whose key no longer exists in the tree are ignored. Nodes with no
                ' saved entry keep their designer check state.
                If (Not (treBase.GetNodeByKey(treeBaseDatum.NodeKey)) Is Nothing) Then
                    If treeBaseDatum.NodeChecked Then
                        treBase.GetNodeByKey(treeBaseDatum.NodeKey).CheckedState = CheckState.Checked
                    Else
                        treBase.GetNodeByKey(treeBaseDatum.NodeKey).CheckedState = CheckState.Unchecked
                    End If
                End If
            Next treeBaseDatum
        End If

        ' Built after the restore, so each NodeInfo starts with the restored check state rather
        ' than the designer one.
        MakeNodeInfoCollection(treBase.Nodes)

    End Sub

#End Region

#Region " イベント - btnBaseMoveNext_Click(EventHandler)"
    ''' <summary>
    ''' イベント - btnBaseMoveNext_Click(EventHandler)
    ''' 次へボタンのイベント処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub btnBaseMoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBaseMoveNext.Click
        ' Moves to the next node in depth-first order, skipping unchecked nodes when UseCheckNode
        ' is on. An active node must exist, because its key is the starting point.
        treeActiveControl(GetNextNodeKey(treBase.ActiveNode.Key))
    End Sub
#End Region

#Region " イベント - btnBaseMovePrevious_Click(EventHandler)"
    ''' <summary>
    ''' イベント - btnBaseMovePrevious_Click(EventHandler)
    ''' 前へボタンのイベント処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub btnBaseMovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBaseMovePrevious.Click
        ' Moves to the previous node in depth-first order, with the same skipping and wrap-around
        ' rules as the Next button.
        treeActiveControl(GetPreviousNodeKey(treBase.ActiveNode.Key))
    End Sub
#End Region

#Region " イベント - treBase_BeforeSelect(BeforeSelectEventHandler)"
    ''' <summary>
    ''' イベント - treBase_BeforeSelect(BeforeSelectEventHandler)
    ''' ノード選択移動時、前の画面を閉じ、次の画面を表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub treBase_BeforeSelect(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs) Handles treBase.BeforeSelect

        ' For an untagged node the selection still goes ahead, but the displayed page, scroll
        ' position and focus are left as they are.
        If e.NewSelections(0).Tag Is Nothing Then Exit Sub

        ' A tag such as "PageA,txtAddress,txtCode" gives the page PageA, scrolls to txtAddress and
        ' focuses txtCode.
        Dim tag As TagInfo = Me.SplitTag(e.NewSelections(0).Tag)

        Dim pageName As String = tag.PageName
        Dim locationName As String = tag.LocationName
        Dim focusName As String = tag.FocusName

        ' 現在表示している画面の名前と選択されたノードの持つTagの画面名が異なる場合は
        ' 現在表示している画面を閉じて選択されたノードの持つTagの画面を表示する
        If Me.nowUclInstance.Name <> pageName Then
            ' 前の画面を終了してOKかどうか返す
            If Me.nowUclInstance.PageBeforeSelect() Then
                ' A True result from PageBeforeSelect vetoes the move. The selection is cancelled
                ' and the active node is put back on the node that is still selected, so the tree
                ' and the shown page stay in step.
                e.Cancel = True
                Me.treBase.ActiveNode = Me.treBase.SelectedNodes(0)
                Exit Sub
            Else
                Me.treBase.Refresh()
                ' フォーカスの調整
                Me.treBase.Focus()

                ' 次の画面を表示する前にすでに持っているかどうか
                Dim uclBaseTemp As TreePageBase
                ' This pass only checks whether the page already exists. Its Visible = True is
                ' overridden by the next loop, which hides every page; the chosen page is shown at
                ' the end of the handler.
                For Each uclBaseTemp In Me.pnlBaseApp.Controls
                    ' すでに持っていればそれを使用
                    If uclBaseTemp.Name = pageName Then
                        uclBaseTemp.Visible = True
                        GoTo NEXTUSERCONTROL
                    End If
                Next
NEXTUSERCONTROL:
                ' 前の画面を隠す
                Me.pnlBaseApp.Hide()

                ' 新しくユーザーコントロールを作成して表示する準備
                For Each uclBaseTemp In Me.pnlBaseApp.Controls
                    ' Every page is hidden. Only the page with the matching name is linked to this
                    ' form and becomes current, and the others have their TreeBase link cleared.
                    ' If no page has the name, nowUclInstance stays the previous page and is shown
                    ' again below.
                    uclBaseTemp.Visible = False
                    If uclBaseTemp.Name = pageName Then
                        uclBaseTemp.TreeBase = Me
                        Me.nowUclInstance = uclBaseTemp
                        ' The help ID follows the control name of the page now shown.
                        Me.HelpID = uclBaseTemp.Name
                        '新しく選択されているユーザーコントロールを表示する直前の処理
                        Me.nowUclInstance.PageAfterSelect()
                        ' 表示は移動完了時に表示
                    Else
                        uclBaseTemp.TreeBase = Nothing
                    End If

                Next

            End If
        End If

        ' Focus and scrolling are applied even when the node belongs to the page already shown, so
        ' several nodes of one page can jump to different sections of it.
        If focusName <> "" Then
            Me.nowUclInstance.ActiveControl = UIUtil.FindControl(Me.nowUclInstance, focusName)
        End If

        ' 表示位置を設定
        Me.nowUclInstance.Location = pnlBaseApp.AutoScrollPosition

        ' コントロールスクロール
        If locationName <> "" Then
            ' Scrolls so that the named control sits 10 pixels below the top edge. For example, a
            ' control at Y = 250 gives a scroll position of 240.
            Me.pnlBaseApp.AutoScrollPosition = _
               New Point(0, _
                         UIUtil.FindControl(Me.nowUclInstance, locationName).Location.Y - 10)
        Else
            ' Without a location part the panel returns to its top.
            Me.pnlBaseApp.AutoScrollPosition = New Point(0, 0)
        End If

        ' ターゲットコントロールにフォーカスセット
        If focusName <> "" Then
            Me.nowUclInstance.ActiveControl = UIUtil.FindControl(Me.nowUclInstance, focusName)
        End If

        ' 次の画面を表示
        Me.nowUclInstance.Visible = True
        ' パネルを表示
        Me.pnlBaseApp.Show()
        ' 表示領域変更
        PageShift()
        ' フォーカスセット
        Me.nowUclInstance.Focus()
    End Sub
#End Region

#Region " イベント - treBase_AfterCheck(NodeEventHandler)"
    ''' <summary>
    ''' イベント - treBase_AfterCheck(NodeEventHandler)
    ''' チェックボックスの状態が変わったら、チェックの変更状態を一つにまとめる
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub treBase_AfterCheck(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles treBase.AfterCheck
        ' Copies the check box state into the matching NodeInfo, so navigation and Closing see it.
        ' Indeterminate counts as unchecked. The loop does not stop at the first match, so every
        ' entry with the key is updated.
        Dim nodeInfo As NodeInfo
        For Each nodeInfo In Me.NodeInfoCollection
            If nodeInfo.NodeKey = e.TreeNode.Key Then
                If e.TreeNode.CheckedState = CheckState.Checked Then
                    nodeInfo.CheckState = True
                Else
                    nodeInfo.CheckState = False
                End If
            End If
        Next
    End Sub
#End Region

#Region " イベント - TreeInputBase_Closing(CancelEventHandler)"
    ''' <summary>
    ''' イベント - TreeInputBase_Closing(CancelEventHandler)
    ''' 終了時、チェックの状態にかかわらずShell…のための処理(tmpShellの作成)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeInputBase_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Saving mirrors Load: nothing is stored when UseCheckNode is off.
        If m_UseCheckNode Then

            Dim treeBaseLogicGw As New ServiceGateway.FwkTreeBaseLogicGW

            Dim treeBaseDatum As TreeBaseData
            ' Sized from the list, so an empty list gives a zero-length array. Entries keep the
            ' depth-first order of NodeInfoCollection.
            Dim treeBaseDataList(Me.NodeInfoCollection.Count - 1) As TreeBaseData
            Dim intIndex As Integer = 0

            Dim nodeInfo As NodeInfo
            For Each nodeInfo In Me.NodeInfoCollection
                treeBaseDatum = New TreeBaseData
                treeBaseDatum.NodeKey = nodeInfo.NodeKey
                treeBaseDatum.NodeChecked = nodeInfo.CheckState
                treeBaseDataList(intIndex) = treeBaseDatum
                intIndex += 1
            Next nodeInfo

            ' Sends every state, checked or not, under the same user context and form ID that Load
            ' reads.
            treeBaseLogicGw.SetCheckState(UserContext, FormID, treeBaseDataList)

        End If

    End Sub
#End Region

#Region " ProtectedSub - CreateInstunce()"
    ''' <summary>
    ''' ProtectedSub - CreateInstunce
    ''' 起動時にユーザーコントロールが未生成なら、生成
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CreateInstunce()
        ' The Try ensures that the wait dialog opened by the constructor closes even on an early
        ' exit or an exception. The first page is chosen from NodeInfoCollection, so Load must
        ' already have filled it.
        Try
            ' ユーザーコントロールが作成れていない場合
            If m_UserControlNames Is Nothing Then Exit Sub

            'intIndex:起動済みの画面数をカウント
            Dim intIndex As Integer = 0
            '1画面あたりの表示率(全体÷UserControlの数)
            Dim userControlValue As Integer = 0
            ' Each page's integer share of the progress bar. For example, 3 pages give 33 each and
            ' reach 99 before the final jump to 100. An empty array makes this division throw, and
            ' Finally still closes the dialog.
            userControlValue = 100 \ m_UserControlNames.Length

            Dim uclBase As TreePageBase
            Dim nodeKey As String
            For Each userControlName As String In m_UserControlNames
                uclBase = Nothing

                ' Layoutデータのuclname と同じユーザーコントロールを表示する
                For Each userControlType As System.Type In Me.GetType().Assembly.GetTypes()
                    ' ユーザーコントロール名と同じであればそのユーザーコントロールを生成
                    If userControlType.Name = userControlName Then
                        ' The first type in the form's assembly whose simple name matches is
                        ' created with its parameterless constructor. It must be a TreePageBase,
                        ' or the cast throws.
                        uclBase = CType(System.Activator.CreateInstance(userControlType), TreePageBase)
                        Exit For
                    End If
                Next
                ' A name with no matching type is skipped without an error.
                If uclBase Is Nothing Then Continue For
                ' New pages start hidden and unlinked. BeforeSelect links and shows one page at a
                ' time.
                uclBase.Visible = False
                uclBase.TreeBase = Nothing
                ' 用意した画面格納パネルにユーザーコントロールを追加
                Me.pnlBaseApp.Controls.Add(uclBase)

                'プログレスバー進捗(画面を1つ追加するごとに表示率を増加)
                intIndex = intIndex + 1
                If Me.prgWaitMsg IsNot Nothing Then
                    ' This guard keeps the rounded steps from pushing the value past 100.
                    If (Me.prgWaitMsg.Value + userControlValue <= 100) Then
                        Me.prgWaitMsg.Value += userControlValue
                    End If
                End If
            Next

            ' 最初に表示する画面の割り当て
            For Each nodeInfo As NodeInfo In Me.NodeInfoCollection
                ' With UseCheckNode on, the first checked node in depth-first order opens first.
                ' Otherwise the first node whose tree node carries a Tag opens first.
                If m_UseCheckNode Then
                    If nodeInfo.CheckState Then
                        nodeKey = nodeInfo.NodeKey
                        Exit For
                    End If
                Else
                    If treBase.GetNodeByKey(nodeInfo.NodeKey).Tag IsNot Nothing Then
                        nodeKey = nodeInfo.NodeKey
                        Exit For
                    End If
                End If
            Next

            ' When no node qualified, nodeKey is still Nothing, which VB string equality treats
            ' like "". In that case the first root node is activated.
            If nodeKey = "" Then
                nodeKey = treBase.Nodes(0).Key
            End If

            'プログレスバー進捗(すべて生成して画面にAddし終わった後にプログレスバーを100にする)
            If Me.prgWaitMsg IsNot Nothing Then
                Me.prgWaitMsg.Value = 100
            End If
            ' その他の表示が必要なユーザーコントロールは処理によってすでに表示済
            treeActiveControl(nodeKey)
        Finally
            ' Closes the dialog on every path, including the early exit when no control names are
            ' set.
            Me.CloseWaitMsg()
        End Try
    End Sub

    ''' <summary>
    ''' Appends nodes in pre-order: each node comes before its children, and siblings keep tree
    ''' order. For example, A with children A1 and A2, followed by B, gives A, A1, A2, B. The list
    ''' is not cleared first, so a second call would append duplicates.
    ''' </summary>
    Private Sub MakeNodeInfoCollection(ByVal NodeColection As Infragistics.Win.UltraWinTree.TreeNodesCollection)
        ' Key,Pagename(Tagから取りだし),Checkstate というデータを作成する
        For Each node As Infragistics.Win.UltraWinTree.UltraTreeNode In NodeColection

            ' NodeInfoクラスのインスタンスを生成
            Dim nodeInfo As New NodeInfo
            nodeInfo.CheckState = False
            ' A check counts only when UseCheckNode is on, so with it off every entry starts
            ' unchecked.
            If (Me.m_UseCheckNode = True) AndAlso (node.CheckedState = CheckState.Checked) Then
                nodeInfo.CheckState = True
            End If
            nodeInfo.NodeKey = node.Key
            ' TagInfoクラスのインスタンスを生成
            Dim tagInfo As TagInfo = SplitTag(node.Tag)
            nodeInfo.PageName = tagInfo.PageName

            ' NodeInfoCollectionに保持されているNodeInfoを格納
            Me.NodeInfoCollection.Add(nodeInfo)

            ' 子要素が有る場合 -> 再起呼出し
            MakeNodeInfoCollection(node.Nodes)
        Next


    End Sub

    ''' <summary>
    ''' Returns the key of the entry after the current one in NodeInfoCollection, wrapping from the
    ''' end to the start. When UseCheckNode is on, unchecked entries are skipped.
    ''' </summary>
    Private Function GetNextNodeKey(ByVal NowActiveNodeKey As String) As String
        '現在いるノードの番号を算出

        Dim NowActiveNode As Integer = 0
        ' ノードが見つかった時点でループ終了するため、処理速度も最適、エレガント
        For Each nodeInfo As NodeInfo In NodeInfoCollection
            ' Leaves NowActiveNode at the matching index, or at Count when the key is not in the
            ' list.
            If NowActiveNodeKey = CType(Me.NodeInfoCollection.Item(NowActiveNode), NodeInfo).NodeKey Then
                Exit For
            End If
            NowActiveNode = NowActiveNode + 1
        Next

        '次のノードを算出
        Dim i As Integer = NowActiveNode + 1

        ' ノード名称を非表示にしている場合にも対応
        ' 目的としているノードの移動先がわかった時点でループ終了により効率化を図る
        ' エレガントでない場合はループブロック使用しない可能性もある
        If i > (NodeInfoCollection.Count - 1) Then
            ' Going past the end wraps to the first entry. For example, with 5 entries and the
            ' current one at index 4, i becomes 0.
            i = 0
        End If

        If Me.m_UseCheckNode Then
            Dim exitLoopF As Boolean = False
            Dim openedAll As Boolean = False
            ' Searches in two passes: from i to the end, then from 0 with openedAll set, where
            ' reaching the current entry ends the search. For example, with 5 entries, the current
            ' at 2 and {0, 2} checked, the first pass scans 3 and 4 and the second returns 0. With
            ' only 2 checked it returns 2, so the current node is kept.
            While exitLoopF = False
                For tmpi As Integer = i To (NodeInfoCollection.Count - 1)
                    If (DirectCast(Me.NodeInfoCollection.Item(tmpi), NodeInfo).CheckState) Then
                        i = tmpi
                        Exit While
                    Else
                        If openedAll AndAlso tmpi = NowActiveNode Then
                            i = tmpi
                            Exit While
                        End If
                    End If
                Next
                ' Reached when a pass ends without a hit. The next pass starts from the first
                ' entry and may stop on the current one.
                i = 0
                openedAll = True
            End While
        End If

        ' Without UseCheckNode this is simply the adjacent entry, whether checked, tagged or not.
        Return CType(NodeInfoCollection.Item(i), NodeInfo).NodeKey
    End Function

    ''' <summary>
    ''' The backward counterpart of GetNextNodeKey: it scans toward the start and wraps from the
    ''' first entry to the last.
    ''' </summary>
    Private Function GetPreviousNodeKey(ByVal NowActiveNodeKey As String) As String
        '現在いるノードの番号を算出
        Dim NowActiveNode As Integer = 0
        ' ノードが見つかった時点でループ終了するため、処理速度も最適、めちゃめちゃエレガント
        For Each nodeInfo As NodeInfo In NodeInfoCollection
            If NowActiveNodeKey = nodeInfo.NodeKey Then
                Exit For
            End If
            NowActiveNode = NowActiveNode + 1
        Next

        '前のノードを算出
        Dim i As Integer = (NowActiveNode - 1)

        ' ノード名称を非表示にしている場合にも対応
        ' 目的としているノードの移動先がわかった時点でループ終了により効率化を図る
        ' エレガントでない場合はループブロック使用しない可能性もある
        If 0 > i Then
            ' Going before the first entry wraps to the last. For example, the current at 0 of 5
            ' gives 4.
            i = NodeInfoCollection.Count - 1
        End If

        If Me.m_UseCheckNode Then
            Dim exitLoopF As Boolean = False
            Dim openedAll As Boolean = False
            ' Uses the same two-pass search going downward. For example, with 5 entries, the
            ' current at 1 and only 3 checked, the first pass scans 0, and the second starts at 4
            ' and returns 3.
            While exitLoopF = False
                For tmpi As Integer = i To 0 Step -1
                    If DirectCast(Me.NodeInfoCollection.Item(tmpi), NodeInfo).CheckState Then
                        i = tmpi
                        Exit While
                    Else
                        If openedAll AndAlso tmpi = NowActiveNode Then
                            i = tmpi
                            Exit While
                        End If
                    End If
                Next
                i = NodeInfoCollection.Count - 1
                openedAll = True
            End While
        End If

        Return CType(NodeInfoCollection.Item(i), NodeInfo).NodeKey
    End Function

    ''' <summary>
    ''' Activates a node by key. Its ancestors are expanded first so the node is visible in the
    ''' tree, then it becomes active and selected. The page switch for that selection is handled in
    ''' BeforeSelect.
    ''' </summary>
    Private Sub treeActiveControl(ByVal ActiveNodeKey As String)
        ' 選択されたノードの親要素を展開
        Dim Activekey As String = ActiveNodeKey
        Do
            ' Walks up one parent at a time and stops at a root node.
            If Me.treBase.GetNodeByKey(Activekey).Parent Is Nothing Then
                Exit Do
            End If
            Me.treBase.GetNodeByKey(Activekey).Parent.Expanded = True
            Activekey = Me.treBase.GetNodeByKey(Activekey).Parent.Key
        Loop

        ' 選択されたノードをアクティベート
        Me.treBase.ActiveNode = Me.treBase.GetNodeByKey(ActiveNodeKey)
        Me.treBase.ActiveNode.Selected = True
    End Sub
#End Region

#Region " イベント - uclBaseFunction_F<NUMBER>KeyDown()"
    ''' <summary>
    ''' イベント - uclBaseFunction_F1KeyDown()
    ''' F1キー押下された場合にユーザー定義のF1イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F1KeyDown() Handles uclBaseFunction.F1KeyDown

        ' Forwards F1 from the function-key control to the handlers of this form's own F1KeyDown
        ' event. The other plain and Shift keys below follow the same pattern.
        RaiseEvent F1KeyDown()

    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_F2KeyDown
    ''' F2キー押下された場合にユーザー定義のF2イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F2KeyDown() Handles uclBaseFunction.F2KeyDown

        ' Subscribers to F2KeyDown run before the built-in move to the previous node.
        RaiseEvent F2KeyDown()
        MovePrevious()

    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_F3KeyDown
    ''' F3キー押下された場合にユーザー定義のF3イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F3KeyDown() Handles uclBaseFunction.F3KeyDown

        ' Subscribers to F3KeyDown run before the built-in move to the next node.
        RaiseEvent F3KeyDown()
        MoveNext()

    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_F4KeyDown
    ''' F4キー押下された場合にユーザー定義のF4イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F4KeyDown() Handles uclBaseFunction.F4KeyDown
        RaiseEvent F4KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_F5KeyDown
    ''' F5キー押下された場合にユーザー定義のF5イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F5KeyDown() Handles uclBaseFunction.F5KeyDown
        RaiseEvent F5KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_F6KeyDown
    ''' F6キー押下された場合にユーザー定義のF6イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F6KeyDown() Handles uclBaseFunction.F6KeyDown
        RaiseEvent F6KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_F7KeyDown
    ''' F7キー押下された場合にユーザー定義のF7イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F7KeyDown() Handles uclBaseFunction.F7KeyDown
        RaiseEvent F7KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_F8KeyDown
    ''' F8キー押下された場合にユーザー定義のF8イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F8KeyDown() Handles uclBaseFunction.F8KeyDown
        RaiseEvent F8KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_F9KeyDown
    ''' F9キー押下された場合にユーザー定義のF9イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F9KeyDown() Handles uclBaseFunction.F9KeyDown
        RaiseEvent F9KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_F10KeyDown
    ''' F10キー押下された場合にユーザー定義のF10イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F10KeyDown() Handles uclBaseFunction.F10KeyDown
        RaiseEvent F10KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_F11KeyDown
    ''' F11キー押下された場合にユーザー定義のF11イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F11KeyDown() Handles uclBaseFunction.F11KeyDown
        RaiseEvent F11KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_F12KeyDown
    ''' F12キー押下された場合にユーザー定義のF12イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_F12KeyDown() Handles uclBaseFunction.F12KeyDown
        RaiseEvent F12KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF1KeyDown
    ''' SHIFT+F1キー押下された場合にユーザー定義のSF1イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF1KeyDown() Handles uclBaseFunction.SF1KeyDown
        ' The Shift variants are only forwarded and trigger no built-in navigation.
        RaiseEvent SF1KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_SF2KeyDown
    ''' SHIFT+F2キー押下された場合にユーザー定義のSF2イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF2KeyDown() Handles uclBaseFunction.SF2KeyDown
        RaiseEvent SF2KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF3KeyDown
    ''' SHIFT+F3キー押下された場合にユーザー定義のSF3イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF3KeyDown() Handles uclBaseFunction.SF3KeyDown
        RaiseEvent SF3KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF4KeyDown
    ''' SHIFT+F4キー押下された場合にユーザー定義のSF4イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF4KeyDown() Handles uclBaseFunction.SF4KeyDown
        RaiseEvent SF4KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_SF5KeyDown
    ''' SHIFT+F5キー押下された場合にユーザー定義のSF5イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF5KeyDown() Handles uclBaseFunction.SF5KeyDown
        RaiseEvent SF5KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF6KeyDown
    ''' SHIFT+F6キー押下された場合にユーザー定義のSF6イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF6KeyDown() Handles uclBaseFunction.SF6KeyDown
        RaiseEvent SF6KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF7KeyDown
    ''' SHIFT+F7キー押下された場合にユーザー定義のSF7イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF7KeyDown() Handles uclBaseFunction.SF7KeyDown
        RaiseEvent SF7KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF8KeyDown
    ''' SHIFT+F8キー押下された場合にユーザー定義のSF8イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF8KeyDown() Handles uclBaseFunction.SF8KeyDown
        RaiseEvent SF8KeyDown()
    End Sub
    ''' <summary>
    ''' イベント - uclBaseFunction_SF9KeyDown
    ''' SHIFT+F9キー押下された場合にユーザー定義のSF9イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF9KeyDown() Handles uclBaseFunction.SF9KeyDown
        RaiseEvent SF9KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF10KeyDown
    ''' SHIFT+F10キー押下された場合にユーザー定義のSF10イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF10KeyDown() Handles uclBaseFunction.SF10KeyDown
        RaiseEvent SF10KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF11KeyDown
    ''' SHIFT+F11キー押下された場合にユーザー定義のSF11イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF11KeyDown() Handles uclBaseFunction.SF11KeyDown
        RaiseEvent SF11KeyDown()
    End Sub

    ''' <summary>
    ''' イベント - uclBaseFunction_SF12KeyDown
    ''' SHIFT+F12キー押下された場合にユーザー定義のSF12イベント発生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uclBaseFunction_SF12KeyDown() Handles uclBaseFunction.SF12KeyDown
        RaiseEvent SF12KeyDown()
    End Sub


#End Region

#Region " Private Sub - PageShift()"
    ''' <summary>
    ''' ユーザーコントロールの表示領域変更
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PageShift()
        'パネルの高、幅がユーザーコントロールをよりも小さい場合は
        'スクロールバーを表示してユーザーコントロールの表示領域を変更
        If Me.pnlBaseApp.Width <= Me.nowUclInstance.initWidth And Me.pnlBaseApp.Height <= Me.nowUclInstance.initHeight Then
            ' When the panel is no wider and no taller than the page's initial size, the page
            ' keeps that size and the panel scrolls.
            Me.pnlBaseApp.AutoScroll = True
            Me.nowUclInstance.Height = Me.nowUclInstance.initHeight
            Me.nowUclInstance.Width = Me.nowUclInstance.initWidth
        ElseIf Me.pnlBaseApp.Width <= Me.nowUclInstance.initWidth And Me.pnlBaseApp.Height > Me.nowUclInstance.initHeight Then
            Me.pnlBaseApp.AutoScroll = True
            ' When the panel is narrower but taller, the width stays at its initial value. The
            ' height fills the panel minus the horizontal scroll bar and 3 pixels, so a panel 500
            ' high with a 17-pixel bar gives 480.
            Me.nowUclInstance.Height = Me.pnlBaseApp.Height - SystemInformation.HorizontalScrollBarHeight - 3
            Me.nowUclInstance.Width = Me.nowUclInstance.initWidth
        ElseIf Me.pnlBaseApp.Width > Me.nowUclInstance.initWidth And Me.pnlBaseApp.Height <= Me.nowUclInstance.initHeight Then
            Me.pnlBaseApp.AutoScroll = True
            Me.nowUclInstance.Height = Me.nowUclInstance.initHeight
            ' When the panel is wider but shorter, the height stays at its initial value. The
            ' width fills the panel minus the vertical scroll bar and 3 pixels.
            Me.nowUclInstance.Width = Me.pnlBaseApp.Width - SystemInformation.VerticalScrollBarWidth - 3
        Else
            ' When the panel is larger in both directions, scrolling is turned off and the page
            ' fills the panel exactly.
            Me.pnlBaseApp.AutoScroll = False
            Me.nowUclInstance.Height = Me.pnlBaseApp.Height
            Me.nowUclInstance.Width = Me.pnlBaseApp.Width

        End If
    End Sub
#End Region

#Region " イベント - TreeInputBase_Resize(EventHandler)"
    ''' <summary>
    ''' イベント - TreeInputBase_Resize(EventHandler)
    ''' 画面サイズを変更した時のイベント処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TreeInputBase_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A resize before any page is shown sizes the placeholder instance created with the field,
        ' which is never added to the panel.
        PageShift()
    End Sub
#End Region

#Region " Private Function - LastPageSerch()"
    ''' <summary>
    ''' Private Function - LastPageSerch
    ''' 最終入力チェック画面のページ名の初期設定
    ''' </summary>
    ''' <returns>ページ名</returns>
    ''' <remarks></remarks>
    Private Function LastPageSerch() As String

        ' Returns the page name of the last checked entry that has a page, in depth-first order,
        ' when UseCheckNode is on. If that yields nothing, it returns the last page name of any
        ' entry. For example, pages A, B and C with A and B checked give B.
        Dim tmpNodeInfo As New NodeInfo

        If Me.UseCheckNode Then
            For Each nodeInfo As NodeInfo In NodeInfoCollection
                If nodeInfo.PageName <> "" Then
                    If nodeInfo.CheckState Then
                        tmpNodeInfo.PageName = nodeInfo.PageName
                    End If
                End If
            Next nodeInfo
        End If
        ' This path is also taken whenever UseCheckNode is off, because the page name of
        ' tmpNodeInfo was never set.
        If tmpNodeInfo.PageName = "" Then
            For Each nodeInfo As NodeInfo In NodeInfoCollection
                If nodeInfo.PageName <> "" Then
                    tmpNodeInfo.PageName = nodeInfo.PageName
                End If
            Next nodeInfo
        End If

        Return tmpNodeInfo.PageName

    End Function
#End Region

#Region " Public Function - LastPageSerch(ByVal PageName As String)"

    ''' <summary>
    ''' Public Function - LastPageSerch
    ''' 最終入力チェック画面の最終入力チェック画面のページ名の処理
    ''' </summary>
    ''' <param name="PageName">最終入力チェック画面のページ名</param>
    ''' <returns>チェックフラグ</returns>
    ''' <remarks></remarks>
    Public Function LastPageSerch(ByVal PageName As String) As Boolean

        ' ツリー移動画面の初期設定
        Dim tmpPageName As String
        ' Returns True when PageName occurs at or after the first entry that carries the last page
        ' found above. For example, with entries A, B, C and last page B, the tail is B, C, so B
        ' and C give True and A gives False.
        tmpPageName = LastPageSerch()

        Dim LastListClass As New ArrayList

        Dim NodeFlag As Boolean = False
        For Each nodeInfo As NodeInfo In NodeInfoCollection
            ' ページ名が同じであればフラグを立てる
            If nodeInfo.PageName = tmpPageName Then
                NodeFlag = True
            End If

            ' フラグが立っていれば表示するノード
            If NodeFlag Then
                ' Once the first entry of that page is reached, it and every later entry join the
                ' tail.
                LastListClass.Add(nodeInfo)
            End If
        Next nodeInfo

        For Each nodeInfo As NodeInfo In LastListClass
            If nodeInfo.PageName = PageName Then
                Return True
            End If
        Next nodeInfo

        Return False

    End Function

#End Region

#Region "Private Function - SplitTag(ByVal Tag As Object) As TagInfo"
    ''' <summary>
    ''' Private Function - SplitTag
    ''' タグを分割する
    ''' </summary>
    '''<param name="Tag">Tag</param>
    '''<return>TagInfo</return>
    ''' <remarks></remarks>
    Private Function SplitTag(ByVal Tag As Object) As TagInfo

        ' Parses a node Tag of the form page,location,focus. For example, "PageA,,txtCode" gives
        ' the page PageA, no location and the focus control txtCode.
        Dim mTag As New TagInfo

        ' タグから画面名、ロケーション、フォーカスを取得
        If Not Tag Is Nothing Then
            ' Splits on commas without trimming, so spaces around a part remain in the name.
            Dim Tags As String() = CType(Tag, String).Split(","c)
            ' カンマで区切った文字の数
            Select Case Tags.Length
                ' With four or more parts no case matches, and every field keeps its empty
                ' default.
                Case 1
                    mTag.PageName = Tags(0)
                Case 2
                    mTag.PageName = Tags(0)
                    mTag.LocationName = Tags(1)
                Case 3
                    mTag.PageName = Tags(0)
                    mTag.LocationName = Tags(1)
                    mTag.FocusName = Tags(2)
            End Select
        End If

        Return mTag

    End Function
#End Region

#Region " Protected Sub - MoveNext()"
    ''' <summary>
    ''' 次へはメソッドで定義（アクティベート）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Sub MoveNext()
        ' Performs the same navigation as the Next button, available to derived forms and the F3
        ' handler. It needs an active node.
        treeActiveControl(GetNextNodeKey(treBase.ActiveNode.Key))
    End Sub

    ''' <summary>
    ''' 前へはメソッドで定義（アクティベート）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Sub MovePrevious()
        ' Performs the same navigation as the Previous button, used by the F2 handler. It needs an
        ' active node.
        treeActiveControl(GetPreviousNodeKey(treBase.ActiveNode.Key))
    End Sub
#End Region

#Region " ProtectedSub Wait Message"
    ''' <summary>
    ''' プログレスバーを表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowWaitMsg()
        ' An existing instance is reused, so a repeated call resets its text and shows it again
        ' rather than creating a second dialog.
        If Me.prgWaitMsg Is Nothing Then
            Me.prgWaitMsg = New JalnorexProgressDialog
        End If
        With Me.prgWaitMsg
            .Message = ControlChars.CrLf + "画面を表示します。しばらくお待ちください．．．"
            .Title = "インフォメーション"
            .Style = CType(1, Infragistics.Win.UltraWinProgressBar.ProgressBarStyle)
            .TextVisible = True
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' プログレスバーを閉じる
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CloseWaitMsg()
        ' 処理を行うプログレスバーがない場合
        If Me.prgWaitMsg Is Nothing Then Exit Sub
        'アクティブにしないと、バーが閉じない
        Me.Activate()
        Me.prgWaitMsg.Close()
    End Sub
#End Region

#Region " イベント - TreeInputBase_Closed(EventHandler)"
    Private Sub TreeInputBase_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub
#End Region

End Class
