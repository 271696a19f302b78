' Keeps one shared tree of open framework forms, rooted at the main menu, and opens, closes,
' arranges and resizes forms through it. Open and OpenReplace both lead into DoOpen. DoOpen looks
' up the target's class information (fetched once and cached), creates the form by reflection,
' gives it a copied user context and a process log, and links a new FormNode under the caller's
' node. OnClose writes the process log and moves the closing node's children onto its parent
' before detaching it. UserContext must be set before any open call, and m_FormOpenMode is set by
' the public open methods and read later in DoOpen.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Data.FwkConst
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway


''' <summary>
''' フォーム制御クラス。
''' </summary>
''' <remarks></remarks>
Public Class FormController

       ''' <summary>
       ''' Shared rather than per instance, so GetLastActivateForm and ActivateLastForm read the
       ''' same value. Nothing in this class assigns it, which is why ActivateLastForm checks it for
       ''' Nothing and disposal before use.
       ''' </summary>
       Friend Shared Property LastActivateForm As FormBase

#Region "コンストラクタ"

       ''' <summary>
       ''' The constructor is private so the only instance is the one held in m_FormController and
       ''' returned by Instance.
       ''' </summary>
       Private Sub New() : End Sub

#End Region

#Region "Property宣言"

       Public Shared ReadOnly Property Instance() As FormController
           Get
               Return m_FormController
           End Get
       End Property
       ''' <summary>
       ''' Created when the class is first used. Every caller of Instance shares this one form tree
       ''' and class-info cache.
       ''' </summary>
       Private Shared m_FormController As New FormController

       ''' <summary>
       ''' Base user context. Every open entry point checks it and it is passed to the class-info
       ''' lookup. It is assigned directly only to a form opened with no caller form; other forms
       ''' get a copy made by Copy2NewUserContext.
       ''' </summary>
       Public Property UserContext() As UserContextData
           Get
               Return Me.m_UserContext
           End Get
           Set(ByVal value As UserContextData)
               Me.m_UserContext = value
           End Set
       End Property
       Private m_UserContext As UserContextData


       ''' <summary>
       ''' The main menu is the form of the root node. This is Nothing before the first DoOpen with
       ''' no caller, and again after OnClose handles the root.
       ''' </summary>
       Public ReadOnly Property MainMenu() As Form
           Get
               If Me.m_RootNode Is Nothing Then
                   Return Nothing
               Else
                   Return Me.m_RootNode.Form
               End If
           End Get
       End Property

       ''' <summary>
       ''' True only when the most recent DoOpen reached its end. DoOpen resets it to False on
       ''' entry, so an early return or an exception leaves it False.
       ''' </summary>
       Public ReadOnly Property IsOpend() As Boolean
           Get
               Return Me.m_IsOpend
           End Get
       End Property

       Public ReadOnly Property RootNode() As FormNode
           Get
               Return Me.m_RootNode
           End Get
       End Property

       ''' <summary>
       ''' Set by AllLogOff before it starts closing forms.
       ''' </summary>
       Public Property IsLogOff() As Boolean
           Get
               Return Me.m_IsLogOff
           End Get
           Set(ByVal value As Boolean)
               Me.m_IsLogOff = value
           End Set
       End Property

#End Region

#Region "変数"

       '''' <summary>ルートノード</summary>
       Private m_RootNode As FormNode
       '''' <summary>クラス情報</summary>
       Private m_ClassInfoDatas() As ClassInfoData
       '''' <summary>フォームオープンモード</summary>
       Private m_FormOpenMode As FwkConst.FormOpenMode

       ''' <summary>
       ''' Raised by AllClose for the whole cascade, so any CloseAt call made meanwhile returns True
       ''' at once and closes nothing.
       ''' </summary>
       Private m_AllCloseingFlg As Boolean = False

       Private m_IsOpend As Boolean = False

       Private m_IsLogOff As Boolean = False

#End Region

#Region "兄弟フォーム判定"
       ''' <summary>
       ''' 引数に取ったフォームの兄弟フォームと同じフォームID
       ''' が存在するか返す
       ''' </summary>
       ''' <param name="form">チェック対象のフォーム</param>
       ''' <returns>兄弟フォームは同じフォームIDが存在するか返す</returns>
       Public Function IsExistSameFormIDSibling(ByVal form As FormBase) As Boolean
           '対象フォームのノードを検索する
           Dim Node = Me.FindFormNode(Me.m_RootNode, form)

           'ノードが見つからない場合はシステムエラー
           If (Node Is Nothing) Then
               Throw New Pap05InvalidOperationException("form がフォームツリーから見つかりませんでした。")
           End If

           ' Siblings are the other children of the parent node. The root has no parent, so for
           ' the main menu the result is always False.
           Node = Node.Parent

           If Node Is Nothing Then
               Return False
           End If

           For Each sibling As FormNode In Node.Children
               ' ReferenceEquals leaves out the form itself, so True means another form with the
               ' same FormID sits under the same parent, for example two copies of one screen
               ' opened from the same menu.
               If Not ReferenceEquals(sibling.Form, form) AndAlso
                   sibling.Form.FormID = form.FormID Then
                   Return True
               End If
           Next

           Return False

       End Function

#End Region

#Region "ウィンドウの深さ取得"
       ''' <summary>
       ''' 引数に指定されたフォームの深さを返す。
       ''' </summary>
       ''' <param name="form">チェック対象のフォーム</param>
       ''' <returns>フォームの深さを返す</returns>
       Public Function GetDepth(ByVal form As FormBase) As Integer
           '対象フォームのノードを検索する
           Dim Node = Me.FindFormNode(Me.m_RootNode, form)

           'ノードが見つからない場合はシステムエラー
           If (Node Is Nothing) Then
               Throw New Pap05InvalidOperationException("form がフォームツリーから見つかりませんでした。")
           End If
           ' Counts the node itself plus every ancestor, so the main menu has depth 1 and a form
           ' opened from it has depth 2.
           Dim retVal As Integer = 0

           '親をさかのぼっていく
           While Node IsNot Nothing
               retVal += 1
               Node = Node.Parent
           End While

           Return retVal
       End Function
#End Region

#Region "フォームオープン（オーバーロード）"

       Public Function Open(nextFormID As String, form As FormBase, _
                        Optional ByVal dataHolder As DataHolder = Nothing) As Boolean
           ' Convenience overload that opens with isSilentClose False.
           Return Open(nextFormID, form, False, dataHolder)
       End Function
       ''' <summary>
       ''' フォームオープン。
       ''' </summary>
       ''' <param name="nextFormID"></param>
       ''' <param name="form">呼び出し元フォーム</param>
       ''' <param name="isSilentClose"></param>
       ''' <param name="dataHolder">画面間引き出物</param>
       ''' <returns>正常終了ならTrue</returns>
       Public Function Open(nextFormID As String, form As FormBase, _
           isSilentClose As Boolean,
                        Optional ByVal dataHolder As DataHolder = Nothing) As Boolean

           ' Recorded before branching, so DoOpen stamps the new form with Open mode even when
           ' AlwaysReplaceForm routes the call through OpenReplace2, which leaves the mode
           ' unchanged.
           Me.m_FormOpenMode = FormOpenMode.Open

           '単純チェック
           If Me.UserContext Is Nothing Then
               Throw New Pap05InvalidOperationException("ユーザコンテキストが指定されていません。")
           End If

           ' With AlwaysReplaceForm off, the new form is stacked over the caller (overlap True).
           ' With it on, the call behaves like a replace and hides the caller, but the Open mode
           ' is kept.
           If LocalSettings.Instance.AlwaysReplaceForm = False Then
               Return Me.DoOpen(nextFormID, form, dataHolder, True, isSilentClose)
           Else
               Return Me.OpenReplace2(nextFormID, form, isSilentClose, dataHolder)
           End If

       End Function

#End Region

#Region "フォームオープン（置き換え）"

       Public Function OpenReplace(nextFormID As String, form As FormBase, _
           Optional ByVal dataHolder As DataHolder = Nothing) As Boolean
           ' Convenience overload that replaces with isSilentClose False.
           Return OpenReplace(nextFormID, form, False, dataHolder)
       End Function
       ''' <summary>
       ''' フォームオープン（現在の画面を閉じて画面移動）。
       ''' </summary>
       ''' <param name="nextFormID">移動先のフォームID</param>
       ''' <param name="form">呼び出し元フォーム</param>
       ''' <param name="dataHolder">画面間引き出物</param>
       ''' <returns>正常終了ならTrue</returns>
       Public Function OpenReplace(nextFormID As String, form As FormBase, _
                   isSilentClose As Boolean,
                        Optional ByVal dataHolder As DataHolder = Nothing) As Boolean

           Me.m_FormOpenMode = FormOpenMode.OpenReplace

           Return OpenReplace2(nextFormID, form, isSilentClose, dataHolder)
       End Function


       ''' <summary>
       ''' Shared replace path. It calls DoOpen with overlap False, so the caller is hidden after
       ''' the new form shows. The caller stays in the tree as the new form's parent, so OnClose
       ''' shows it again when the new form closes without a silent close.
       ''' </summary>
       Private Function OpenReplace2(nextFormID As String, form As FormBase, _
           isSilentClose As Boolean,
                        Optional ByVal dataHolder As DataHolder = Nothing) As Boolean

           '単純チェック
           If Me.UserContext Is Nothing Then
               Throw New Pap05InvalidOperationException("ユーザコンテキストが指定されていません。")
           End If

           If Me.DoOpen(nextFormID, form, dataHolder, False, isSilentClose) = False Then
               Return False
           Else
               Return True
           End If


       End Function

#End Region

#Region "フォームオープン（追加）"

       ''' <summary>
       ''' フォームオープン（追加）。
       ''' </summary>
       ''' <param name="nextFormID">移動先フォームID</param>
       ''' <param name="form">呼び出し元フォーム</param>
       ''' <param name="dataHolder">画面間引き出物</param>
       ''' <returns>正常終了ならTrue</returns>
       Public Function OpenAppend(nextFormID As String, form As FormBase, _
                        Optional ByVal dataHolder As DataHolder = Nothing) As Boolean

           '単純チェック
           If Me.UserContext Is Nothing Then
               Throw New Pap05InvalidOperationException("ユーザコンテキストが指定されていません。")
           End If


           '年度取得
           Dim SubSystemVersion As Integer = 0

           If form IsNot Nothing Then
               SubSystemVersion = form.UserContext.SubSystemVersion
           End If


           '移動先のクラス情報を取得する
           Dim classInfo As ClassInfoData = Me.FindClassInfo(nextFormID, SubSystemVersion)

           'クラス情報が見つからない場合はシステムエラー
           If (classInfo Is Nothing) Then
               Throw New Pap05InvalidOperationException("クラス情報が見つかりませんでした。画面 ID : " & nextFormID & " / 年度 : " & SubSystemVersion.ToString)
           End If

           '移動先フォームのインスタンスを生成
           Dim nextForm As FormBase = DirectCast( _
                           InstanceUtil.CreateInstance2( _
                               classInfo.AssemblyFile, classInfo.ClassName, InstanceUtil.PathType.Relative, classInfo.IsSystem, True, New Object() {}), _
                           FormBase)

           'フォームインスタンスが見つからない場合はシステムエラー
           If (nextForm Is Nothing) Then
               Throw New Pap05InvalidOperationException("画面 ID : " & nextFormID & " が見つかりませんでした。")
           End If

           ' FormID and HelpID come from the created form's control Name, not from nextFormID.
           ' FindForm also matches on Name.
           nextForm.FormID = nextForm.Name
           nextForm.HelpID = nextForm.Name
           nextForm.DataHolder = dataHolder
           ' Unlike DoOpen, an appended form is never linked into the form tree. It is marked
           ' modal and owned by the caller instead, so tree lookups such as FindParentForm and
           ' HasChildren return Nothing or False for it.
           nextForm.IsModalDialog = True
           nextForm.Owner = form

           nextForm.SetFormOpenMode(FormOpenMode.OpenAppend)

           If form IsNot Nothing Then
               nextForm.UserContext = Me.Copy2NewUserContext(form.UserContext)
           Else
               nextForm.UserContext = Me.UserContext
           End If

           ' An ObjectDisposedException from Show means the form was disposed while it was
           ' loading. That is treated as success, and FormOpend is skipped.
           Try
               nextForm.Show()
               nextForm.BringToFront()
           Catch ex As ObjectDisposedException
               Return True
           End Try

           'フォームの Load などによってこの中で
           '新しい画面をオープンされる場合があり
           '閉じられている場合もあるので返す
           If nextForm.IsClosed Then Return True

           ' Confirms that the caller's own class entry exists for its version. The found entry is
           ' not used beyond raising an error when it is missing.
           If form IsNot Nothing Then
               Dim targetForm As ClassInfoData = Me.FindClassInfo(form.FormID, form.UserContext.SubSystemVersion)
               If (targetForm Is Nothing) Then
                   Throw New Pap05InvalidOperationException("クラス情報が見つかりませんでした。画面 ID : " & form.FormID & " / 年度 : " & form.UserContext.SubSystemVersion.ToString())
               End If
           End If

           ' Runs only for a form that survived Show, after all the properties above have been
           ' assigned.
           nextForm.FormOpend()

           Return True
       End Function

       ''' <summary>
       ''' フォームオープン（追加）。
       ''' </summary>
       ''' <param name="nextForm">移動先フォーム</param>
       ''' <param name="form">呼び出し元フォーム</param>
       ''' <param name="dataHolder">画面間引き出物</param>
       ''' <returns>正常終了ならTrue</returns>
       Public Function OpenAppend(ByVal nextForm As FormBase, ByVal form As FormBase, _
                     Optional ByVal dataHolder As DataHolder = Nothing) As Boolean
           If Me.UserContext Is Nothing Then
               Throw New Pap05InvalidOperationException("ユーザコンテキストが指定されていません。")
           End If

           nextForm.FormID = nextForm.Name
           nextForm.HelpID = nextForm.Name
           nextForm.DataHolder = dataHolder
           nextForm.IsModalDialog = True

           nextForm.SetFormOpenMode(FormOpenMode.OpenAppend)

           If form IsNot Nothing Then
               nextForm.UserContext = Me.Copy2NewUserContext(form.UserContext)
           Else
               nextForm.UserContext = Me.UserContext
           End If

           Try
               nextForm.Show()
               nextForm.BringToFront()
           Catch ex As ObjectDisposedException
               Return True
           End Try

           'フォームの Load などによってこの中で
           '新しい画面をオープンされる場合があり
           '閉じられている場合もあるので返す
           If nextForm.IsClosed Then Return True

           nextForm.FormOpend()

           Return True
       End Function
#End Region

#Region "フォームクローズ"

       ''' <summary>
       ''' フォームクローズ時の処理
       ''' </summary>
       ''' <param name="form"></param>
       Public Sub OnClose(ByVal form As FormBase)
           '引数に指定されたインスタンスのノードを検索する
           Dim targetNode As FormNode = Me.FindFormNode(Me.m_RootNode, form)

           'ノードが見つからない場合はシステムエラー
           If (targetNode Is Nothing) Then
               ' A form outside the tree (for example one opened by OpenAppend or ShowDialog) ends
               ' here with an exception.
               Throw New Pap05InvalidOperationException("form がフォームツリーから見つかりませんでした。")
           End If

           'プロセスログ終了処理
           Dim fwkProcessLoggingLogicGW As FwkProcessLoggingLogicGW = New FwkProcessLoggingLogicGW()
           ' The process log is written before any change to the tree, so it is recorded for the
           ' root too, under the form's FormID.
           fwkProcessLoggingLogicGW.EntryLog(form.UserContext, form.ProcessLog, form.FormID)

           If targetNode Is Me.m_RootNode Then
               'ルート（メインメニュー）画面を閉じようとしている場合
               'アプリケーション全体を終了する（ログオフ時はここにくる）
               System.Windows.Forms.Application.Exit()
               ' Cleared after the exit request so that MainMenu returns Nothing and a later
               ' DoOpen with no caller could create a new root.
               Me.m_RootNode = Nothing
               Exit Sub
           End If

           '閉じるウィンドウの子ウィンドウを閉じるウィンドウの親に付け替える
           Dim child As FormNode
           ' Children are moved up one level, not closed. For example, closing B in root→B→C
           ' leaves C directly under root, so C's own later OnClose still finds a parent.
           For Each child In targetNode.Children
               child.Parent = targetNode.Parent
               targetNode.Parent.Children.Add(child)
           Next

           '閉じるウィンドウを自分の親の子リストから外す
           Dim i As Integer
           ' Removal is by reference. The children appended just above come after the closing
           ' node, so the search still reaches it.
           For i = 0 To targetNode.Parent.Children.Count - 1
               If ReferenceEquals(targetNode.Parent.Children(i), targetNode) Then
                   targetNode.Parent.Children.RemoveAt(i)
                   Exit For
               End If

           Next

           '閉じるウィンドウの親ウィンドウを表示する

           If Not form.IsSilentClose Then
               If Not targetNode.Parent.Form.Visible Then
                   targetNode.Parent.Form.Show()
               End If
               targetNode.Parent.Form.Activate()
               targetNode.Parent.Form.Refresh()

               targetNode.Parent.Form.ChildFormClosed(targetNode.FormName)
           End If

       End Sub

#End Region

#Region "フォームオープンコア処理"

       ''' <summary>
       ''' フォームオープンコア処理
       ''' </summary>
       ''' <param name="nextFormID">移動先のフォームID</param>
       ''' <param name="form">呼び出し元フォーム</param>
       ''' <param name="dataHolder">画面間引き出物</param>
       ''' <param name="overlap">上に重ねて表示する場合はTrue</param>
       ''' <returns>正常終了ならTrue</returns>
       Private Function DoOpen(ByVal nextFormID As String, ByVal form As FormBase, _
                               ByVal dataHolder As DataHolder, ByVal overlap As Boolean, _
                               ByVal isSilentClose As Boolean) As Boolean
           'フォームオープンフラグ初期化
           m_IsOpend = False

           Dim ret As Boolean = True
           If Not ret Then
               Return False
           End If

           'システムエラーチェック
           If Me.m_RootNode IsNot Nothing OrElse form IsNot Nothing Then
               If Me.m_RootNode Is Nothing OrElse form Is Nothing Then
                   Throw New Pap05InvalidOperationException("フォームツリーの同期が崩れています。")
               End If
           End If

           '年度取得
           Dim SubSystemVersion As Integer = 0
           If form IsNot Nothing Then
               SubSystemVersion = form.UserContext.SubSystemVersion
           End If

           '移動先のクラス情報を取得する
           Dim classInfo As ClassInfoData = Me.FindClassInfo(nextFormID, SubSystemVersion)

           'クラス情報が見つからない場合はシステムエラー
           If (classInfo Is Nothing) Then
               Throw New Pap05InvalidOperationException("クラス情報が見つかりませんでした。画面 ID : " & nextFormID & " / 年度 : " & SubSystemVersion.ToString)
           End If

           '移動先フォームのインスタンスを生成
           Dim nextForm As FormBase = DirectCast( _
                           InstanceUtil.CreateInstance2( _
                               classInfo.AssemblyFile, classInfo.ClassName, InstanceUtil.PathType.Relative, classInfo.IsSystem, True, New Object() {}), _
                           FormBase)
           'フォームインスタンスが見つからない場合はシステムエラー
           If (nextForm Is Nothing) Then
               Throw New Pap05InvalidOperationException("画面 ID : " & nextFormID & " が見つかりませんでした。")
           End If

           nextForm.FormID = nextForm.Name
           nextForm.HelpID = nextForm.Name
           nextForm.DataHolder = dataHolder
           ' The mode comes from the field set by the public entry point that led here.
           nextForm.SetFormOpenMode(Me.m_FormOpenMode)
           If form IsNot Nothing Then
               nextForm.UserContext = Me.Copy2NewUserContext(form.UserContext)
           Else
               nextForm.UserContext = Me.UserContext
           End If


           ' The new form's process log continues from the caller's log, or starts from none for
           ' the root. OnClose later writes it through EntryLog.
           Dim fwkProcessLoggingLogicGW As FwkProcessLoggingLogicGW = New FwkProcessLoggingLogicGW()
           If form Is Nothing Then
               nextForm.ProcessLog = fwkProcessLoggingLogicGW.GetStartLogInfo(nextForm.UserContext, Nothing)
           Else
               nextForm.ProcessLog = fwkProcessLoggingLogicGW.GetStartLogInfo(nextForm.UserContext, form.ProcessLog)
           End If

           ' Silent close is only ever switched on here, never off, so a form class that already
           ' sets IsSilentClose keeps it.
           If isSilentClose AndAlso nextForm.IsSilentClose = False Then
               nextForm.IsSilentClose = True
           End If

           ' A new root is created only on the first open. Every later open adds a child under the
           ' caller's node.
           If Me.m_RootNode Is Nothing Then
               'ルート（メインメニュー）画面を開こうとしている場合
               Me.m_RootNode = New FormNode
               Me.m_RootNode.Form = nextForm
           Else
               '対象のフォームノードを検索する
               Dim targetNode As FormNode = Me.FindFormNode(Me.m_RootNode, form)
               'ノードが見つからない場合はシステムエラー
               If (targetNode Is Nothing) Then
                   Throw New Pap05InvalidOperationException("form がフォームツリーから見つかりませんでした。")
               End If

               Dim newNode As New FormNode

               newNode.Form = nextForm

               newNode.Parent = targetNode

               targetNode.Children.Add(newNode)
           End If

           ' The node is linked before Show, so code running during the new form's load already
           ' sees it in the tree; for example, FindParentForm returns the caller.
           Try
               nextForm.Show()

           Catch ex As ObjectDisposedException
               Return True
           End Try

           'フォームの Load などによってこの中で
           '新しい画面をオープンされる場合があり
           '閉じられている場合もあるので返す
           If nextForm.IsClosed Then Return True

           ' Only a form that ended up visible is brought forward. For stacked opens, DoEvents
           ' first lets pending window messages run.
           If nextForm.Visible Then
               If overlap Then
                   System.Windows.Forms.Application.DoEvents()
               End If
               nextForm.Activate()
               nextForm.BringToFront()
           End If

           ' Hiding the caller only on replace keeps it in the tree, so it can be shown again when
           ' its child closes.
           If form IsNot Nothing AndAlso Not overlap Then
               form.Hide()
           End If

           nextForm.FormOpend()

           'フォームオープンフラグ設定
           m_IsOpend = True

           Return True

       End Function

#End Region


#Region "クリア"
       ''' <summary>
       ''' Walks up from Form through its ancestors until it finds one whose FormID equals
       ''' BaseFormName, collecting every form passed on the way (and Form itself when MeClose is
       ''' True), then closes the collected forms that are still open. The base form stays open. If
       ''' no ancestor matches, it returns False and closes nothing. Example: with Menu→A→B→C,
       ''' CloseAt(C, "A") closes B only; with MeClose it closes C, then B.
       ''' </summary>
       Public Function CloseAt(Form As FormBase, BaseFormName As String, Optional MeClose As Boolean = False) As Boolean
           If m_AllCloseingFlg = True Then Return True
           Dim ff As FormBase()
           Dim sIdx As Integer = -1

           If MeClose Then
               sIdx = sIdx + 1
               ReDim Preserve ff(sIdx)
               ff(sIdx) = Form
           End If

           Dim fform As FormBase
           ' Instance is this same object, so the walk uses this tree. A form outside the tree has
           ' no parent, which leads to the False return.
           fform = Instance.FindParentForm(Form)
           While fform IsNot Nothing
               If fform.FormID = BaseFormName Then Exit While
               sIdx = sIdx + 1
               ReDim Preserve ff(sIdx)
               ff(sIdx) = fform
               fform = Instance.FindParentForm(fform)
           End While

           If fform Is Nothing Then
               Return False
           End If

           ' ff stays Nothing when the direct parent is already the base and MeClose is False.
           ' Nothing is closed then, but the result is still True.
           If ff IsNot Nothing Then
               For Each f As FormBase In ff
                   If f.IsClosed = False Then f.Close()
               Next
           End If
           Return True


       End Function

       ''' <summary>
       ''' Tries each base name in order and stops at the first one that matches. Names that do not
       ''' match close nothing, so only the forms below that first matching base are closed.
       ''' </summary>
       Public Function CloseAt(Form As FormBase, BaseFormName As String(), Optional MeClose As Boolean = False) As Boolean
           For Each sName As String In BaseFormName
               If CloseAt(Form, sName, MeClose) Then Return True
           Next
           Return False

       End Function

       ''' <summary>
       ''' クリア。
       ''' </summary>
       ''' <remarks></remarks>
       Public Function AllClose() As Boolean

           ' Stays False if the root is missing. Otherwise it is the result of closing the root's
           ' descendants.
           Dim ret As Boolean = False
           Try

               m_AllCloseingFlg = True
               Dim targetNode As FormNode
               targetNode = Me.m_RootNode

               'ルートノードが見つからない場合はシステムエラー
               If (targetNode Is Nothing) Then
                   Throw New Pap05InvalidOperationException("トップメニュー がフォームツリーから見つかりませんでした。")
               End If

               'Rootは閉じない、アプリケーションが終了して子がnothingとなって戻ってくるため、
               'Rootからの子を閉じる（LogoffからはRoot［１つ目］を閉じるだけ）
               ' The forms are closed on the calling (UI) thread; AllClose returns after every
               ' child under the root has been handled. The root itself is not closed here.
               ret = Me.AllCloseChildren(targetNode)

           Finally
               ' Reset in Finally so that an exception during the cascade does not leave CloseAt
               ' disabled.
               m_AllCloseingFlg = False
           End Try


           Return ret

       End Function

       ''' <summary>
       ''' Depth-first: each child's subtree is emptied before the child itself is closed. The loop
       ''' always takes Children(0), so it moves on only when the closed node has left Children, as
       ''' OnClose does.
       ''' </summary>
       Private Function AllCloseChildren(ByVal nodeParent As FormNode) As Boolean

           Dim clearNode As FormNode = Nothing
           Try
               Dim targetNode As FormNode
               targetNode = nodeParent

               'ルートノードが見つからない場合はシステムエラー
               If (targetNode Is Nothing) Then
                   Throw New Pap05InvalidOperationException("対象フォームが見つかりませんでした。")
               End If

               While targetNode.Children.Count <> 0
                   clearNode = CType(targetNode.Children(0), FormNode)
                   If AllCloseChildren(clearNode) = False Then
                       Return False
                   End If
                   clearNode.Form.Close()
                   ' A form that is still open after Close (for example, closing was cancelled) is
                   ' activated, and False stops the whole cascade, leaving the remaining forms
                   ' open.
                   If clearNode.Form IsNot Nothing AndAlso Not clearNode.Form.IsClosed Then
                       clearNode.Form.Activate()
                       Return False
                   End If

               End While

               Return True
           Catch ex As Exception
               ' Any exception also ends the cascade with False, after activating the form that
               ' was being closed.
               clearNode.Form.Activate()
               Return False
           End Try
       End Function

       ''' <summary>
       ''' メインメニュー以下のウィンドウをデフォルトサイズに戻す
       ''' </summary>
       ''' <remarks></remarks>
       Public Sub AllDefaultSize(ByVal nodeParent As FormNode)

           Try
               Dim targetNode As FormNode
               targetNode = nodeParent

               If (targetNode Is Nothing) Then
                   Throw New Pap05InvalidOperationException("対象フォームが見つかりませんでした。")
               End If

               ' Made visible temporarily so the state and size changes also apply to hidden
               ' forms. The original visibility is restored afterwards.
               Dim lastState As Boolean = targetNode.Form.Visible
               targetNode.Form.Visible = True

               ' A minimized form passes through Normal and back, so it ends up minimized again.
               If targetNode.Form.WindowState = FormWindowState.Minimized Then
                   targetNode.Form.WindowState = FormWindowState.Normal
                   targetNode.Form.WindowState = FormWindowState.Minimized
               End If
               If targetNode.Form.WindowState = FormWindowState.Maximized Then
                   targetNode.Form.WindowState = FormWindowState.Normal
               End If
               ' Forms flagged IsExpansioned keep their current size. All others return to
               ' DesignSize.
               If targetNode.Form.IsExpansioned = False Then
                   targetNode.Form.Size = targetNode.Form.DesignSize
               End If

               targetNode.Form.Visible = lastState
               Dim clearNode As FormNode
               ' Each level catches its own exceptions, so a failure in one subtree does not stop
               ' the walk over its siblings.
               For Each clearNode In targetNode.Children
                   Call AllDefaultSize(clearNode)
               Next
           Catch ex As Exception
           End Try

       End Sub


#End Region


#Region "ウィンドウを整列する"
       ''' <summary>
       ''' Tiles every tree form sharing the given form's FormID vertically across the working area
       ''' of the monitor nearest that form, in FormComparer order. With one match or none, nothing
       ''' moves. Example: three matches on a 1040-pixel working area get height 346 each, at
       ''' offsets 0, 346 and 692 from the top.
       ''' </summary>
       Public Function ShowWindow(ByVal form As FormBase) As Boolean

           'ルートノードが見つからない場合はシステムエラー
           If (Me.m_RootNode Is Nothing) Then
               Throw New Pap05InvalidOperationException("トップメニュー がフォームツリーから見つかりませんでした。")
           End If

           Dim sameFormArr As New ArrayList
           sameFormArr = GetSameFormIDArr(form.FormID, Me.m_RootNode, sameFormArr)

           If sameFormArr.Count > 1 Then
               Dim defMonitor As Screen = MonitorController.GetNearestMonitor(form)
               ' Integer division, so any remainder pixels stay unused at the bottom of the
               ' working area.
               Dim Y_SIZE As Integer = defMonitor.WorkingArea.Height \ sameFormArr.Count
               Dim x As Integer = defMonitor.WorkingArea.Left
               Dim y As Integer = defMonitor.WorkingArea.Top
               Dim frmcom As New FormComparer()
               sameFormArr.Sort(frmcom)
               Dim i As Integer = 0
               Dim f As FormBase
               For i = 0 To sameFormArr.Count - 1
                   f = CType(sameFormArr.Item(i), FormBase)
                   ' KeepSize is cleared and the window restored to Normal before the new location
                   ' and height are applied.
                   f.KeepSize = False
                   f.WindowState = FormWindowState.Normal
                   f.Location = New Point(x, y)
                   f.Height = Y_SIZE
                   f.Activate()

                   y += Y_SIZE
               Next
               ' The first form in sorted order ends up active after all the others have been
               ' activated in turn.
               CType(sameFormArr.Item(0), FormBase).Activate()
           End If

           Return True
       End Function

       ''' <summary>
       ''' Pre-order walk that appends each matching form to frmArr and returns the same list, so
       ''' the root's match, if any, comes first.
       ''' </summary>
       Private Function GetSameFormIDArr(ByVal formID As String, ByVal node As FormNode, _
                                        ByVal frmArr As ArrayList) As ArrayList
           '比較対象のIDと同じ画面であればリストに格納
           If node.Form.FormID = formID Then frmArr.Add(node.Form)

           Dim child As FormNode
           For Each child In node.Children
               frmArr = GetSameFormIDArr(formID, child, frmArr)
           Next

           Return frmArr

       End Function
#End Region

#Region "モーダルダイアログ表示"

       ''' <summary>
       ''' モーダルダイアログ表示。
       ''' </summary>
       ''' <param name="dialog">表示するダイアログ</param>
       ''' <param name="ownerForm">オーナーフォーム</param>
       ''' <param name="dataHolder">画面間引出物</param>
       ''' <returns>DialogResult</returns>
       Public Function ShowDialog(ByVal dialog As FormBase, ByVal ownerForm As FormBase, _
                                  Optional ByVal dataHolder As DataHolder = Nothing) As DialogResult

           dialog.FormID = dialog.Name
           dialog.HelpID = dialog.Name
           dialog.DataHolder = dataHolder
           ' The dialog gets a copy of the owner's context, so the owner must already carry a
           ' UserContext.
           dialog.UserContext = Me.Copy2NewUserContext(ownerForm.UserContext)
           dialog.IsModalDialog = True

           dialog.SetFormOpenMode(FwkConst.FormOpenMode.OpenDialog)
           dialog.StartPosition = FormStartPosition.CenterParent

           ' HasModal stays True on the owner for the whole time the dialog is up. It is reset in
           ' Finally even when showing the dialog throws.
           ownerForm.HasModal = True

           ' The dialog is handed to the owner through AddChildModalForm unless the
           ' DisableAutoDispose registry setting reads "Y".
           If Library.RegUtil.GetSettingString("DisableAutoDispose", Nothing) <> "Y" Then
               ownerForm.AddChildModalForm(dialog)
           End If

           Dim ret As DialogResult

           Try
               Dim fwkProcessLoggingLogicGW As FwkProcessLoggingLogicGW = New FwkProcessLoggingLogicGW()
               dialog.ProcessLog = fwkProcessLoggingLogicGW.GetStartLogInfo(dialog.UserContext, ownerForm.ProcessLog)

               If TypeOf ownerForm Is MenuBase Then
                   DirectCast(ownerForm, MenuBase).txtMenuOder.Focus()
               End If

               ret = dialog.ShowDialog(ownerForm)

               If dialog IsNot Nothing Then
                   ' Dialog entries are logged under the form ID with a ★ appended.
                   fwkProcessLoggingLogicGW.EntryLog(dialog.UserContext, dialog.ProcessLog, dialog.FormID & "★")
               End If
           Finally
               ownerForm.HasModal = False
           End Try
           ' FormOpend runs only after the modal dialog has returned.
           dialog.FormOpend()
           ownerForm.BringToFront()
           ownerForm.Activate()

           Return ret
       End Function

#End Region

#Region "フォームノード検索（内部用）"

       ''' <summary>
       ''' Pre-order search by control Name that returns the first match. With duplicate screens,
       ''' the copy found earliest in pre-order (root first, then earlier-opened branches) wins.
       ''' </summary>
       Friend Function FindForm(ByVal node As FormNode, ByVal formID As String) As FormBase
           If node.Form.Name = formID Then
               Return node.Form
           Else
               Dim child As FormNode
               For Each child In node.Children
                   Dim form As FormBase = Me.FindForm(child, formID)
                   If form IsNot Nothing Then
                       Return form
                   End If
               Next
           End If
           Return Nothing
       End Function

       ''' <summary>個別画面のフォームノード検索。</summary>
       Private Function FindFormNode(ByVal node As FormNode, ByVal form As FormBase) As FormNode
           If ReferenceEquals(node.Form, form) Then
               'フォームを見つけた場合
               Return node
           Else
               Dim child As FormNode
               For Each child In node.Children
                   Dim targetNode As FormNode = Me.FindFormNode(child, form)
                   If targetNode IsNot Nothing Then
                       Return targetNode
                   End If
               Next
           End If

           '見つからない場合
           Return Nothing

       End Function

       ''' <summary>
       ''' Returns the ancestor that sits directly under the root, or the node itself when it is the
       ''' root or a child of the root. Example: for root→A→B→C, C gives A.
       ''' </summary>
       Private Function FindParentNode(ByVal node As FormNode) As FormNode
           If node.Parent Is Nothing OrElse node.Parent.Parent Is Nothing Then
               Return node
           Else
               While True
                   Dim targetNode As FormNode = Me.FindParentNode(node.Parent)
                   If targetNode IsNot Nothing Then
                       Return targetNode
                   End If
               End While
           End If
           Return Nothing
       End Function

       ''' <summary>
       ''' Collects every visited form into frmary in pre-order until the target is found. The list
       ''' then ends with the target, after the branches explored before it.
       ''' </summary>
       Private Function SeachFormObject(ByVal node As FormNode, ByVal form As FormBase, _
                   ByVal frmary As ArrayList) As FormNode

           frmary.Add(node.Form)

           If ReferenceEquals(node.Form, form) Then
               'フォームを見つけた場合
               Return node
           Else
               Dim child As FormNode
               For Each child In node.Children
                   Dim targetNode As FormNode = Me.SeachFormObject(child, form, frmary)
                   If targetNode IsNot Nothing Then
                       Return targetNode
                   End If
               Next
           End If

           '見つからない場合
           Return Nothing

       End Function

       Private Function GetFormArray(ByVal node As FormNode, ByVal moto As FormBase) As ArrayList
           Dim frmary As New ArrayList
           SeachFormObject(node, moto, frmary)
           Return frmary
       End Function

       ''' <summary>
       ''' From the top-level branch containing motoForm, returns the forms visited in pre-order up
       ''' to and including motoForm. Example: root→A→{B,C} with motoForm C gives [A, B, C]. The
       ''' result is Nothing when motoForm is the root.
       ''' </summary>
       Public Function GetFormNodeArray(ByVal motoForm As FormBase) As ArrayList

           Dim targetNode As FormNode = FindFormNode(Me.m_RootNode, motoForm)

           targetNode = FindParentNode(targetNode)

           If targetNode.Parent Is Nothing Then
               Return Nothing
           End If

           Return GetFormArray(targetNode, motoForm)

       End Function

#End Region

#Region "その他"

       ''' <summary>クラス情報検索</summary>
       Private Function FindClassInfo(ByVal formID As String, ByVal SubSystemVersion As Integer) As ClassInfoData

           ' Class information is fetched once for all forms and kept for the life of this
           ' instance. A non-zero result code raises an exception and nothing is cached.
           If Me.m_ClassInfoDatas Is Nothing Then
               'クラス情報をキャッシュしていない場合
               'クラス情報を取得する
               Dim fwkClassInfoLogicGW As FwkClassInfoLogicGW = New FwkClassInfoLogicGW()

               'すべて検索（画面オープン順序等で値が検索できないものがり　サーバ処理は行う）
               Dim results As ClassInfoResultData = fwkClassInfoLogicGW.GetClassInfoAboutForm(UserContext)

               'クラス情報取得結果のエラーチェック
               If results.Code <> 0 Then
                   Throw New Pap05Exception("クラス情報が取得できません。(" & results.Code.ToString() & ":" & results.Message & ")")
               End If

               Me.m_ClassInfoDatas = results.ClassInfoDatas
           End If

           'キャッシュしているクラス情報から、対象をチェックする
           'クラス情報が見つからない場合はシステムエラー
           Dim findata As ClassInfoData = Nothing
           ' Every entry is scanned, and the last one in list order with the same class name and a
           ' version not above the requested one wins. Example: entries for versions 1, 3 and 5 in
           ' that order and a request for 4 give version 3. The result is Nothing when none match.
           For Each classinfo As ClassInfoData In m_ClassInfoDatas
               If classinfo.ClassName = formID AndAlso classinfo.SubSystemVersion <= SubSystemVersion Then
                   findata = classinfo
               End If
           Next

           FindClassInfo = findata

       End Function

       ''' <summary>
       ''' Builds a new UserContextData with its own Komonsaki and User objects, so setting these
       ''' fields on the copy leaves the source unchanged. Only the listed fields are carried over.
       ''' moto, moto.Komonsaki and moto.User must all be non-Nothing.
       ''' </summary>
       Public Function Copy2NewUserContext(ByVal moto As UserContextData) As UserContextData
           Dim copy As New UserContextData
           copy.IsKanendo = moto.IsKanendo
           copy.JimushoID = moto.JimushoID
           copy.SubSystemID = moto.SubSystemID
           copy.SubSystemVersion = moto.SubSystemVersion
           copy.IsEtax = moto.IsEtax

           copy.AuthKey = moto.AuthKey
           copy.GroupID = moto.GroupID
           copy.LoginGroupID = moto.LoginGroupID

           copy.Komonsaki = New KomonsakiSelectData
           copy.Komonsaki.BusinessKbn = moto.Komonsaki.BusinessKbn
           copy.Komonsaki.FromBasicJigyoNendo = moto.Komonsaki.FromBasicJigyoNendo
           copy.Komonsaki.FromJigyoNendo = moto.Komonsaki.FromJigyoNendo
           copy.Komonsaki.GroupNumber = moto.Komonsaki.GroupNumber
           copy.Komonsaki.IsKomonsakiChange = moto.Komonsaki.IsKomonsakiChange
           copy.Komonsaki.KomonsakiID = moto.Komonsaki.KomonsakiID
           copy.Komonsaki.Kubun = moto.Komonsaki.Kubun
           copy.Komonsaki.MultiSelect = moto.Komonsaki.MultiSelect
           copy.Komonsaki.NaibuID = moto.Komonsaki.NaibuID
           copy.Komonsaki.Name = moto.Komonsaki.Name
           copy.Komonsaki.ToBasicJigyoNendo = moto.Komonsaki.ToBasicJigyoNendo
           copy.Komonsaki.ToJigyoNendo = moto.Komonsaki.ToJigyoNendo
           copy.Komonsaki.ShimebiMonth = moto.Komonsaki.ShimebiMonth
           copy.Komonsaki.ShimebiDay = moto.Komonsaki.ShimebiDay

           copy.User = New UserData()
           copy.User.UserID = moto.User.UserID
           copy.User.Password = moto.User.Password
           copy.User.IsAdminiPermission = moto.User.IsAdminiPermission
           copy.User.IsKomonsakiUser = moto.User.IsKomonsakiUser
           copy.User.GroupKbn = moto.User.GroupKbn

           Return copy

       End Function

       ''' <summary>
       ''' Returns Nothing both for a form outside the tree and for the main menu, which has no
       ''' parent.
       ''' </summary>
       Public Function FindParentForm(ByVal form As FormBase) As FormBase
           Dim targetNode As FormNode = Me.FindFormNode(Me.m_RootNode, form)
           If (targetNode Is Nothing) Then
               'チェック対象のフォームのノードがない場合
               Return Nothing
           Else
               If (targetNode.Parent Is Nothing) Then
                   Return Nothing
               Else
                   Return targetNode.Parent.Form
               End If
           End If
       End Function

       ''' <summary>
       ''' False for a form outside the tree or a leaf; True only when its node has at least one
       ''' child.
       ''' </summary>
       Public Function HasChildren(ByVal form As FormBase) As Boolean
           Dim hasChild As Boolean = True
           'チェック対象のフォームのノードがない場合、または子がない場合はFalse
           Dim targetNode As FormNode = Me.FindFormNode(Me.m_RootNode, form)
           If targetNode Is Nothing OrElse targetNode.Children.Count = 0 Then
               Return False
           End If
           Return hasChild


       End Function

       ''' <summary>
       ''' True when the root has no children, or exactly one child while the side menu is shown.
       ''' Two or more children always give False.
       ''' </summary>
       Public Function IsCloseEPAP() As Boolean
           Dim epapCount = Instance.RootNode.Children.Count

           If epapCount >= 2 Then
               Return False
           ElseIf epapCount = 1 AndAlso SideMenuController.IsShowSideMenu = False Then
               Return False
           End If

           Return True

       End Function

       Public Function IsCloudClose() As Boolean
           Return KigyoAllCloseCheck(Instance.RootNode)

       End Function

       ''' <summary>
       ''' True only when every form in the subtree, starting with the node itself, has one of the
       ''' three names listed. A single other form anywhere gives False.
       ''' </summary>
       Private Function KigyoAllCloseCheck(ByVal node As FormNode) As Boolean

           If node.Form.Name = "frmCmmCloudKigyoTopMenu" Or
              node.Form.Name = "frmCmmSideMenu" Or
              node.Form.Name = "frmCmmCloudKigyoMenu" Then

           Else
               Return False
           End If

           For Each child As FormNode In node.Children
               Dim ret = KigyoAllCloseCheck(child)
               If Not ret Then
                   Return False
               End If
           Next

           Return True

       End Function

       ''' <summary>
       ''' クラウド事業等でアクティブなログオフ機能
       ''' </summary>
       ''' <remarks></remarks>
       Public Sub AllLogOff()
           ' IsLogOff is set first, then all forms under the root are closed. The main menu is
           ' closed only if every one of them closed.
           Me.IsLogOff = True
           Dim ret As Boolean = Me.AllClose
           If ret = True Then
               Me.RootNode.Form.Close()
           End If
       End Sub

       Public Function GetLastActivateForm() As FormBase
           Return FormController.LastActivateForm
       End Function

       ''' <summary>
       ''' 最後にアクティブだったフォームを、閉じられていなければアクティブにします。
       ''' </summary>
       Public Sub ActivateLastForm()
           ' IsDisposed is checked because the stored form may have been closed and disposed since
           ' it was last activated.
           If FormController.LastActivateForm IsNot Nothing AndAlso Not FormController.LastActivateForm.IsDisposed Then
               FormController.LastActivateForm.Activate()
           End If
       End Sub
#End Region

#Region "フォームノードクラス"
       ''' <summary>
       ''' Tree node holding one form, its parent (Nothing for the root) and its child nodes in the
       ''' order they were added. DoOpen and OnClose keep the parent and child links in step.
       ''' </summary>
       Public Class FormNode

#Region "コンストラクタ"
           Public Sub New()
           End Sub
#End Region

#Region "Property宣言"
           Public Property Form() As FormBase
               Get
                   Return Me.m_Form
               End Get
               Set(ByVal value As FormBase)
                   Me.m_Form = value
                   ' The name is captured when the form is set, so OnClose can report the child's
                   ' name to its parent. Setting Nothing throws here because Name is read from the
                   ' value.
                   Me.m_FormName = value.Name
               End Set
           End Property
           Private m_Form As FormBase

           Public Property Parent() As FormNode
               Get
                   Return Me.m_Parent
               End Get
               Set(ByVal value As FormNode)
                   Me.m_Parent = value
               End Set
           End Property
           Private m_Parent As FormNode

           Public ReadOnly Property Children() As ArrayList
               Get
                   Return Me.m_Children
               End Get
           End Property
           Private m_Children As New ArrayList

           Public ReadOnly Property FormName() As String
               Get
                   Return Me.m_FormName
               End Get
           End Property
           Private m_FormName As String


#End Region

       End Class
#End Region

#Region "IComparer実装クラス"


       ''' <summary>
       ''' Orders forms by a numeric key: SubSystemVersion×10^8, plus start year×10^4, month×100 and
       ''' day of Komonsaki.FromJigyoNendo. Since year×10^4 stays below 10^8 for any year under
       ''' 10000, a higher version always sorts later, and the date parts only break ties.
       ''' </summary>
       Private Class FormComparer
           Implements IComparer
           Public Order As Windows.Forms.SortOrder
           Sub New()
               Order = Windows.Forms.SortOrder.Ascending
           End Sub

           Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
               Dim fx As FormBase = CType(x, FormBase)
               Dim fy As FormBase = CType(y, FormBase)
               Dim fromDate As Long = fx.UserContext.SubSystemVersion * 100000000L +
                                       fx.UserContext.Komonsaki.FromJigyoNendo.Year * 10000L +
                                       fx.UserContext.Komonsaki.FromJigyoNendo.Month * 100L +
                                       fx.UserContext.Komonsaki.FromJigyoNendo.Day

               ' The second key is built from y in the same way as the first is from x.
               Dim toDate As Long = fy.UserContext.SubSystemVersion * 100000000L +
                                       fy.UserContext.Komonsaki.FromJigyoNendo.Year * 10000L +
                                       fy.UserContext.Komonsaki.FromJigyoNendo.Month * 100L +
                                       fy.UserContext.Komonsaki.FromJigyoNendo.Day

               Dim intRet As Integer
               ' The Long difference is reduced to -1, 0 or 1, so a large gap between keys never
               ' has to fit in the Integer result.
               Dim longRet As Long = fromDate - toDate
               If longRet < 0 Then
                   intRet = -1
               ElseIf longRet > 0 Then
                   intRet = 1
               Else
                   intRet = 0
               End If
               ' The constructor sets Ascending. Descending simply negates the comparison.
               If Order = SortOrder.Descending Then
                   intRet = 0 - intRet
               End If
               Return intRet
           End Function
       End Class


#End Region


   End Class
