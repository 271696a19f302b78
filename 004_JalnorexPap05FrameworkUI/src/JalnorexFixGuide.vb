' Shows a fixed guide text for the form or tree page that hosts it. The control docks at the
' bottom and never takes focus. On Load it reads the "HelpDemo" setting; in demo mode it shows a
' long fixed demo string and stops. Otherwise, outside design mode and with GetGuideFromDB on,
' GetGuide finds the owning page or form and records its help ID. It also hooks Enter, EnteredCell
' and MouseDown handlers onto help-capable child controls, then fetches the guide data through the
' service gateway. Afterwards each handler looks up text by control name, plus a cell suffix for
' sheets, and falls back to the owner's text when the lookup gives an empty string. The cell
' handler reads the header flag last set by Control_MouseDown.
Option Explicit On

Imports Jalnorex.Pap05.Framework.Data
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Attaches the nested designer, so the appearance properties it strips never appear in the
''' property grid for this control.
''' </summary>
<System.ComponentModel.Designer(GetType(JalnorexFixGuide.myDesigner))> _
Public Class JalnorexFixGuide
    Inherits System.Windows.Forms.UserControl

    Friend Class myDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner
        ''' <summary>
        ''' Removes seven inherited appearance properties from the designer's list before the base
        ''' filtering runs, so designers style the guide only through FixGuideFont and the Content
        ''' colour properties.
        ''' </summary>
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            Properties.Remove("BackgroundImage")
            Properties.Remove("Cursor")
            Properties.Remove("RightToLeft")
            Properties.Remove("ImeMode")
            Properties.Remove("Font")
            Properties.Remove("ForeColor")
            Properties.Remove("BackColor")

            MyBase.PostFilterProperties(Properties)
        End Sub
    End Class

    ''' <summary>
    ''' Backing field for UseConfirmArea; True means the confirm panel is 130 px wide, False
    ''' collapses it to 0 px.
    ''' </summary>
    Private m_UseConfirmArea As Boolean = True
    ''' <summary>
    ''' Backing field for TwoLineMode; only a change through the setter resizes the control, so the
    ''' initial False does not force any height.
    ''' </summary>
    Private m_TwoLineMode As Boolean = False
    Private m_GetGuideFromDB As Boolean = True

    ''' <summary>
    ''' Set on every Load from the "HelpDemo" setting; while True, FixGuideString ignores writes and
    ''' GetGuide does nothing.
    ''' </summary>
    Dim demoMode As Boolean = False

    ''' <summary>
    ''' Filled only by GetGuide; SetGuideInfo and SetGuideInfo_EnteredCell call into it, so they
    ''' depend on GetGuide having run.
    ''' </summary>
    Dim guideData As FixGuideData
    ''' <summary>
    ''' Form ID of the parent FormBase, or the name of the enclosing tree page when there is one;
    ''' used as the fetch key and as the fallback lookup key.
    ''' </summary>
    Dim ownerHelpID As String

    ''' <summary>
    ''' Set by Control_MouseDown when the click lands on column -1; while True,
    ''' SetGuideInfo_EnteredCell skips the cell lookup and shows the owner's guide.
    ''' </summary>
    Private IsHeaderClick As Boolean

    Public Sub New()

        InitializeComponent()
        'InitializeComponent() 呼び出しの後で初期化を追加します。

        '固定ガイドは下部にドッキングする
        Me.Dock = DockStyle.Bottom

        'カーソルのみの設定（フォーカスは受け取らない）
        Me.TabStop = False
        ' Makes the control non-selectable so clicking the guide does not pull focus away from the
        ' input control whose guide is shown.
        Me.SetStyle(ControlStyles.Selectable, False)

    End Sub


#Region " プロパティ "

    <System.ComponentModel.Category("Jalnorex") _
    , System.ComponentModel.DefaultValue(True) _
    , System.ComponentModel.Description("確認ボタン領域を表示する場合はTrue、表示しない場合はFalse")> _
    Public Property UseConfirmArea() As Boolean
        Get
            Return m_UseConfirmArea
        End Get
        Set(ByVal value As Boolean)
            ' Returning on an unchanged value avoids a needless resize and Refresh.
            If m_UseConfirmArea = value Then
                Return
            End If

            m_UseConfirmArea = value
            If m_UseConfirmArea Then
                ' The panel is kept and only its width toggles, 130 px shown versus 0 px hidden,
                ' so the layout beside it adjusts without removing controls.
                pnlConfirmArea.Width = 130
            Else
                pnlConfirmArea.Width = 0
            End If
            Me.Refresh()
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex") _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("２行モードの場合はTrue、以外はFalse")> _
    Public Property TwoLineMode() As Boolean
        Get
            Return m_TwoLineMode
        End Get
        Set(ByVal value As Boolean)
            If m_TwoLineMode = value Then
                Return
            End If

            m_TwoLineMode = value
            If m_TwoLineMode Then
                ' Two-line mode uses a height of 48 px; normal mode restores 75 px.
                Me.Height = 48
            Else
                Me.Height = 75
            End If
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' 固定ガイドに表示する文字列です。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex") _
    , System.ComponentModel.Description("固定ガイドに表示する文字列です。")> _
    Public Property FixGuideString() As String
        Get
            Return Me.lblKoteiGuide.Text
        End Get
        Set(ByVal value As String)
            ' In demo mode the demo string written on Load must stay, so assignments are dropped
            ' silently.
            If demoMode Then
                Exit Property
            End If

            Me.lblKoteiGuide.Text = value
        End Set
    End Property

    ''' <summary>
    ''' 固定ガイドのフォントを設定・取得します。
    ''' デフォルトはＭＳ ゴシック, 11pt
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex") _
    , System.ComponentModel.Description("固定ガイドのフォントを設定・取得します。") _
    , System.ComponentModel.DefaultValue(GetType(System.Drawing.Font), "ＭＳ ゴシック, 11pt")> _
    Public Property FixGuideFont() As System.Drawing.Font
        Get
            Return Me.lblKoteiGuide.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            Me.lblKoteiGuide.Font = value
        End Set
    End Property

    ''' <summary>
    ''' Read by ConnectControls: when True, no handlers are hooked and the label keeps the owner's
    ''' guide. It must be set before Load to have any effect.
    ''' </summary>
    <System.ComponentModel.Category("Jalnorex") _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("項目遷移時の固定ガイド切り替えを無効にするかを設定、または取得します。")> _
    Public Property DisableFixGuideChange() As Boolean = False

    ''' <summary>
    ''' 固定ガイドの切り替えが有効な場合、ENTERイベントが生じても
    ''' 固定ガイドの表示をおこなわないコントロール名を指定します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False) _
    , System.ComponentModel.Description("固定ガイドの切り替えが有効な場合、ENTERイベントが生じても固定ガイドの表示をおこなわないコントロール名を指定します。")> _
    Public Property FixGuideExclusionControlNames() As List(Of String) = New List(Of String)

    ''' <summary>
    ''' ロード時、固定ガイドをDBから取得する場合はTrue、取得しない場合False。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex") _
    , System.ComponentModel.DefaultValue(True) _
 , System.ComponentModel.Description("ロード時、固定ガイドをDBから取得する場合はTrue、取得しない場合False。")> _
    Public Property GetGuideFromDB() As Boolean
        Get
            Return m_GetGuideFromDB
        End Get
        Set(ByVal value As Boolean)
            ' Read only in the Load handler, so changing it after the control has loaded changes
            ' nothing.
            m_GetGuideFromDB = value
        End Set
    End Property


    ''' <summary>
    ''' Redeclared only to give the designer a default of Bottom, matching the constructor, so that
    ''' value is not serialized.
    ''' </summary>
    <DefaultValue(GetType(DockStyle), "Bottom")> _
    Public Overrides Property Dock() As System.Windows.Forms.DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(ByVal value As System.Windows.Forms.DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' 固定ガイドの背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex")> _
    <Description("固定ガイドの背景色")> _
    Public Property ContentBackColor() As System.Drawing.Color
        Get
            ' Passes straight through to the group box's content-area appearance; the control
            ' keeps no copy of its own.
            Return GpbKoteiGuide.ContentAreaAppearance.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            GpbKoteiGuide.ContentAreaAppearance.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 固定ガイドの枠線色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex")> _
    <Description("固定ガイドの枠線色")> _
    Public Property ContentBorderColor() As System.Drawing.Color
        Get
            Return GpbKoteiGuide.ContentAreaAppearance.BorderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            GpbKoteiGuide.ContentAreaAppearance.BorderColor = value
        End Set
    End Property

#End Region

#Region " メソッド "

    ''' <summary>
    ''' Order matters: demo mode is decided first, then design mode is excluded, and only then is
    ''' guide data fetched and the owner's guide shown.
    ''' </summary>
    Private Sub JalnorexFixGuide_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only the exact value "Y" turns demo mode on; any other value or a missing setting turns
        ' it off, and the flag is recomputed on every Load.
        If Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("HelpDemo", Nothing) = "Y" Then
            demoMode = True
        Else
            demoMode = False
        End If

        If demoMode Then
            'デモモードならばデフォルトの文字列なども中身を変える
            Me.lblKoteiGuide.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Me.lblKoteiGuide.Text = Me.lblKoteiGuide.Text & _
                                    "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
            Exit Sub
        Else
            ' Leaves before any form cast or service call, which would not work against a
            ' design-time host.
            If Me.DesignMode Then
                Exit Sub
            End If
        End If

        ' GetGuide has to run first, because it fills guideData and ownerHelpID, which the next
        ' line reads.
        If m_GetGuideFromDB Then
            GetGuide()
            Me.lblKoteiGuide.Text = Me.guideData.GetGuideinfo(ownerHelpID)
        End If
    End Sub

    Private Sub GetGuide()

        If demoMode Then
            Exit Sub
        End If

        ' Assumes the parent form derives from FormBase; any other form makes this cast throw.
        Dim myFormBase As FormBase = CType(Me.ParentForm, FormBase)

        ' Climbs the parent chain for a TreePageBase or TreePageBase2. When one is found, its name
        ' and controls replace the form's.
        Dim ctl As UserControl = Me.IsPage(Me.Parent)
        ownerHelpID = myFormBase.FormID
        If Not IsNothing(ctl) Then
            ownerHelpID = ctl.Name
            ConnectControls(ctl.Controls)
        Else
            ConnectControls(myFormBase.Controls)
        End If

        'ガイド情報を取得する
        Dim guidewebapilogic As New ServiceGateway.FwkFixGuideLogicGW
        ' Fetches all guide entries for the owner in one call, using the form's user context;
        ' later lookups are answered from this object.
        Me.guideData = guidewebapilogic.GetGuideData(myFormBase.UserContext, ownerHelpID)
    End Sub

    ''' <summary>
    ''' 引数のコントロールがUserControlを継承している場合、UserControlへ
    ''' キャストして返します。継承していない場合、Nothingを返します。
    ''' </summary>
    ''' <param name="c">キャスト対象のコントロール</param>
    ''' <returns>UserControlへキャストしたコントロール。Nothingあり</returns>
    ''' <remarks></remarks>
    Private Function IsPage(ByVal c As Control) As UserControl

        ' Reaching the top of the parent chain without a match means the control is not inside a
        ' tree page.
        If c Is Nothing Then
            Return Nothing
        End If

        ' Checks the control itself first, then recurses into its parent, so the nearest enclosing
        ' page wins.
        If TypeOf c Is TreePageBase Or TypeOf c Is TreePageBase2 Then
            Return CType(c, UserControl)

        Else
            Return IsPage(c.Parent)

        End If
    End Function

    Private Sub ConnectControls(ByVal conts As Control.ControlCollection)

        ' Checked on every recursive call, so disabling it hooks nothing at any depth.
        If Me.DisableFixGuideChange Then
            Exit Sub
        End If

        'コントロールにイベントをつなげる
        For Each c As Control In conts

            ' Only help-capable controls get handlers. Other containers are searched recursively,
            ' but help-capable controls' own children are not visited unless they are group boxes.
            If TypeOf c Is IJalnorexHelpControl Then

                Select Case True

                    ' Sheets route both Enter and EnteredCell to the cell handler, so the guide
                    ' updates on focus and on each cell move; MouseDown feeds the header flag.
                    Case TypeOf c Is GrapeCity.Win.ElTabelle.Sheet
                        Dim sheet1 As GrapeCity.Win.ElTabelle.Sheet = CType(c, GrapeCity.Win.ElTabelle.Sheet)
                        AddHandler sheet1.Enter, AddressOf SetGuideInfo_EnteredCell
                        AddHandler sheet1.EnteredCell, AddressOf SetGuideInfo_EnteredCell
                        AddHandler sheet1.MouseDown, AddressOf Control_MouseDown

                    Case TypeOf c Is GrapeCity.Win.ElTabelle.MultiRowSheet
                        Dim sheet1 As GrapeCity.Win.ElTabelle.MultiRowSheet = CType(c, GrapeCity.Win.ElTabelle.MultiRowSheet)
                        AddHandler sheet1.Enter, AddressOf SetGuideInfo_EnteredCell
                        AddHandler sheet1.EnteredCell, AddressOf SetGuideInfo_EnteredCell
                        AddHandler sheet1.MouseDown, AddressOf Control_MouseDown

                    Case TypeOf c Is JalnorexGroupBox
                        'グループボックスは複数コントロールを一つのグループを
                        'していることもあるため中にあるコントロールにイベントを生成する。
                        'グループボックスはEssamHelpに設定されていなくても、それに属する
                        '設定ずみのコントロールに設定する
                        ConnectControls(c.Controls)

                    Case Else
                        ' Ordinary help controls update the guide only when they gain focus.
                        AddHandler c.Enter, AddressOf SetGuideInfo

                End Select


            Else
                '再帰呼び出し（下へ下へ）
                ConnectControls(c.Controls)

            End If

        Next

    End Sub

    ''' <summary>
    ''' コントロールのガイドをセットする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SetGuideInfo(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Controls named in FixGuideExclusionControlNames leave the current guide text unchanged.
        Dim tmp As String

        '除外フラグ
        If Me.FixGuideExclusionControlNames.Contains(CType(sender, Control).Name) Then
            Exit Sub
        End If

        ' Looks up by control name; only an exact empty string triggers the fallback to the
        ' owner's guide, so a Nothing result is shown as is.
        tmp = guideData.GetGuideinfo(CType(sender, Control).Name)
        If Object.Equals(tmp, "") Then
            tmp = guideData.GetGuideinfo(Me.ownerHelpID)
        End If

        lblKoteiGuide.Text = tmp
    End Sub

    ''' <summary>
    ''' セルのガイドをセットする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SetGuideInfo_EnteredCell(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim key As String
        Dim tmp2 As String

        '除外フラグ
        If Me.FixGuideExclusionControlNames.Contains(CType(sender, Control).Name) Then
            Exit Sub
        End If

        'フラグで設定
        tmp2 = String.Empty
        ' After a header click, tmp2 stays empty, so the owner's guide is shown instead of a cell
        ' guide.
        If Not IsHeaderClick Then

            Dim tmp As String
            tmp = CType(sender, Control).Name

            ' Builds the key from the sheet name and HelpKind. For example, a sheet "shtMain" with
            ' column 3 active gives "shtMain_Col3" for kind 1 and "shtMain_Row5" for kind 2 with
            ' row 5 active. Any other kind uses the bare name.
            If TypeOf sender Is JalnorexSheet Then
                Dim es As JalnorexSheet = CType(sender, JalnorexSheet)
                Select Case es.HelpKind
                    Case 1
                        tmp += "_Col" & es.ActivePosition.Column
                    Case 2
                        tmp += "_Row" & es.ActivePosition.Row
                End Select

            ElseIf TypeOf sender Is JalnorexSheetEx Then
                Dim es As JalnorexSheetEx = CType(sender, JalnorexSheetEx)
                Select Case es.HelpKind
                    Case 1
                        tmp += "_Col" & es.ActivePosition.Column
                    Case 2
                        tmp += "_Row" & es.ActivePosition.Row
                End Select

            ElseIf TypeOf sender Is JalnorexMultiRowSheet Then
                Dim es As JalnorexMultiRowSheet = CType(sender, JalnorexMultiRowSheet)
                ' Only a real column (above -1) with HelpKind 1 adds the active cell's key; for
                ' example, "mrsList" with cell key "Qty" gives "mrsList_Qty". Otherwise the bare
                ' sheet name is looked up.
                If es.ActivePosition.Column > -1 Then
                    '列移動はスルー
                    If es.HelpKind = 1 Then  '横ヘルプ種別1の場合のみキーを検索に使用する
                        tmp += "_" & es.ActiveCell.Key
                    End If
                End If

            ElseIf TypeOf sender Is JalnorexMultiRowSheetEx Then
                Dim es As JalnorexMultiRowSheetEx = CType(sender, JalnorexMultiRowSheetEx)
                If es.ActivePosition.Column > -1 Then
                    '列移動はスルー
                    If es.HelpKind = 1 Then  '横ヘルプ種別1の場合のみキーを検索に使用する
                        tmp += "_" & es.ActiveCell.Key
                    End If
                End If

            ElseIf TypeOf sender Is JalnorexMultiRowSheetEx2 Then
                Dim es As JalnorexMultiRowSheetEx2 = CType(sender, JalnorexMultiRowSheetEx2)
                If es.ActivePosition.Column > -1 Then
                    '列移動はスルー
                    If es.HelpKind = 1 Then  '横ヘルプ種別1の場合のみキーを検索に使用する
                        tmp += "_" & es.ActiveCell.Key
                    End If
                End If
            End If

            ' The composed key is looked up once; an empty result falls through to the owner's
            ' guide below.
            key = tmp
            tmp2 = guideData.GetGuideinfo(key)
        End If

        ' Shared fallback for both an empty cell lookup and a suppressed header click.
        If Object.Equals(tmp2, "") Then
            tmp2 = guideData.GetGuideinfo(Me.ownerHelpID)
        End If

        lblKoteiGuide.Text = tmp2
    End Sub

    ''' <summary>
    ''' Resets the header flag on every press, so a later click on a normal cell clears an earlier
    ''' header state.
    ''' </summary>
    Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '見出しフラグ
        IsHeaderClick = False

        ' Integer.MinValue marks "no position found", so senders of other types are never treated
        ' as header clicks.
        Dim Col3 As Integer = Integer.MinValue

        If TypeOf sender Is JalnorexSheet Then
            Dim sp As JalnorexSheet = CType(sender, JalnorexSheet)
            Dim pos As GrapeCity.Win.ElTabelle.Position = sp.Controller.GetClickedCell(e)
            Col3 = pos.Column
        ElseIf TypeOf sender Is JalnorexSheetEx Then
            Dim sp As JalnorexSheetEx = CType(sender, JalnorexSheetEx)
            Dim pos As GrapeCity.Win.ElTabelle.Position = sp.Controller.GetClickedCell(e)
            Col3 = pos.Column
        ElseIf TypeOf sender Is JalnorexMultiRowSheet Then
            Dim sp As JalnorexMultiRowSheet = CType(sender, JalnorexMultiRowSheet)
            Dim mpos As GrapeCity.Win.ElTabelle.MPosition = sp.Controller.GetClickedCell(e)
            Col3 = mpos.Column
        ElseIf TypeOf sender Is JalnorexMultiRowSheetEx Then
            Dim sp As JalnorexMultiRowSheetEx = CType(sender, JalnorexMultiRowSheetEx)
            Dim mpos As GrapeCity.Win.ElTabelle.MPosition = sp.Controller.GetClickedCell(e)
            Col3 = mpos.Column
        ElseIf TypeOf sender Is JalnorexMultiRowSheetEx2 Then
            Dim sp As JalnorexMultiRowSheetEx2 = CType(sender, JalnorexMultiRowSheetEx2)
            Dim mpos As GrapeCity.Win.ElTabelle.MPosition = sp.Controller.GetClickedCell(e)
            Col3 = mpos.Column
        End If

        ' A clicked column of -1 from GetClickedCell is treated as a header, which suppresses the
        ' cell-specific guide for the next cell event.
        If Col3 = -1 Then
            '見出しならフラグON
            IsHeaderClick = True
        End If
    End Sub

#End Region

End Class
