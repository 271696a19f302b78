''' <summary>
''' A base user control for pages hosted on a TreeInputBase form. It relays the host's F1–F12 and
''' Shift+F1–F12 key events as its own events, and it exposes the host's header, function, tree and
''' status-bar controls as properties. Navigation goes through the form returned by FindForm:
''' selecting a tree node by key, moving to the next or previous page, and asking whether this page
''' is the last one. Error display is pushed to child controls that implement IJalnorexErrorControl
''' and cleared recursively. TreeBase must be assigned before key relaying and the controller
''' properties work, and the navigation members expect the page to sit on a TreeInputBase form.
''' </summary>
<Global.Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("3.10.0")> _
Public Class TreePageBase
#Region "Member"
    ''' <summary>
    ''' Because the field is declared WithEvents, assigning it through TreeBase re-binds every
    ''' Handles m_TreeBase handler below to the new instance; while it is Nothing, no key events are
    ''' relayed.
    ''' </summary>
    Protected WithEvents m_TreeBase As TreeInputBase
#End Region

#Region "Constructor"

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しで後続を追加します。

    End Sub

#End Region

#Region "fields"
    ''' <summary>
    ''' Nothing for an Integer is 0, so both fields read 0 until the Load handler records the
    ''' control's size at load time.
    ''' </summary>
    Protected Friend initWidth As Integer = Nothing
    Protected Friend initHeight As Integer = Nothing
#End Region

#Region "events"

    ''' <summary>
    ''' Each event is raised only by the matching m_TreeBase handler below, so subclasses can
    ''' subscribe here instead of reaching into the host form.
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

    ''' <summary>
    ''' Shift+function-key counterparts, relayed in the same way from m_TreeBase's SF events.
    ''' </summary>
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

#End Region

#Region "Properties"

    ''' <summary>
    ''' Writing this property sets the WithEvents field, and that field drives both the key relays
    ''' and the four controller properties below.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property TreeBase() As TreeInputBase
        Get
            Return m_TreeBase
        End Get
        Set(ByVal Value As TreeInputBase)
            m_TreeBase = Value
        End Set
    End Property

    <System.ComponentModel.Description("確認ボタンを使用する場合はTrue、使用しない場合はFalse。")> _
    <System.ComponentModel.Category("Jalnorex")> _
    Public Property UseAffirmationButton() As Boolean
        Get
            ' Reads and writes the button's Visible flag directly, so no separate state has to be
            ' kept in sync.
            Return btnAffirmation.Visible
        End Get
        Set(ByVal Value As Boolean)
            btnAffirmation.Visible = Value
        End Set
    End Property

    <System.ComponentModel.Description("現在自分が最終ページだったらTrue、それ以外ならFalseを返します。")> _
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsLastPage() As Boolean
        Get
            ' Casts the containing form to TreeInputBase and passes this page's Name to
            ' LastPageSerch, so the result depends on Name matching what the form searches by.
            Return CType(Me.FindForm(), TreeInputBase).LastPageSerch(Me.Name)
        End Get

    End Property

    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("ファンクションコントロールの状態を変更できます。")> _
    <System.ComponentModel.Browsable(False)> _
    Public Property FunctionControler() As JalnorexFunctionControl
        Get
            ' Returning Nothing in design mode, or before TreeBase is set, keeps the designer and
            ' early callers from touching the host's controls.
            If Me.DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            End If

            Return TreeBase.uclBaseFunction
        End Get
        Set(ByVal Value As JalnorexFunctionControl)
            ' Unlike the getter, the setter writes straight through to TreeBase, so TreeBase must
            ' already be assigned.
            TreeBase.uclBaseFunction = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("ヘッダコントロールの状態を変更できます。")> _
    Public Property HeaderControler() As JalnorexHeaderControl
        Get
            If Me.DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            End If

            Return TreeBase.uclBaseHeader
        End Get
        Set(ByVal Value As JalnorexHeaderControl)
            TreeBase.uclBaseHeader = Value
        End Set
    End Property


    <System.ComponentModel.Description("ツリーコントロールの状態を変更できます。")> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Category("Jalnorex")> _
    Public Property TreeControler() As JalnorexTree
        Get
            If Me.DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            End If

            Return TreeBase.treBase
        End Get
        Set(ByVal Value As JalnorexTree)
            TreeBase.treBase = Value
        End Set
    End Property


    <System.ComponentModel.Description("ステータスバーコントロールの状態を変更できます。")> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Category("Jalnorex")> _
    Public Property StatusBarControler() As JalnorexStatusBar
        Get
            If Me.DesignMode OrElse TreeBase Is Nothing Then
                Return Nothing
            End If

            Return TreeBase.JalnorexStatusBar1
        End Get
        Set(ByVal Value As JalnorexStatusBar)
            TreeBase.JalnorexStatusBar1 = Value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Overridable page hooks; with empty bodies the Boolean functions return False, the type's
    ''' default, and PageAfterSelect does nothing until a subclass overrides them.
    ''' </summary>
    Protected Friend Overridable Function PageBeforeSelect() As Boolean
    End Function

    Protected Friend Overridable Sub PageAfterSelect()

    End Sub

    Protected Friend Overridable Function PageCheck() As Boolean

    End Function

    Protected Friend Overridable Function PageSave() As Boolean

    End Function
#End Region

#Region "member control Event"
    ''' <summary>
    ''' Each relay handler re-raises the matching event on this page, passing no arguments.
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
#End Region

#Region "制御関係"

    Private Sub TreePageBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The size is taken at Load, after the designer has applied its layout, giving subclasses
        ' a baseline to compare against later resizes.
        initHeight = MyBase.Height
        initWidth = MyBase.Width

        btnAffirmation.ExecuteEnterClick = False
    End Sub

    Protected Sub PageChanger(ByVal NodeKey As String)
        ' The node is looked up by key twice, once to mark it Selected and once to make it the
        ' tree's ActiveNode; for example PageChanger("P2") requires a node keyed "P2", because the
        ' lookup result is used directly.
        CType(Me.FindForm(), TreeInputBase).treBase.GetNodeByKey(NodeKey).Selected = True
        CType(Me.FindForm(), TreeInputBase).treBase.ActiveNode = CType(Me.FindForm(), TreeInputBase).treBase.GetNodeByKey(NodeKey)
    End Sub

#Region "エラー制御関係"

    Protected Sub SetErrorField(ByVal ErrorCol As Jalnorex.Pap05.Framework.Data.ErrorFieldInfoCollection)
        Dim objCol As Object
        Dim objCtl As IJalnorexErrorControl
        Dim ErrorObj As Jalnorex.Pap05.Framework.Data.ErrorFieldInfoData
        Dim ctl As Object
        Dim i As Integer = 0
        ' i starts at 0, so the loop visits indices 0 to Count − 1, and an empty collection leaves
        ' every control untouched.
        For i = i To ErrorCol.Count - 1
            ErrorObj = ErrorCol.GetErrorFieldInfoData(i)
            ' Entries whose field name matches no control, or whose control lacks
            ' IJalnorexErrorControl, are skipped without notice.
            ctl = UIUtil.FindControl(Me, ErrorObj.ErrorField)
            If ctl IsNot Nothing Then
                ' The interface is checked by name through reflection before the cast, so only
                ' controls that implement it reach the CType below.
                If ctl.GetType().GetInterface("IJalnorexErrorControl") IsNot Nothing Then
                    objCol = ctl
                    objCtl = CType(objCol, IJalnorexErrorControl)
                    objCtl.SetError(ErrorObj.ErrorMessageCaption, ErrorObj.ErrorMessageText)
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' すべてのコントロールに対してエラー設定されていたらクリアします。
    ''' </summary>
    Protected Sub ClearErrorField(ByVal HParent As Control)
        Dim objCol As Object
        Dim objCtl As IJalnorexErrorControl
        Dim obj As Control

        ' Walks the control tree depth-first from HParent, usually the page itself, so it reaches
        ' controls at any nesting level.
        For Each obj In HParent.Controls
            If obj.GetType.GetInterface("IJalnorexErrorControl") IsNot Nothing Then
                objCol = obj
                objCtl = CType(objCol, IJalnorexErrorControl)
                ' Only controls currently reporting IsError get ClearError, so controls without an
                ' error are left as they are.
                If objCtl.IsError Then
                    objCtl.ClearError()
                End If
            End If
            ' Recursion into any control that has children reaches fields placed inside panels or
            ' group boxes, which SetErrorField can also target through UIUtil.FindControl.
            If obj.HasChildren Then
                ClearErrorField(obj)
            End If
        Next

    End Sub

#End Region
#End Region

#Region "TreeBaseのメソッド"

    ''' <summary>
    ''' Both navigation methods delegate to the host form, so they carry the same precondition that
    ''' FindForm returns a TreeInputBase.
    ''' </summary>
    Protected Sub MoveNext()
        CType(Me.FindForm(), TreeInputBase).MoveNext()
    End Sub
    Protected Sub MovePrevious()
        CType(Me.FindForm(), TreeInputBase).MovePrevious()
    End Sub


#End Region
End Class
