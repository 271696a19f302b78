' Base user control for pages hosted inside a TreeInputBase2 form. It relays the host's key and
' move-button events to derived pages, exposes the host's function, header, tree and status bar
' controls, and offers helpers to navigate, select tree nodes, and set or clear error markers on
' child controls. The host reference in m_TreeBase must be assigned before Load, because the Load
' handler reads its IsExpansion and UserContext to decide on size expansion; only after that does
' the page record its initial size. The navigation helpers and the IsLastPage/IsLastNode
' properties reach the host through FindForm instead, so they only work once the page sits on a
' TreeInputBase2 form. The Overridable hooks PageBeforeSelect, PageAfterSelect, PageCheck and
' PageSave have empty bodies here, so the Boolean ones return False unless a derived page
' overrides them.
Option Explicit On
Option Strict On

Imports Jalnorex.Pap05.Framework.Library
Imports System.ComponentModel
Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.BaseGrid
Imports Jalnorex.Pap05.Framework.Data

<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersion("3.10.0")> _
Public Class TreePageBase2
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Backing field for RaisePageSelect; within this class it is only read and written through
    ''' that property.
    ''' </summary>
    Private m_RaisePageSelect As Boolean = False
    ''' <summary>
    ''' Set the first time the page becomes visible at runtime; VisibleChanged checks it to return
    ''' early on every later visibility change.
    ''' </summary>
    Private IsLoad As Boolean = False
    ''' <summary>
    ''' Host form whose events are relayed. Because the field is declared WithEvents, assigning
    ''' another form through TreeBase moves the handlers below from the old form to the new one.
    ''' While the field is Nothing, no relayed event fires.
    ''' </summary>
    Protected WithEvents m_TreeBase As TreeInputBase2
    ''' <summary>
    ''' Page width and height are captured at the end of Load, after any size expansion, so both
    ''' hold the expanded size when expansion ran.
    ''' </summary>
    Protected Friend initWidth As Integer = 0
    Protected Friend initHeight As Integer = 0

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' TreeInputBaseへの参照
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> Public Property TreeBase() As TreeInputBase2
        Get
            Return m_TreeBase
        End Get
        Set(ByVal Value As TreeInputBase2)
            Me.m_TreeBase = Value
        End Set
    End Property

    ''' <summary>
    ''' Re-raised copies of the host's F1 to F12 key events. Derived pages handle these instead of
    ''' subscribing to the host directly, and Protected Friend limits subscribers to derived classes
    ''' and the same assembly.
    ''' </summary>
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

    'move_enter_change
    Protected Friend Event SF1KeyDown()
    ''' <summary>
    ''' Second set of key events, SF1 to SF12, relayed in the same way as the F-key events.
    ''' </summary>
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
    '2008-06-25
    Protected Friend Event Click_btnBaseMoveNext()
    ''' <summary>
    ''' Relayed move-next and move-previous button clicks of the host.
    ''' </summary>
    Protected Friend Event Click_btnBaseMovePrevious()

    ''' <summary>
    ''' 別Pageに移動時にコールされる関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Overridable Function PageBeforeSelect() As Boolean

    End Function

    ''' <summary>
    ''' 別Pageに移動後にコールされる関数
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Overridable Sub PageAfterSelect()

    End Sub

    ''' <summary>
    ''' 次へ移動ボタン押下時にコールされる関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Overridable Function PageCheck() As Boolean

    End Function

    ''' <summary>
    ''' 新規ボタン、削除ボタン、終了ボタン押下時にコールされる関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Overridable Function PageSave() As Boolean

    End Function

#Region "TreeInputBaseKEY入力イベント"

    ''' <summary>
    ''' Each handler below only forwards the host event of the same name, with no arguments and no
    ''' filtering, so derived pages see events in the order the host raises them.
    ''' </summary>
    Private Sub m_TreeBase_F1KeyDown() Handles m_TreeBase.F1KeyDown
        RaiseEvent F1KeyDown()
    End Sub

    Private Sub m_TreeBase_F2KeyDown() Handles m_TreeBase.F2KeyDown
        RaiseEvent F2KeyDown()
    End Sub

    Private Sub m_TreeBase_F3KeyDown() Handles m_TreeBase.F3KeyDown
        RaiseEvent F3KeyDown()
    End Sub

    Private Sub m_TreeBase_F4KeyDown() Handles m_TreeBase.F4KeyDown
        RaiseEvent F4KeyDown()
    End Sub

    Private Sub m_TreeBase_F5KeyDown() Handles m_TreeBase.F5KeyDown
        RaiseEvent F5KeyDown()
    End Sub

    Private Sub m_TreeBase_F6KeyDown() Handles m_TreeBase.F6KeyDown
        RaiseEvent F6KeyDown()
    End Sub

    Private Sub m_TreeBase_F7KeyDown() Handles m_TreeBase.F7KeyDown
        RaiseEvent F7KeyDown()
    End Sub

    Private Sub m_TreeBase_F8KeyDown() Handles m_TreeBase.F8KeyDown
        RaiseEvent F8KeyDown()
    End Sub

    Private Sub m_TreeBase_F9KeyDown() Handles m_TreeBase.F9KeyDown
        RaiseEvent F9KeyDown()
    End Sub

    Private Sub m_TreeBase_F10KeyDown() Handles m_TreeBase.F10KeyDown
        RaiseEvent F10KeyDown()
    End Sub

    Private Sub m_TreeBase_F11KeyDown() Handles m_TreeBase.F11KeyDown
        RaiseEvent F11KeyDown()
    End Sub

    Private Sub m_TreeBase_F12KeyDown() Handles m_TreeBase.F12KeyDown
        RaiseEvent F12KeyDown()
    End Sub

    'move_enter_change
    Private Sub m_TreeBase_SF1KeyDown() Handles m_TreeBase.SF1KeyDown
        RaiseEvent SF1KeyDown()
    End Sub

    Private Sub m_TreeBase_SF2KeyDown() Handles m_TreeBase.SF2KeyDown
        RaiseEvent SF2KeyDown()
    End Sub

    Private Sub m_TreeBase_SF3KeyDown() Handles m_TreeBase.SF3KeyDown
        RaiseEvent SF3KeyDown()
    End Sub

    Private Sub m_TreeBase_SF4KeyDown() Handles m_TreeBase.SF4KeyDown
        RaiseEvent SF4KeyDown()

    End Sub

    Private Sub m_TreeBase_SF5KeyDown() Handles m_TreeBase.SF5KeyDown
        RaiseEvent SF5KeyDown()
    End Sub

    Private Sub m_TreeBase_SF6KeyDown() Handles m_TreeBase.SF6KeyDown
        RaiseEvent SF6KeyDown()
    End Sub

    Private Sub m_TreeBase_SF7KeyDown() Handles m_TreeBase.SF7KeyDown
        RaiseEvent SF7KeyDown()
    End Sub

    Private Sub m_TreeBase_SF8KeyDown() Handles m_TreeBase.SF8KeyDown
        RaiseEvent SF8KeyDown()
    End Sub

    Private Sub m_TreeBase_SF9KeyDown() Handles m_TreeBase.SF9KeyDown
        RaiseEvent SF9KeyDown()
    End Sub

    Private Sub m_TreeBase_SF10KeyDown() Handles m_TreeBase.SF10KeyDown
        RaiseEvent SF10KeyDown()
    End Sub

    Private Sub m_TreeBase_SF11KeyDown() Handles m_TreeBase.SF11KeyDown
        RaiseEvent SF11KeyDown()
    End Sub

    Private Sub m_TreeBase_SF12KeyDown() Handles m_TreeBase.SF12KeyDown
        RaiseEvent SF12KeyDown()
    End Sub

    '2008-06-25
    Private Sub m_TreeBase_Click_btnBaseMoveNext() Handles m_TreeBase.Click_btnBaseMoveNext
        RaiseEvent Click_btnBaseMoveNext()
    End Sub

    Private Sub m_TreeBase_Click_btnBaseMovePrevious() Handles m_TreeBase.Click_btnBaseMovePrevious
        RaiseEvent Click_btnBaseMovePrevious()
    End Sub

#End Region

    Private Sub TreePageBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Returning in design mode keeps the designer from reading the registry setting and the
        ' host reference.
        If Me.DesignMode Then Return

        Dim strUISizeDemoString As String

        ' Reads the UISizeDemo setting; a Nothing result is treated as "N" by the branch below.
        strUISizeDemoString = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("UISizeDemo", Nothing)

        If strUISizeDemoString Is Nothing Then
            strUISizeDemoString = "N"

        Else
            ' Normalises the value, so " y " or "y" both become "Y" and enable expansion below.
            strUISizeDemoString = strUISizeDemoString.Trim.ToUpper()
        End If

        ' Expansion runs when either the host asks for it or the setting is Y; for example,
        ' IsExpansion False with the setting "n" skips it. Throws if m_TreeBase was not assigned
        ' before Load.
        If m_TreeBase.IsExpansion OrElse strUISizeDemoString = "Y" Then
            Jalnorex.Pap05.Framework.UI.SizeChangeController.FormExpansion(Me, Me.TreeBase.UserContext)
        End If
        ' Captured after expansion so that the stored size is the one actually in use.
        Me.initHeight = Me.Height
        Me.initWidth = Me.Width

        ' The confirmation button does not run its click on Enter, and MoveShiftEnter is switched
        ' on for it.
        Me.btnAffirmation.ExecuteEnterClick = False
        Me.btnAffirmation.MoveShiftEnter = True


    End Sub

    ''' <summary>
    ''' 指定したキーのノードへ移動する
    ''' </summary>
    ''' <param name="NodeKey">ノードのキー</param>
    ''' <remarks></remarks>
    Protected Sub PageChanger(ByVal NodeKey As String)
        ' Requires the page to be hosted on a TreeInputBase2 form. CType throws for another form
        ' type, and a Nothing FindForm makes the next line throw.
        Dim objTreeBase As TreeInputBase2 = CType(Me.FindForm, TreeInputBase2)
        ' When the tree has no nodes there is nothing to select, so the method leaves the tree
        ' untouched.
        If objTreeBase.treBase.GetNodeCount(True) = 0 Then
            Return
        End If

        ' Marks the node selected and then makes it the active node; both steps look the node up
        ' by the same key.
        objTreeBase.treBase.GetNodeByKey(NodeKey).Selected = True
        objTreeBase.treBase.ActiveNode = objTreeBase.treBase.GetNodeByKey(NodeKey)
    End Sub

#Region "Designプロパティ"

    ''' <summary>
    ''' 同じPageを持つノードに移動したときにPageBeforeSelectイベント、PageAfterSelectイベントを発生させる場合はTrue、発生させない場合はFalse。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(False), Category("Jalnorex"), Description("同じPageを持つノードに移動したときにPageBeforeSelectイベント、PageAfterSelectイベントを発生させる場合はTrue、発生させない場合はFalse。")> Public Property RaisePageSelect() As Boolean
        Get
            Return Me.m_RaisePageSelect
        End Get
        Set(ByVal Value As Boolean)
            Me.m_RaisePageSelect = Value
        End Set
    End Property

    ''' <summary>
    ''' btnAffirmationの表示・非表示及び位置を操作するために宣言したVisbleプロパティ。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("確認ボタンを使用する場合はTrue、使用しない場合はFalse。"), Category("Jalnorex")> Public Property UseAffirmationButton() As Boolean
        Get
            ' There is no backing field: the button's own visibility is the state, so hiding
            ' btnAffirmation in code also changes this value.
            Return Me.btnAffirmation.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.btnAffirmation.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' 現在自分が最終ページだったらTrue、それ以外ならFalseを返します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("現在自分が最終ページだったらTrue、それ以外ならFalseを返します。"), Category("Jalnorex"), Browsable(False)> Public ReadOnly Property IsLastPage() As Boolean
        Get
            ' Asks the host whether this page, identified by its control Name, is the last one;
            ' renaming the page changes what the host looks up.
            Return CType(Me.FindForm, TreeInputBase2).LastPageSerch(Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' 現在自分が最終ノードだったらTrue、それ以外ならFalseを返します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("現在自分が最終ページだったらTrue、それ以外ならFalseを返します。"), Category("Jalnorex"), Browsable(False)> Public ReadOnly Property IsLastNode() As Boolean
        Get
            ' Uses the active tree node's key, so an active node is required. TreeControler
            ' returns Nothing in design mode or without a host, and either case throws here.
            Return CType(Me.FindForm, TreeInputBase2).LastNodeSerch(TreeControler.ActiveNode.Key)
        End Get
    End Property

    ''' <summary>
    ''' ファンクションコントロールの状態を変更できます。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("ファンクションコントロールの状態を変更できます。"), Category("Jalnorex"), Browsable(False)> Public Property FunctionControler() As Jalnorex.Pap05.Framework.UI.JalnorexFunctionControl
        Get
            ' Returns Nothing in the designer or before TreeBase is assigned, so callers must
            ' check the result before using it.
            If DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            Else
                Return TreeBase.uclBaseFunction
            End If
        End Get
        Set(ByVal Value As Jalnorex.Pap05.Framework.UI.JalnorexFunctionControl)
            ' The setter has no such guard: it replaces the host's control reference directly and
            ' throws when TreeBase is Nothing.
            Me.TreeBase.uclBaseFunction = Value
        End Set
    End Property

    ''' <summary>
    ''' ヘッダコントロールの状態を変更できます。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("ヘッダコントロールの状態を変更できます。"), Category("Jalnorex"), Browsable(False)> Public Property HeaderControler() As Jalnorex.Pap05.Framework.UI.JalnorexHeaderControl
        Get
            ' Same guard and setter behaviour as FunctionControler, applied to the host's header
            ' control.
            If DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            Else
                Return TreeBase.uclBaseHeader

            End If
        End Get
        Set(ByVal Value As Jalnorex.Pap05.Framework.UI.JalnorexHeaderControl)
            Me.TreeBase.uclBaseHeader = Value
        End Set
    End Property

    ''' <summary>
    ''' ツリーコントロールの状態を変更できます。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("ツリーコントロールの状態を変更できます。"), Category("Jalnorex"), Browsable(False)> Public Property TreeControler() As Jalnorex.Pap05.Framework.UI.JalnorexTree
        Get
            ' Same guard pattern; IsLastNode depends on this getter returning the host's tree.
            If DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            Else
                Return TreeBase.treBase
            End If
        End Get
        Set(ByVal Value As Jalnorex.Pap05.Framework.UI.JalnorexTree)
            Me.TreeBase.treBase = Value
        End Set
    End Property

    ''' <summary>
    ''' ステータスバーコントロールの状態を変更できます。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("ステータスバーコントロールの状態を変更できます。"), Category("Jalnorex"), Browsable(False)> Public Property StatusBarControler() As Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
        Get
            ' Same guard pattern, applied to the host's status bar.
            If DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            Else
                Return Me.TreeBase.JalnorexStatusBar1
            End If
        End Get
        Set(ByVal Value As Jalnorex.Pap05.Framework.UI.JalnorexStatusBar)
            Me.TreeBase.JalnorexStatusBar1 = Value
        End Set
    End Property

#End Region

#Region "エラーフィールドSet・Clear処理"

    ''' <summary>
    ''' エラーフィールドにデータをいれる
    ''' </summary>
    ''' <param name="ErrorCol">データ</param>
    ''' <remarks></remarks>
    Protected Sub SetErrorField(ByVal ErrorCol As ErrorFieldInfoCollection)
        ' Walks the collection by index, so an empty collection does nothing. Entries whose named
        ' control is not found, or whose control lacks the error interface, are skipped without
        ' notice.
        For i As Integer = 0 To ErrorCol.Count - 1
            Dim strErrorSet As ErrorFieldInfoData = ErrorCol.GetErrorFieldInfoData(i)
            ' Looks the control up by the field name, starting from this page.
            Dim obj As Object = UIUtil.FindControl(Me, strErrorSet.ErrorField)
            If obj Is Nothing Then
                Continue For
            End If

            ' The interface is matched by its name through reflection rather than by a type check;
            ' only matching controls receive the caption and text.
            If Not obj.GetType.GetInterface("IJalnorexErrorControl") Is Nothing Then
                Dim ErrorControl As IJalnorexErrorControl = CType(obj, IJalnorexErrorControl)
                ErrorControl.SetError(strErrorSet.ErrorMessageCaption, strErrorSet.ErrorMessageText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' エラーフィールドのすべてをクリアにする
    ''' </summary>
    ''' <param name="HParent">クリア開始点（コントロールの親から指定してください。）</param>
    ''' <remarks></remarks>
    Protected Sub ClearErrorField(ByVal HParent As System.Windows.Forms.Control)

        ' Depth-first over all descendants of HParent; HParent itself is not checked.
        For Each ChildControl As System.Windows.Forms.Control In HParent.Controls
            ' インターフェイスの確認
            If Not ChildControl.GetType.GetInterface("IJalnorexErrorControl") Is Nothing Then
                Dim ErrorControl As IJalnorexErrorControl = CType(ChildControl, IJalnorexErrorControl)
                ' Only controls that already report an error get ClearError.
                If ErrorControl.IsError Then
                    ErrorControl.ClearError()
                End If
            End If

            ' Recursion happens whether or not the child implements the interface, so errors
            ' inside plain containers are cleared too.
            If ChildControl.HasChildren Then
                ClearErrorField(ChildControl)
            End If
        Next

    End Sub

#End Region

    ''' <summary>
    ''' 前へ移動ボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>

    Protected Sub MoveNext()
        ' Delegates to the host form's MoveNext and has the same FindForm requirement as
        ' PageChanger.
        CType(Me.FindForm, TreeInputBase2).MoveNext()
    End Sub

    ''' <summary>
    ''' 戻るボタン押下時処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub MovePrevious()
        ' Delegates to the host form's MovePrevious, with the same hosting requirement.
        CType(Me.FindForm, TreeInputBase2).MovePrevious()
    End Sub

    Private Sub TreePageBase2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.DesignMode Then
            Return
        End If

        ' Becoming hidden changes nothing; only transitions to visible go on.
        If Visible = False Then
            Return
        End If

        ' Only the first runtime transition to visible gets past this check. The flag is never
        ' reset in this class, so every later show returns here.
        If IsLoad = True Then  '一度だけループ回避
            Return
        End If

        IsLoad = True
    End Sub


End Class
