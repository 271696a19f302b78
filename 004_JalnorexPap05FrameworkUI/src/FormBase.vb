' Base form for the application's screens, handling window size and position, per-control info
' buttons, item help, error marks and personal-info logging. On Load it records the design size,
' takes a size from saved settings or the parent form, optionally expands the form, and fits the
' position to the nearest monitor. While the form lives, Move, Resize and FormClosing record the
' position under the key FormID#depth, and Closed writes the settings out. The shared IsAdjusting
' flag keeps those handlers from recording the framework's own size changes. OnShown adds
' JalnorexKinokyokaInfoButton icons beside listed controls, and Resize keeps them aligned. Child
' modal forms and DataSet fields can be released later by a delayed sweep.
Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Public Class FormBase
    Inherits System.Windows.Forms.Form
    Implements IJalnorexHelpControl

#Region "プロパティ定義"

    ''' <summary>
    ''' Decided in Load: False when a sibling form with the same FormID already exists, or when
    ''' KeepSize is off. SavePosition returns early while it is False, so that form opens at the
    ''' default position and never overwrites the sibling's saved entry.
    ''' </summary>
    Private m_SaveFormPosition As Boolean
    Private m_FormID As String
    Private m_HelpID As String
    ''' <summary>
    ''' Created with the form, so UserContext is not Nothing unless a caller replaces it; OnShown
    ''' and RegistPersonalInfoLog read it without a null check.
    ''' </summary>
    Private m_UserContext As New UserContextData
    Private m_DataHolder As DataHolder
    ''' <summary>
    ''' When True, Load skips all sizing, and the position-saving handlers and ReleaseDataset do
    ''' nothing.
    ''' </summary>
    Private m_IsModalDialog As Boolean = False
    Private m_IsItemHelpMode As Boolean = False
    ''' <summary>
    ''' Cursor captured by SetHelpCursor and put back by ClearHelpCursor.
    ''' </summary>
    Private HoldCursor As Cursor
    Private m_ProcessLog As ProcessLoggingData
    ''' <summary>
    ''' True by default; False turns off AdjustWindowSize in Load and makes SavePosition return
    ''' without recording.
    ''' </summary>
    Private m_KeepSize As Boolean = True
    ''' <summary>
    ''' Set to True only at the end of the Closed handler and exposed read-only through IsClosed.
    ''' </summary>
    Public m_IsClosed As Boolean = False
    Private m_IsSilentClose As Boolean = False
    ''' <summary>
    ''' Filled only through SetFormOpenMode; the Shown handler activates the form when it is Window.
    ''' </summary>
    Private m_FormOpenMode As FwkConst.FormOpenMode

    Private IsCloseMe As Boolean = False
    Private m_IsExpansion As Boolean = False
    Private m_IsExpansioned As Boolean = False
    Private m_HasModal As Boolean = False
    ''' <summary>
    ''' Size captured in Load before any saved size is applied, so it holds the designer size and
    ''' serves as the minimum size in LoadWindowSize, AdjustWindowSize and SavePosition. Modal
    ''' dialogs leave Load before this point, so for them it stays at zero.
    ''' </summary>
    Private m_DesignSize As Size
    ''' <summary>
    ''' Becomes True in the Shown handler; until then Activated does not record this form as the
    ''' last active one.
    ''' </summary>
    Private m_IsShown As Boolean = False
    ''' <summary>
    ''' LoadWindowSize sets it to Maximized when the saved entry or the parent is maximized; the
    ''' Shown handler applies it, so the form is maximized only after it has been shown at its
    ''' normal size.
    ''' </summary>
    Private newWindowState As FormWindowState = System.Windows.Forms.FormWindowState.Normal
    ''' <summary>
    ''' Set when the start log is written in Shown, so Closed writes the end log only for a form
    ''' that logged a start.
    ''' </summary>
    Private m_IsPersonalInfoLaodLogUmu As Boolean = False    '個人情報起動ログ要否

    ''' <summary>
    ''' Filled by AddChildModalForm, trimmed by DisposedByChildModal when a child disposes itself,
    ''' and emptied by ReleaseChildModalForms.
    ''' </summary>
    Private m_ChildModalForms As New List(Of FormBase) '子モーダルのコレクション

    'Essamきのうキョーカ用プロパティ
    Private m_KinokyokaMotoControls As New List(Of System.Windows.Forms.Control)
    ''' <summary>
    ''' Parallel to m_KinokyokaMotoControls: OnShown adds each target control and its icon button as
    ''' a pair, and Resize pairs them again by the name "btnKinoAppeal" plus the target's name.
    ''' </summary>
    Private m_KinokyokaControls As New List(Of System.Windows.Forms.Control)

    ''' <summary>
    ''' Shared by every FormBase instance. LoadWindowSize and AdjustWindowSize set it while they
    ''' change Size and Location, so the Move, Resize and FormClosing handlers, on this or any other
    ''' form, skip saving for that time and programmatic changes are not stored as user choices.
    ''' </summary>
    Private Shared IsAdjusting As Boolean = False

    ''' <summary>
    ''' FormID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FormID() As String
        Get
            ' Also forms part of the settings key FormID#depth and selects the special handling of
            ' the menu forms and frmFwkMsgOutput in the sizing code.
            Return m_FormID
        End Get
        Set(ByVal Value As String)
            m_FormID = Value
        End Set
    End Property
    Public Property HelpID() As String
        Get
            Return m_HelpID
        End Get
        Set(ByVal Value As String)
            m_HelpID = Value
        End Set
    End Property

    ''' <summary>
    ''' UserContext
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserContext() As UserContextData
        Get
            ' SubSystemID and SubSystemVersion choose the project name in OnShown; Komonsaki and
            ' User are read by the personal-info log and the icon menu.
            Return m_UserContext
        End Get
        Set(ByVal Value As UserContextData)
            m_UserContext = Value
        End Set
    End Property

    ''' <summary>
    ''' DataHolder
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DataHolder() As DataHolder
        Get
            ' ReleaseDataset skips fields of this type, so a DataHolder and the DataSets it holds
            ' are left alone by the delayed sweep.
            Return m_DataHolder
        End Get
        Set(ByVal Value As DataHolder)
            m_DataHolder = Value
        End Set
    End Property
    ''' <summary>
    ''' IsModalDialog
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsModalDialog() As Boolean
        Get
            Return m_IsModalDialog
        End Get
        Set(ByVal Value As Boolean)
            m_IsModalDialog = Value
        End Set
    End Property
    ''' <summary>
    ''' ProcessLog
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProcessLog() As ProcessLoggingData
        Get
            Return m_ProcessLog
        End Get
        Set(ByVal Value As ProcessLoggingData)
            m_ProcessLog = Value
        End Set
    End Property

    ''' <summary>
    ''' IsClosed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsClosed() As Boolean
        Get
            ' Becomes True only after the Closed handler has done its release work.
            Return m_IsClosed
        End Get
    End Property


    ''' <summary>
    ''' KeepSize
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KeepSize() As Boolean
        Get
            Return m_KeepSize
        End Get
        Set(ByVal Value As Boolean)
            m_KeepSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Close用フラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' True:アラートを表示しない
    ''' False:アラートを表示する（デフォルト）
    ''' </remarks>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property IsSilentClose() As Boolean
        Get
            Return m_IsSilentClose
        End Get
        Set(ByVal Value As Boolean)
            m_IsSilentClose = Value
        End Set
    End Property

    ''' <summary>
    ''' 画面生成モード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FormOpenMode() As FwkConst.FormOpenMode
        Get
            ' Read-only here; set through SetFormOpenMode.
            Return m_FormOpenMode
        End Get
    End Property

    ''' <summary>
    ''' 画面の拡大有無フラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Global.System.ComponentModel.DefaultValue(False)> _
<Global.System.ComponentModel.Description("画面の拡大を行うかを設定します")> _
    Public Property IsExpansion() As Boolean
        Get
            ' When True, Load calls SizeChangeController.FormExpansion; the registry setting
            ' UISizeDemo = "Y" forces the same call.
            Return m_IsExpansion
        End Get
        Set(ByVal Value As Boolean)
            m_IsExpansion = Value
        End Set
    End Property
    ''' <summary>
    ''' 拡大されたかフラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsExpansioned() As Boolean
        Get
            Return m_IsExpansioned
        End Get
        Set(ByVal Value As Boolean)
            m_IsExpansioned = Value
        End Set
    End Property
    ''' <summary>
    ''' モーダルを持っているかフラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HasModal() As Boolean
        Get
            Return m_HasModal
        End Get
        Set(ByVal Value As Boolean)
            m_HasModal = Value
        End Set
    End Property
    ''' <summary>
    ''' デザイン時の大きさを返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property DesignSize() As System.Drawing.Size
        Get
            ' Overridable, so a derived form can report a different minimum; every clamp in this
            ' class reads the property, not the field.
            Return m_DesignSize
        End Get
    End Property
    ''' <summary>
    ''' 個人情報入力フォームかフラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(False)> _
    <Global.System.ComponentModel.Category("Jalnorex")> _
    <Global.System.ComponentModel.Description("個人情報の入力対象か否かを設定します")> _
    Public Property IsPersonalInfoInput() As Boolean
#End Region
#Region "Form_Event"
    ''' <summary>
    ''' Load
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub FormBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The designer also raises Load; returning here keeps handler wiring and registry or
        ' settings access out of design time.
        If Me.DesignMode Then
            Exit Sub
        End If
        ' Handlers are attached before the modal check, so item help works in modal dialogs too.
        ' Controls added later, such as the info icons, get no handler.
        MouseDownAddHandler(Me)
        ' Modal dialogs keep their designed size and position; none of the sizing below runs for
        ' them.
        If Me.IsModalDialog Then
            Exit Sub
        End If

        'デザイン時の大きさを保存
        m_DesignSize = Me.Size

        '保存したサイズを取得する
        Me.LoadWindowSize(Me)

        'UI画面サイズテストモードの場合
        Dim UISizeDemo As String = RegUtil.GetSettingString("UISizeDemo", Nothing)
        ' A missing setting counts as "N"; any other value is trimmed and upper-cased, so " y "
        ' turns demo expansion on.
        If UISizeDemo Is Nothing Then
            UISizeDemo = "N"
        Else
            UISizeDemo = UISizeDemo.Trim.ToUpper
        End If
        ' Expansion runs after LoadWindowSize, so it works on the size already restored from
        ' settings or the parent.
        If Me.m_IsExpansion OrElse UISizeDemo = "Y" Then
            Call SizeChangeController.FormExpansion(Me, Me.UserContext, False)
        End If

        ' Only the first form with a given FormID owns the saved position; a second copy opens at
        ' the default place and does not save.
        If FormController.Instance.IsExistSameFormIDSibling(Me) Then
            'すでに同一画面IDのフォームが存在する場合、デフォルト表示位置を表示する為保存フラグをNにする
            m_SaveFormPosition = False
        Else
            '同一画面IDのフォームが存在しない場合
            m_SaveFormPosition = True
        End If

        ' With KeepSize off, position saving is turned off and the monitor fitting in
        ' AdjustWindowSize is skipped as well.
        If Not m_KeepSize Then
            m_SaveFormPosition = False
        Else
            'ウィンドウサイズを調整する
            Me.AdjustWindowSize(Me)
        End If
    End Sub
    ''' <summary>
    ''' MyBase.OnShown raises the Shown event first, so FormBase_Shown has already applied the
    ''' window state before the icons below are placed.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        If Me.DesignMode Then
            Exit Sub
        End If

        ' Records whether SuspendLayout ran, so the Catch block resumes layout only when it was
        ' suspended.
        Dim layoutSuspended As Boolean = False
        Try
            Dim ProjectName As String
            ' Maps the subsystem to the project name used to look up info entries: an empty ID,
            ' NMB, or one of the listed IDs at version 0 gives "Cmm"; otherwise the ID is used as
            ' stored. For example, "hts" at version 0 gives "Cmm", while HTS at version 2 gives
            ' "HTS".
            If Me.UserContext.SubSystemID = "" _
                Or Me.UserContext.SubSystemID.ToUpper = "NMB" _
                Or (Me.UserContext.SubSystemID.ToUpper = "HTS" And Me.UserContext.SubSystemVersion = 0) _
                Or (Me.UserContext.SubSystemID.ToUpper = "KKT" And Me.UserContext.SubSystemVersion = 0) _
                Or (Me.UserContext.SubSystemID.ToUpper = "KOJ" And Me.UserContext.SubSystemVersion = 0) _
                Or (Me.UserContext.SubSystemID.ToUpper = "NEN" And Me.UserContext.SubSystemVersion = 0) _
                Or (Me.UserContext.SubSystemID.ToUpper = "HCS" And Me.UserContext.SubSystemVersion = 0) _
                Or (Me.UserContext.SubSystemID.ToUpper = "SHZ" And Me.UserContext.SubSystemVersion = 0) _
                Or (Me.UserContext.SubSystemID.ToUpper = "SZK" And Me.UserContext.SubSystemVersion = 0) _
                Then
                ProjectName = "Cmm"
            Else
                ProjectName = Me.UserContext.SubSystemID
            End If

            'この画面に表示されているきのうキョーカ(画面情報)の取得
            Dim FormKinoKyokaInfoCol As New List(Of Jalnorex.Pap05.Framework.Library.IconInfo)
            ' Entries listing the controls of this form that may get an icon, for this project,
            ' FormID and subsystem version.
            FormKinoKyokaInfoCol = HelpController.Instance.GetFormKinoKyokaInfo(ProjectName, Me.FormID, Me.UserContext.SubSystemVersion)

            'きのうキョーカがない場合
            If FormKinoKyokaInfoCol Is Nothing OrElse FormKinoKyokaInfoCol.Count = 0 Then
                ' Leaves before SuspendLayout, so nothing needs resuming on this path.
                Exit Sub
            End If

            'きのうキョーカ(表示管理)の取得
            Dim m_MasterDataSet As DataSet = HelpController.Instance.GetKinoKyokaDispManageInfo(Me.UserContext)

            ' Layout is suspended while icon buttons are added to their containers, then resumed
            ' once after the loop.
            Me.SuspendLayout()
            layoutSuspended = True

            '画面上のすべてのコントロールを取得する
            Dim AllControls As New Dictionary(Of String, System.Windows.Forms.Control)(StringComparer.OrdinalIgnoreCase)
            ' The dictionary ignores case, so a ControlID matches a control name regardless of
            ' letter case.
            AllControls = HelpController.Instance.GetAllControls(Me, AllControls)

            'EssamきのうキョーカコントロールとManageInfoを突き合わせ、必要な場合、ボタンを追加する
            Dim hControl As Control
            ' The pair lists start empty before they are refilled from this showing.
            Call Me.m_KinokyokaMotoControls.Clear()
            Call Me.m_KinokyokaControls.Clear()
            ' Entries are handled in list order; an entry whose ControlID names no control on the
            ' form is skipped.
            For i As Integer = 0 To FormKinoKyokaInfoCol.Count - 1
                If AllControls.ContainsKey(FormKinoKyokaInfoCol(i).ControlID) Then
                    hControl = AllControls(FormKinoKyokaInfoCol(i).ControlID)
                    'きのうキョーカ対象コントロールの表示管理情報を取得する
                    Dim Rows() As DataRow = m_MasterDataSet.Tables("M_FwkKinoKyokaDispManageInfo").Select("SubSystemID = '" & ProjectName & "' And " & _
                                      "Revision1 = " & FormKinoKyokaInfoCol(i).Revision1 & " And " & _
                                      "Revision2 = " & FormKinoKyokaInfoCol(i).Revision2 & " And " & _
                                      "FormNodeID = '" & FormKinoKyokaInfoCol(i).FormID & "' And " & _
                                      "ControlName = '" & FormKinoKyokaInfoCol(i).ControlID & "'")
                    '表示管理データがない場合
                    If Rows.Length = 0 Then
                        '該当コントロールがVisible=Trueの場合
                        If hControl.Visible = True Then
                            'きのうキョーカアイコン追加
                            Dim btnKinokyokaComment As JalnorexKinokyokaInfoButton = New JalnorexKinokyokaInfoButton
                            ' Reached only when the display-management table has no row for this
                            ' project, revisions, form and control, and the target is visible; any
                            ' matching row suppresses the icon. The button keeps its own copy of
                            ' the entry data.
                            btnKinokyokaComment.Usercontext = Me.UserContext

                            btnKinokyokaComment.SubSystemID = ProjectName
                            btnKinokyokaComment.Revision1 = FormKinoKyokaInfoCol(i).Revision1
                            btnKinokyokaComment.Revision2 = FormKinoKyokaInfoCol(i).Revision2
                            btnKinokyokaComment.Revision3 = FormKinoKyokaInfoCol(i).Revision3
                            btnKinokyokaComment.FormID = FormKinoKyokaInfoCol(i).FormID
                            btnKinokyokaComment.ControlID = FormKinoKyokaInfoCol(i).ControlID
                            btnKinokyokaComment.InfoKbn = FormKinoKyokaInfoCol(i).InfoKbn
                            btnKinokyokaComment.LinkURL = FormKinoKyokaInfoCol(i).LinkURL
                            btnKinokyokaComment.LocationX = FormKinoKyokaInfoCol(i).LocationX
                            btnKinokyokaComment.LocationY = FormKinoKyokaInfoCol(i).LocationY

                            'きのうキョーカアイコンの位置を確定する
                            'ico配置元のロケーション
                            Dim HCnt As Control = hControl
                            ' The loop adds up the Location of every ancestor, the form included,
                            ' and then removes the form's own Location, which leaves the offsets
                            ' of the containers between the control and the form.
                            Dim HCnt2 As Control = hControl
                            Dim HLeft As Integer = 0
                            Dim HTop As Integer = 0
                            While (Not HCnt.Parent Is Nothing)
                                HLeft = HLeft + HCnt.Parent.Location.X
                                HTop = HTop + HCnt.Parent.Location.Y
                                HCnt = HCnt.Parent
                            End While
                            'Form位置を差し引く
                            HLeft = HLeft - Me.Location.X
                            HTop = HTop - Me.Location.Y

                            'ボタンがコントロールの右上に来る位置をセット
                            Dim pt As Point = HCnt.PointToClient(HCnt2.PointToScreen(New Point(0, 0)))
                            ' pt is the control's origin in the top-level client area; taking away
                            ' the container offsets gives roughly its position inside its own
                            ' parent. Adding its width and the entry's offset puts the button at
                            ' the right edge. Example, with borderless containers: a control at
                            ' (100,20), 80 wide, inside a panel at (10,50), entry offset X 4: pt.X
                            ' = 110, 110 - 10 + 80 + 4 = 184.
                            Dim btnHLeft As Integer = (pt.X - HLeft) + HCnt2.Size.Width + NullReplace.NInt(FormKinoKyokaInfoCol(i).LocationX)
                            Dim btnHTop As Integer = (pt.Y - HTop) + NullReplace.NInt(FormKinoKyokaInfoCol(i).LocationY)

                            ' Resize and KinokyokaIconLocationChange find the button again by this
                            ' name.
                            btnKinokyokaComment.Name = "btnKinoAppeal" & hControl.Name
                            btnKinokyokaComment.Location = New Point(btnHLeft, btnHTop)

                            ' The button shares the target's parent, so the location worked out
                            ' above is in that parent's coordinates.
                            btnKinokyokaComment.Parent = hControl.Parent

                            btnKinokyokaComment.ToolTipSetting(btnKinokyokaComment, FormKinoKyokaInfoCol(i).ToolTip)

                            ' For remote access by a Komonsaki user, the first context-menu item
                            ' of the button is hidden.
                            If AccessController.Instance.isRemote() And UserContext.User.IsKomonsakiUser Then
                                btnKinokyokaComment.ContextMenuStrip1.Items("ToolStripMenuItem1").Visible = False
                            End If

                            hControl.Parent.Controls.Add(btnKinokyokaComment)

                            ' Target and button are added together, which keeps the two lists in
                            ' step for Resize and FormClosing.
                            Call Me.m_KinokyokaMotoControls.Add(hControl)
                            Call Me.m_KinokyokaControls.Add(btnKinokyokaComment)

                            ' Brought to the front so the button draws over sibling controls, the
                            ' target included.
                            btnKinokyokaComment.BringToFront()
                        End If
                    End If
                End If
            Next
            ' False resumes without forcing an immediate layout pass.
            Me.ResumeLayout(False)
        Catch ex As Exception
            ' A failure only logs a warning; the form stays shown, possibly without some icons.
            Logger.Instance.WriteLine(LogLevel.WARN, ex.ToString)
            If layoutSuspended Then
                Me.ResumeLayout(False)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Repeats the placement from OnShown for one icon after a resize, using the X and Y offsets
    ''' stored on the button.
    ''' </summary>
    Private Sub KinokyokaIconLocationChange(ByVal MotoCont As System.Windows.Forms.Control, ByVal IconCont As JalnorexKinokyokaInfoButton)

        ' Once the target control is gone, its icon is disposed instead of being moved.
        If (MotoCont.IsDisposed) Then
            IconCont.Dispose()
            Exit Sub
        End If

        Dim hCnt As Control = MotoCont
        Dim HCnt2 As Control = MotoCont
        Dim HLeft As Integer = 0
        Dim HTop As Integer = 0

        'ico配置元のロケーション
        While (Not hCnt.Parent Is Nothing)
            HLeft = HLeft + hCnt.Parent.Location.X
            HTop = HTop + hCnt.Parent.Location.Y
            hCnt = hCnt.Parent
        End While
        'Form位置を差し引く
        HLeft = HLeft - Me.Location.X
        HTop = HTop - Me.Location.Y

        'ボタンがコントロールの右上に来る位置をセット
        Dim pt As Point = hCnt.PointToClient(HCnt2.PointToScreen(New Point(0, 0)))
        ' Same sum as in OnShown: the target's position inside its parent, plus its width, plus
        ' the stored offset, gives the button's left edge.
        Dim btnHLeft As Integer = (pt.X - HLeft) + HCnt2.Size.Width + IconCont.LocationX
        Dim btnHTop As Integer = (pt.Y - HTop) + IconCont.LocationY
        IconCont.Location = New Point(btnHLeft, btnHTop)

    End Sub

    ''' <summary>
    ''' ウィンドウの大きさを調整する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadWindowSize(ByVal target As FormBase)
        ' Sets the shared flag for the whole method; the Finally clears it on every exit, the
        ' early Return and Exit Sub paths included.
        Try
            FormBase.IsAdjusting = True

            ' Modal dialogs keep the size set in the designer.
            If target.IsModalDialog Then
                Return
            End If

            ' Forms with a fixed border keep their designed size; only sizable styles continue.
            Select Case target.FormBorderStyle
                Case FormBorderStyle.None, _
                     FormBorderStyle.FixedSingle, _
                     FormBorderStyle.Fixed3D, _
                     FormBorderStyle.FixedDialog, _
                     FormBorderStyle.FixedToolWindow
                    Return

                Case Else
            End Select

            ''デフォルトのウィンドウサイズを取得する。
            Dim formWidth As Integer = target.Width
            Dim formHeight As Integer = target.Height
            'frmFwkMsgOutput画面はここで処理を抜ける（適用外）
            If target.FormID = "frmFwkMsgOutput" Then Exit Sub

            ''前回起動時のサイズを取得する。
            If LocalSettings.Instance.SetLastFormSize _
                    OrElse target.FormID = "frmCmmTopMenu" _
                    OrElse target.FormID = "frmCmmCloudKigyoTopMenu" _
                    OrElse target.FormID = "frmCmmSideMenu" Then
                Dim position As LocalSettings.FormPosition = Nothing
                ' The key adds the depth from FormController to the FormID; for example, a depth
                ' of 1 for form frmX gives "frmX#1", so the same screen at another depth keeps its
                ' own entry.
                Dim key As String = target.FormID & "#" & FormController.Instance.GetDepth(target)
                position = LocalSettings.Instance.GetFormPosition(key)
                If Not position Is Nothing Then
                    formWidth = position.Rectangle.Width
                    formHeight = position.Rectangle.Height
                    ' Only a saved Maximized state is carried over; a Normal or Minimized entry
                    ' leaves the form at its normal state.
                    If position.WindowState = FormWindowState.Maximized Then
                        Me.newWindowState = position.WindowState
                    End If
                End If
            Else
                ' Without a saved size, the form matches its parent; a maximized parent gives its
                ' restore size, and the new form opens maximized as well.
                Dim parentForm As FormBase = FormController.Instance.FindParentForm(target)
                If Not parentForm Is Nothing Then
                    If parentForm.WindowState = FormWindowState.Maximized Then
                        formWidth = parentForm.RestoreBounds.Size.Width
                        formHeight = parentForm.RestoreBounds.Size.Height
                        Me.newWindowState = parentForm.WindowState
                    Else
                        formWidth = parentForm.Width
                        formHeight = parentForm.Height
                    End If
                End If
            End If
            ' The design size is the minimum in each direction on its own: with a design size of
            ' 800x600 and a source size of 640x700, the result is 800x700.
            If formWidth < target.DesignSize.Width Then
                formWidth = target.DesignSize.Width
            End If
            If formHeight < target.DesignSize.Height Then
                formHeight = target.DesignSize.Height
            End If
            target.Size = New Size(formWidth, formHeight)
        Finally
            FormBase.IsAdjusting = False
        End Try
    End Sub

    ''' <summary>
    ''' ウィンドウの大きさを調整する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub AdjustWindowSize(ByVal target As FormBase)
        ' Shared, so it works on any FormBase passed in; the same shared flag guards it.
        Try
            FormBase.IsAdjusting = True

            If target.IsModalDialog Then
                Return
            End If

            ''前回起動時の位置を取得する。
            Dim position As LocalSettings.FormPosition = Nothing
            ' Same key format as LoadWindowSize and SavePosition, so size and position come from
            ' one settings entry.
            Dim key As String = target.FormID & "#" & FormController.Instance.GetDepth(target)
            position = LocalSettings.Instance.GetFormPosition(key)

            ''親の位置を取得する。
            Dim parentForm As FormBase = FormController.Instance.FindParentForm(target)

            ''位置を決める。
            Dim newLeft As Integer = target.Location.X
            Dim newTop As Integer = target.Location.Y
            ' Ordinary forms are centred on their parent when AlwaysReplaceForm is on or nothing
            ' was saved, and go to the saved position otherwise; with neither a parent nor a saved
            ' position they keep their current location. The menu forms only ever use a saved
            ' position.
            If target.FormID <> "frmCmmTopMenu" _
                    AndAlso target.FormID <> "frmCmmCloudKigyoTopMenu" _
                    AndAlso target.FormID <> "frmCmmSideMenu" Then
                If LocalSettings.Instance.AlwaysReplaceForm OrElse position Is Nothing Then
                    If Not parentForm Is Nothing Then
                        ' Integer centring: a parent at (100,100) sized 1000x800 and a target of
                        ' 600x400 give (100 + 400\2, 100 + 400\2) = (300,300).
                        newLeft = parentForm.Location.X + (parentForm.Width - target.Width) \ 2
                        newTop = parentForm.Location.Y + (parentForm.Height - target.Height) \ 2
                    End If
                Else
                    newLeft = position.Rectangle.X
                    newTop = position.Rectangle.Y
                End If
            Else
                If Not position Is Nothing Then
                    newLeft = position.Rectangle.X
                    newTop = position.Rectangle.Y
                End If
            End If
            ' The location is applied before the monitor lookup, so the nearest monitor is judged
            ' from the new position.
            target.Location = New Point(newLeft, newTop)

            '対象のモニタを取得する。
            Dim monitor As Screen = MonitorController.GetNearestMonitor(target)

            ' Only sizable forms are resized to fit; fixed forms are only moved by the edge check
            ' below.
            Select Case target.FormBorderStyle
                Case FormBorderStyle.Sizable, _
                     FormBorderStyle.SizableToolWindow

                    ''デザインのサイズより小さかった場合、デザインのサイズ以上にする。
                    If target.Width < target.DesignSize.Width Then
                        target.Width = target.DesignSize.Width
                    End If
                    If target.Height < target.DesignSize.Height Then
                        target.Height = target.DesignSize.Height
                    End If
                    Dim Fg As Boolean = False
                    ' Shrinking happens only when the form is at least as tall or as wide as the
                    ' monitor's working area.
                    If monitor.WorkingArea.Height <= target.Height OrElse monitor.WorkingArea.Width <= target.Width Then
                        Fg = True
                    End If
                    If Fg Then
                        If monitor.WorkingArea.Height < target.Height Then
                            target.Height = monitor.WorkingArea.Height
                        End If
                        ' A form wider than the working area takes the whole working area, and its
                        ' height is set as well, even if it already fitted.
                        If monitor.WorkingArea.Width < target.Width Then
                            target.Width = monitor.WorkingArea.Width
                            target.Height = monitor.WorkingArea.Height
                        End If
                    End If
                    ' On a monitor 768 pixels high, a form at least 690 high is stretched to the
                    ' working-area height; with a 40-pixel taskbar, a 700-high form becomes 728.
                    If monitor.Bounds.Height = 768 AndAlso target.Height >= 690 Then
                        target.Height = monitor.WorkingArea.Height
                    End If
            End Select

            ' Roughly the form's centre in screen coordinates; it decides which edge of the
            ' working area is nearer.
            Dim pos As Point = target.PointToScreen(New Point(target.Width \ 2, target.Height \ 2))
            newLeft = target.Location.X
            newTop = target.Location.Y
            Dim dx1 As Integer
            Dim dx2 As Integer
            Dim dy1 As Integer
            Dim dy2 As Integer

            ' A form that sticks out horizontally is aligned to the nearer side. Example: working
            ' area 0 to 1920, form Left 1700 and width 400 (Right 2100), centre about 1900: dx1 =
            ' 1900, dx2 = 20, so newLeft = 1920 - 400 = 1520.
            If target.Left < monitor.WorkingArea.Left OrElse monitor.WorkingArea.Right < target.Right Then
                dx1 = Math.Abs(pos.X - monitor.WorkingArea.Left)
                dx2 = Math.Abs(monitor.WorkingArea.Right - pos.X)
                If dx1 <= dx2 Then
                    newLeft = monitor.WorkingArea.Left
                Else
                    newLeft = monitor.WorkingArea.Right - target.Width
                End If
            End If
            ' The same rule vertically, using the top and bottom of the working area.
            If target.Top < monitor.WorkingArea.Top OrElse monitor.WorkingArea.Bottom < target.Bottom Then
                dy1 = Math.Abs(pos.Y - monitor.WorkingArea.Top)
                dy2 = Math.Abs(monitor.WorkingArea.Bottom - pos.Y)
                If dy1 <= dy2 Then
                    newTop = monitor.WorkingArea.Top
                Else
                    newTop = monitor.WorkingArea.Bottom - target.Height
                End If
            End If
            ' The location is set again only when either coordinate changed.
            If newLeft <> target.Location.X OrElse newTop <> target.Location.Y Then
                target.Location = New Point(newLeft, newTop)
            End If

        Finally
            FormBase.IsAdjusting = False
        End Try
    End Sub

    ''' <summary>
    ''' フォームの位置を設定の保存する対象にするか反転する。
    ''' </summary>
    ''' <param name="value">True：保存する False：保存しない</param>
    ''' <remarks>一括設定するための関数です。</remarks>
    Public Sub ChangeSaveFormPosition(ByVal value As Boolean)
        ' Replaces the choice made in Load; the next Move, Resize or close uses the new value.
        m_SaveFormPosition = value
    End Sub
#End Region
    ''' <summary>
    ''' 基本の設計モードフラグ
    ''' </summary>
    ''' <returns></returns>
    Public Function BaseDesignMode() As Boolean
        ' Exposes the protected DesignMode value to callers outside the class.
        Return MyBase.DesignMode
    End Function
#Region "位置の変更にともなうイベント"

    Private Sub FormBase_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Skips moves caused by LoadWindowSize or AdjustWindowSize on any form.
        If IsAdjusting Then
            Return
        End If
        If Not Me.DesignMode AndAlso Not Me.IsModalDialog Then
            ''位置についてはオートセーブなどの操作によっても大きく変わりや、キャッシュ動作による
            ''保存中の位置取得を避けるため、大きさとを一緒にする。
            Me.SavePosition(False)
        End If
    End Sub
    Private Sub FormBase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Shares the guard with Move and Resize, so a close during an adjustment returns before
        ' any work here.
        If IsAdjusting Then
            Return
        End If
        If Not Me.DesignMode AndAlso Not Me.IsModalDialog Then
            ''位置についてはオートセーブなどの操作によっても大きく変わりや、キャッシュ動作による
            ''保存中の位置取得を避けるため、大きさとを一緒にする。
            Me.SavePosition(False)
        End If

        'Essamきのうキョーカコントロールを破棄する
        Dim HelpIcon As System.Windows.Forms.Control
        ' Disposes each icon button created in OnShown; the pair lists keep their references.
        For Each HelpIcon In Me.m_KinokyokaControls
            HelpIcon.Dispose()
        Next
    End Sub


    ''' <summary>
    ''' Skipped during framework sizing, so icons are not repositioned by that resize.
    ''' </summary>
    Private Sub FormBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If IsAdjusting Then
            Return
        End If
        If Not Me.DesignMode Then
            If Not Me.IsModalDialog Then
                ' The position is saved for non-modal forms only, but icons are repositioned for
                ' modal dialogs as well.
                Me.SavePosition(False)
            End If

            'きのうキョーカボタンの位置を更新する
            For Each MotoControl As System.Windows.Forms.Control In Me.m_KinokyokaMotoControls
                'ボタンコントロールを探す
                For Each KinoBtn As System.Windows.Forms.Control In Me.m_KinokyokaControls
                    ' Targets and buttons are paired again by the naming rule from OnShown, not by
                    ' list position.
                    If "btnKinoAppeal" & MotoControl.Name = KinoBtn.Name Then
                        KinokyokaIconLocationChange(MotoControl, DirectCast(KinoBtn, JalnorexKinokyokaInfoButton))
                    End If
                Next
            Next

        End If
    End Sub

#End Region

    ''' <summary>
    ''' フォームの位置を保存する。
    ''' </summary>
    ''' <param name="isWriteFile">True:ファイルに書き込む False:設定に記録する</param>
    ''' <remarks></remarks>
    Private Sub SavePosition(ByVal isWriteFile As Boolean)
        ' Each guard below leaves without saving: design time, modal dialogs, hidden forms,
        ' KeepSize off, saving turned off, or minimized.
        If Me.DesignMode Then
            Return
        End If
        If Me.IsModalDialog Then
            Return
        End If
        ' A form that is not yet visible saves nothing, so the sizing done during Load is never
        ' recorded as a user choice.
        If Not Me.Visible Then
            Return
        End If
        If Not Me.KeepSize Then
            Return
        End If
        If Not Me.m_SaveFormPosition Then
            Return
        End If
        ' A minimized form is not saved, so a later restore brings back the last normal or
        ' maximized entry.
        If Me.WindowState = FormWindowState.Minimized Then
            Return
        End If

        ' True writes every recorded entry through LocalSettings.Save and records nothing new;
        ' False only records this form's rectangle.
        If isWriteFile Then
            LocalSettings.Instance.Save()
        Else
            Dim formSize As Size = Me.Size
            Dim formLocation As Point = Me.Location
            ''最小化または、最大化されていたら、通常表示時の情報を取得する。
            If Me.WindowState <> FormWindowState.Normal Then
                formSize = Me.RestoreBounds.Size
                formLocation = Me.RestoreBounds.Location
            End If
            ' If either side is below the design size, the whole design size is stored: 700x900
            ' against a design size of 800x600 is stored as 800x600.
            If formSize.Width < Me.DesignSize.Width OrElse formSize.Height < Me.DesignSize.Height Then
                formSize = Me.DesignSize
            End If

            ''まとめて書き込む。
            Dim key As String = Me.FormID & "#" & FormController.Instance.GetDepth(Me)
            ' One call stores location, size and state together under FormID#depth.
            LocalSettings.Instance.SetFormPosition(key, New Rectangle(formLocation, formSize), Me.WindowState)
        End If
    End Sub
#Region "フォームCloseイベント"
    ''' <summary>
    ''' Closed
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks>
    ''' クローズ処理
    ''' </remarks>
    Private Sub FormBase_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' FormController is told only about non-modal forms; modal dialogs are not reported.
        If Not Me.DesignMode AndAlso Not Me.IsModalDialog Then
            FormController.Instance.OnClose(Me)
        End If

        '前回起動時の位置を書き込む。
        SavePosition(True)

        '項目ヘルプモードの場合解除する 
        HelpController.Instance.ClearItemHelpMode(Me)

        ' Set after saving and after item help is cleared, so IsClosed becomes True only when that
        ' work is done.
        m_IsClosed = True

        ' The end log is written only if Shown wrote a start log, so every end entry has a
        ' matching start entry.
        If Me.IsPersonalInfoInput AndAlso Me.m_IsPersonalInfoLaodLogUmu Then
            Me.RegistPersonalInfoLog(FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_End)
        End If
    End Sub

    ''' <summary>
    ''' Public with the usual event-handler signature, so a caller can attach it to an event; it
    ''' only shows a warning.
    ''' </summary>
    Public Sub FormBase_UserCountOver(ByVal sender As Object, ByVal e As System.EventArgs)

        UIUtil.ShowWarningMessage("同時利用者数オーバー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, False)

    End Sub

#End Region

    ''' <summary>
    ''' 画面生成モードを設定する
    ''' </summary>
    ''' <param name="OpenMode">画面生成モード</param>
    ''' <remarks></remarks>
    Public Sub SetFormOpenMode(ByVal OpenMode As FwkConst.FormOpenMode)
        ' Sets the value read by FormOpenMode and by the Shown handler.
        m_FormOpenMode = OpenMode
    End Sub

#Region "エラー表示関係"
    ''' <summary>
    ''' エラー項目にエラーを設定する
    ''' </summary>
    ''' <param name="ErrorCol">エラー項目情報コレクション</param>
    ''' <remarks></remarks>
    Protected Sub SetErrorField(ByVal ErrorCol As ErrorFieldInfoCollection)
        ' Each entry is matched to a control by its ErrorField name through UIUtil.FindControl;
        ' entries whose control is missing or has no IJalnorexErrorControl support are passed over
        ' without notice.
        Dim ErrorCtl As IJalnorexErrorControl
        Dim ErrInfo As ErrorFieldInfoData
        Dim FindObj As Object
        For i As Integer = 0 To ErrorCol.Count - 1
            ErrInfo = ErrorCol.GetErrorFieldInfoData(i)
            FindObj = UIUtil.FindControl(Me, ErrInfo.ErrorField)
            ' The interface is found by name through reflection before the cast, so the DirectCast
            ' below cannot fail for these controls.
            If FindObj IsNot Nothing AndAlso FindObj.GetType.GetInterface("IJalnorexErrorControl") IsNot Nothing Then
                ErrorCtl = DirectCast(FindObj, IJalnorexErrorControl)
                ErrorCtl.SetError(ErrInfo.ErrorMessageCaption, ErrInfo.ErrorMessageText)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 配下のコントロールのエラーを解除する
    ''' </summary>
    ''' <param name="HParent">対象の親コントロール</param>
    ''' <remarks></remarks>
    Protected Sub ClearErrorField(ByVal HParent As System.Windows.Forms.Control)
        ' Walks the control tree depth first from HParent and clears only the error controls that
        ' are currently in error.
        Dim ErrorCtl As IJalnorexErrorControl
        Dim Cnt As System.Windows.Forms.Control
        For Each Cnt In HParent.Controls
            If Cnt.GetType.GetInterface("IJalnorexErrorControl") IsNot Nothing Then
                ErrorCtl = DirectCast(Cnt, IJalnorexErrorControl)
                If ErrorCtl.IsError Then
                    ErrorCtl.ClearError()
                End If
            End If
            ' Recursion goes into any control with children, an error control included, so nested
            ' error controls are cleared as well.
            If Cnt.HasChildren Then
                ClearErrorField(Cnt)
            End If
        Next
    End Sub
#End Region

#Region "ヘルプコントロール"
    ''' <summary>
    ''' The form itself has no separate help target; the call does nothing.
    ''' </summary>
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        ' Nothing means no target was named; MouseDownOnFormBase then shows help for the clicked
        ' control itself.
        Return Nothing
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Does nothing while item help is already on, so a second call does not overwrite
        ' HoldCursor with the Help cursor.
        If HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If
        HoldCursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Acts only while item help is still on, so this must be called before the controller
        ' leaves item-help mode, or the cursor stays as it is.
        If Not HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If
        MyBase.Cursor = HoldCursor
    End Sub
#End Region

    ''' <summary>
    ''' 画面起動時呼ばれる。
    ''' </summary>
    Public Overridable Sub FormOpend()

    End Sub
    ''' <summary>
    ''' 子画面終了時呼ばれる。
    ''' </summary>
    ''' <remarks>この画面の子画面が閉じられたとき呼び出し
    ''' ChildFormName　名前
    ''' </remarks>
    Public Overridable Sub ChildFormClosed(ByVal ChildFormName As String)

    End Sub
    ''' <summary>
    ''' 顧問先が変わった時呼ばれる。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub KomonsakiChenged()

    End Sub
    ''' <summary>
    ''' formを終了する関数
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CloseMe()
        ' Close is posted through BeginInvoke, so it runs on the message loop after the current
        ' handler returns and not in the middle of it.
        IsCloseMe = True
        Dim closemedeleg As New MethodInvoker(AddressOf Me.Close)
        Me.BeginInvoke(closemedeleg)
    End Sub

#Region "項目ヘルプ機能関係"
    ''' <summary>
    ''' Attaches the handler to the control and then walks its children: containers recurse, which
    ''' attaches to them too, and leaf controls get the handler directly, so every control present
    ''' at Load time reports mouse-down.
    ''' </summary>
    Private Sub MouseDownAddHandler(ByVal TargetControl As System.Windows.Forms.Control)
        AddHandler TargetControl.MouseDown, AddressOf MouseDownOnFormBase
        Dim Cnt As Control
        For Each Cnt In TargetControl.Controls
            If Cnt.HasChildren Then
                MouseDownAddHandler(Cnt)
            Else
                AddHandler Cnt.MouseDown, AddressOf MouseDownOnFormBase
            End If
        Next
    End Sub

    ''' <summary>
    ''' FormBaseのマウスダウンイベント
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks>
    ''' 項目ヘルプモード時、クリック位置のコントロールのヘルプを表示する
    ''' </remarks>
    Private Sub MouseDownOnFormBase(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        '項目ヘルプモードでない場合は処理しない
        If Not HelpController.Instance.IsItemHelp Then Exit Sub
        'クリックしているコントロールを取得する
        Dim clkcnt As System.Windows.Forms.Control
        ' The target comes from the current mouse position, not from the sender, so the deepest
        ' control under the pointer is used.
        clkcnt = GetMousePointToControl(Me)
        ' A click that resolves to the form itself shows no help.
        If TypeOf (clkcnt) Is System.Windows.Forms.Form Then
            Exit Sub
        End If
        ' Only disabled controls that implement IJalnorexHelpControl are handled here. Clicks that
        ' resolve to the form itself or to an enabled control are ignored.
        If clkcnt.Enabled Then
            Exit Sub
        End If
        If Not TypeOf (clkcnt) Is IJalnorexHelpControl Then
            Exit Sub
        End If
        Dim essamsheet As JalnorexSheet
        Dim essamsheetex As JalnorexSheetEx
        Dim multirowsheet As JalnorexMultiRowSheet
        Dim multirowsheetex As JalnorexMultiRowSheetEx

        ' Select Case True runs the first Case whose TypeOf test is True, so the order of the
        ' cases decides which handler takes a control that matches more than one type.
        Dim hitBool As Boolean = True
        Select Case hitBool
            Case TypeOf (clkcnt) Is JalnorexSheet
                essamsheet = DirectCast(clkcnt, JalnorexSheet)
                ' The cell comes from the pointer position; column -1 means no cell was hit, and
                ' then no help is shown.
                Dim cellpos As Position = GetClickedCell(essamsheet, e)
                If cellpos.Column > -1 Then
                    essamsheet.Controller.ShowAutoHelp(cellpos)
                End If

            Case TypeOf (clkcnt) Is JalnorexSheetEx
                essamsheetex = DirectCast(clkcnt, JalnorexSheetEx)
                Dim cellpos As Position = GetClickedCell(essamsheetex, e)
                If cellpos.Column > -1 Then
                    essamsheetex.Controller.ShowAutoHelp(cellpos)
                End If

            Case TypeOf (clkcnt) Is JalnorexMultiRowSheet
                multirowsheet = DirectCast(clkcnt, JalnorexMultiRowSheet)
                ' The row, column and subrow of the hit cell; -1 columns show nothing, otherwise
                ' help is shown for the key of the cell at that position.
                Dim mcellpos As MPosition = GetClickedMCell(multirowsheet, e)
                If mcellpos.Column <> -1 Then
                    multirowsheet.Controller.ShowAutoHelp(multirowsheet(mcellpos).Key)
                End If

            Case TypeOf (clkcnt) Is JalnorexMultiRowSheetEx
                multirowsheetex = DirectCast(clkcnt, JalnorexMultiRowSheetEx)
                Dim mcellpos As MPosition = GetClickedMCell(multirowsheetex, e)
                If mcellpos.Column <> -1 Then
                    multirowsheetex.Controller.ShowAutoHelp(multirowsheetex(mcellpos).Key)
                End If

            Case Else
                ' Other help controls can redirect help to another control through GetHelpControl.
                Dim target As Control = DirectCast(clkcnt, IJalnorexHelpControl).GetHelpControl
                If target Is Nothing Then
                    'ヘルプ対象コントロールが指定されていない場合、クリックされたコントロールのヘルプを開く
                    HelpController.Instance.ShowItemHelp(clkcnt)
                Else
                    '指定されたヘルプ対象コントロールのヘルプを開く
                    HelpController.Instance.ShowItemHelp(target)
                End If
        End Select


    End Sub

    ''' <summary>
    ''' 画面上のマウス位置からコントロールを取得する
    ''' </summary>
    ''' <param name="TargetControl">対象コントロール</param>
    ''' <returns>マウス位置のコントロール</returns>
    ''' <remarks></remarks>
    Private Function GetMousePointToControl(ByVal TargetControl As System.Windows.Forms.Control) As System.Windows.Forms.Control
        'マウスの位置座標をクライアント座標に変換する
        Dim ScreenPos As Point = System.Windows.Forms.Control.MousePosition
        ' The screen position of the mouse is converted to this control's client coordinates for
        ' the hit test.
        Dim ClientPos As Point = TargetControl.PointToClient(ScreenPos)

        Dim Cnt As System.Windows.Forms.Control
        ' GetChildAtPoint returns only a direct child, so the search goes down one level per call.
        Cnt = TargetControl.GetChildAtPoint(ClientPos)
        If Cnt Is Nothing Then
            ' With no child under the point, the container itself is the result.
            Cnt = TargetControl
        Else
            If Cnt.HasChildren Then
                '子コントロールがある場合は再帰的に探す
                Cnt = GetMousePointToControl(Cnt)
            End If
        End If
        'コントロールを返す
        Return Cnt

    End Function

    ''' <summary>
    ''' マウスポインタ座標から、シート上でクリックされたセルの位置を取得する
    ''' </summary>
    ''' <param name="sheet">対象シート</param>
    ''' <param name="e">マウスイベント引数</param>
    ''' <returns>クリックされたセルの位置</returns>
    ''' <remarks>クリックされたセルが無い場合は、列行ともに－1のPositionが返されます。</remarks>
    Public Function GetClickedCell(ByVal sheet As Sheet, ByVal e As MouseEventArgs) As Position


        'マウスの位置座標をクライアント座標に変換する
        Dim ScreenPos As Point = System.Windows.Forms.Control.MousePosition
        ' The event argument is not read; the position comes from Control.MousePosition, like the
        ' control search.
        Dim ClientPos As Point = sheet.PointToClient(ScreenPos)

        Dim r As Integer, c As Integer
        Dim pos As Position

        ' Tests every cell, columns outer and rows inner, and returns the first rectangle that
        ' holds the point; the work grows with MaxColumns times MaxRows.
        For c = 0 To sheet.MaxColumns - 1
            For r = 0 To sheet.MaxRows - 1
                pos = New Position(c, r)
                If sheet.PositionToRectangle(pos).Contains(ClientPos) Then
                    Return pos
                End If
            Next
        Next

        ' (-1,-1) means the point is on no cell; callers test the column against -1.
        Return New Position(-1, -1)

    End Function


    ''' <summary>
    ''' マウスポインタ座標から、シート上でクリックされたセルの位置を取得する
    ''' </summary>
    ''' <param name="sheet">対象シート</param>
    ''' <param name="e">マウスイベント引数</param>
    ''' <returns>クリックされたセルの位置</returns>
    ''' <remarks>クリックされたセルが無い場合は、行列ともに－1のPositionが返されます。</remarks>
    Public Function GetClickedMCell(ByVal sheet As MultiRowSheet, ByVal e As MouseEventArgs) As MPosition

        'マウスの位置座標をクライアント座標に変換する
        Dim ScreenPos As Point = System.Windows.Forms.Control.MousePosition
        ' Two steps: first find the multi-row whose full template range holds the point, then scan
        ' only the cells of that row.
        Dim ClientPos As Point = sheet.PointToClient(ScreenPos)

        Dim r As Integer, c As Integer, sr As Integer
        Dim mpos As MPosition
        Dim rng As MRange
        Dim tmpFlg As Boolean = False
        ' The range of a row runs from template cell (0,0) to the last template column and subrow.
        Dim lastsc As Integer = sheet.Template.Cells.MaxColumns - 1
        Dim lastsr As Integer = sheet.Template.Cells.MaxRows - 1

        tmpFlg = False
        For r = 0 To sheet.MaxMRows - 1
            rng = New MRange(New MPosition(r, 0, 0), New MPosition(r, lastsc, lastsr))
            ' Exit For leaves r at the matching row, and the second loop reads r as that index.
            If sheet.RangeToRectangle(rng).Contains(ClientPos) Then
                tmpFlg = True
                Exit For
            End If
        Next

        If tmpFlg Then
            For c = 0 To sheet.Template.Cells.MaxColumns - 1
                For sr = 0 To sheet.Template.Cells.MaxRows - 1
                    ' r is still the row found by the first loop; only column c and subrow sr vary
                    ' here.
                    mpos = New MPosition(r, c, sr)
                    If sheet.PositionToRectangle(mpos).Contains(ClientPos) Then
                        Return mpos
                    End If
                Next
            Next
        End If
        ' (-1,-1,-1) means no row or cell holds the point.
        Return New MPosition(-1, -1, -1)

    End Function

#End Region

#Region "予備機能関係"

    Private Sub FormBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'ファンクションキーHELPキー機能（F1）
        If e.KeyCode = Keys.F1 AndAlso Not e.Shift Then
            HelpController.Instance.ShowFormHelp(Me)
        End If
    End Sub

    Private Sub FormBase_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The form is repainted on every activation.
        Me.Refresh()
        ' Activations before the first Shown are not recorded as the last active form.
        If m_IsShown Then
            FormController.LastActivateForm = Me
        End If
    End Sub

    Private Sub FormBase_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Set before the design-mode check so Activated can start recording this form.
        m_IsShown = True
        FormController.LastActivateForm = Me
        ' Applies the Maximized state chosen by LoadWindowSize, now that the form has been shown
        ' at its normal size.
        Me.WindowState = Me.newWindowState

        If Me.DesignMode Then
            Exit Sub
        End If

        ' Personal-info forms log a start entry and set the flag that allows the end entry in
        ' Closed.
        If Me.IsPersonalInfoInput Then
            Call Me.RegistPersonalInfoLog(FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Start)
            Me.m_IsPersonalInfoLaodLogUmu = True
        End If

        ' Forms opened in Window mode are brought to the foreground.
        If Me.m_FormOpenMode = FwkConst.FormOpenMode.Window Then
            Me.Activate()
        End If
    End Sub

#Region "個人情報操作ログ記録メソッド"
    ''' <summary>
    ''' 個人情報操作ログ記録メソッド
    ''' </summary>
    ''' <param name="logKbn">操作区分</param>
    ''' <param name="userContext">操作者コンテキスト</param>
    ''' <param name="shori">処理名</param>
    ''' <param name="addNaiyo">追加内容</param>
    ''' <remarks>if userContext is nothing then me.usercontext. 
    ''' if shori = '' then 画面名</remarks>
    Public Sub RegistPersonalInfoLog(ByVal logKbn As FwkConst.PersonalInfoLogKbn, _
                                     Optional ByVal userContext As UserContextData = Nothing, _
                                     Optional ByVal shori As String = "", _
                                     Optional ByVal addNaiyo As String = "")
        ' Falls back to the form's context, so the Komonsaki read below comes from this form
        ' unless another context is given.
        If userContext Is Nothing Then
            userContext = Me.UserContext
        End If

        ' An empty or missing process name becomes the form's caption text.
        If String.IsNullOrEmpty(shori) Then
            shori = Me.Text
        End If

        ' One entry is sent in a collection of one.
        Dim n As New CmmPersonalInfoLogInfoCollection
        Dim input As CmmPersonalInfoLogInfoInputData
        input = New CmmPersonalInfoLogInfoInputData
        ' Local time of the call.
        input.Shoribi = DateTime.Now
        input.KomonsakiID = userContext.Komonsaki.KomonsakiID
        input.KomonsakiName = userContext.Komonsaki.Name
        input.ShoriNendo = userContext.Komonsaki.FromJigyoNendo
        input.Shori = shori

        ' Each kind maps to a fixed label; only the Data kind appends addNaiyo, for example "[電子]"
        ' followed by that text. A kind not listed leaves Naiyo unset.
        Select Case logKbn
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Start
                input.Naiyo = "[起動]"
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_End
                input.Naiyo = "[終了]"
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Out
                input.Naiyo = "[出力]"
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_In
                input.Naiyo = "[取込]"
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Data
                input.Naiyo = String.Format("[電子]{0}", addNaiyo)
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Delete
                input.Naiyo = "[削除]"
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Copy
                input.Naiyo = "[複写]"
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Backup
                input.Naiyo = "[バックアップ]"
            Case FwkConst.PersonalInfoLogKbn.PersonalInfoLogKbn_Restore
                input.Naiyo = "[復旧]"
        End Select

        ' The operating-system account name of the process user.
        input.AccountName = Environment.UserName

        n.Add(input)

        Dim gw As New Jalnorex.Pap05.Framework.UI.ServiceGateway.FwkPersonalInfoUtilLogicGW
        ' Sends the entry through the service gateway with the chosen context.
        Call gw.LogRegist(userContext, n)
    End Sub

#End Region

#End Region
#Region "画面を遅延解放する"
    Private Delegate Sub ReleaseObjectDelegate()

    ''' <summary>
    ''' 画面を遅延解放する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RelaaseObject()
        ' The delay is read from the AutoDisposeDelay setting in milliseconds; zero, a negative or
        ' a missing value falls back to 5000. Sleep blocks the calling thread for that time.
        Try
            Dim delayTime As Integer = NullReplace.NInt(RegUtil.GetSettingString("AutoDisposeDelay", Nothing))
            If delayTime > 0 Then
                Threading.Thread.Sleep(delayTime)
            Else
                Threading.Thread.Sleep(5000)
            End If

            ' Child modals are released first, then the DataSet fields of this form and of the
            ' objects it references.
            Me.ReleaseChildModalForms()
            Me.ReleaseDataset(Me, True)
        Catch ex As Exception
            ' Failures are only logged, so a partial release leaves the rest as it was.
            Logger.Instance.WriteLine(LogLevel.WARN, ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 子モーダル画面をコレクションに追加する
    ''' </summary>
    ''' <param name="form">子モーダル画面</param>
    ''' <remarks></remarks>
    Friend Sub AddChildModalForm(ByVal form As FormBase)
        ' Only the exact value "Y" turns tracking off; no trimming or case change is applied here.
        If RegUtil.GetSettingString("DisableAutoDispose", Nothing) = "Y" Then
            Return
        End If
        ' A child that disposes itself removes itself from the list through this handler, so the
        ' list holds only live children.
        AddHandler form.Disposed, AddressOf DisposedByChildModal
        Me.m_ChildModalForms.Add(form)
    End Sub
    ''' <summary>
    ''' 子モーダル画面をすべて解放する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReleaseChildModalForms()
        ' The Disposed handler is removed before each Dispose, so DisposedByChildModal does not
        ' change the list while this For Each walks it.
        For Each ChildModal As FormBase In Me.m_ChildModalForms
            If ChildModal IsNot Nothing Then
                RemoveHandler ChildModal.Disposed, AddressOf DisposedByChildModal
                ' Invoking the MethodInvoker calls Dispose synchronously on the current thread.
                Dim disposeDelegate As New MethodInvoker(AddressOf ChildModal.Dispose)
                disposeDelegate.Invoke()
            End If
        Next
        ' The list is emptied once all children have been disposed.
        Me.m_ChildModalForms.Clear()
    End Sub
    ''' <summary>
    ''' 子モーダル画面がユーザー操作で閉じられた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Private Sub DisposedByChildModal(ByVal sender As Object, ByVal args As EventArgs)
        ' The sender is always a child added by AddChildModalForm, since that is the only place
        ' this handler is attached.
        Dim child As FormBase = DirectCast(sender, FormBase)
        ' The handler is removed when the child leaves the list, so it does not keep a reference
        ' to the disposed child.
        If Me.m_ChildModalForms.Contains(child) Then
            RemoveHandler child.Disposed, AddressOf DisposedByChildModal
            Me.m_ChildModalForms.Remove(child)
        End If
        child = Nothing
    End Sub
    ''' <summary>
    ''' メンバのデータセット開放処理
    ''' </summary>
    ''' <param name="instance">処理対象オブジェクト</param>
    ''' <param name="isChildSearch">子検索フラグ</param>
    ''' <remarks></remarks>
    Private Sub ReleaseDataset(ByVal instance As Object, ByVal isChildSearch As Boolean)
        ' Modal dialogs keep their data; the check reads this form, not the instance being
        ' scanned.
        If Me.IsModalDialog Then
            Return
        End If
        ' Reflection lists the fields of the runtime type; private fields declared only in base
        ' classes such as FormBase are not included.
        Dim t As Type = instance.GetType

        'インスタンス メンバのフィールド情報を検索
        Dim fi As Reflection.FieldInfo
        Dim work As Object
        For Each fi In t.GetFields( _
                Reflection.BindingFlags.Instance _
                Or Reflection.BindingFlags.Public _
                Or Reflection.BindingFlags.NonPublic)
            'データセットの開放処理
            work = fi.GetValue(instance)

            If work Is Nothing Then
                Continue For
            End If
            ' A DataSet field is set to Nothing, which drops the reference without calling
            ' Dispose.
            If TypeOf work Is DataSet Then
                fi.SetValue(instance, Nothing)
            Else
                ' DataHolder fields and Control fields are skipped, so held data and the control
                ' tree are not touched.
                If TypeOf work Is DataHolder Then
                    '外されたコレクション解放処理はここにはいれない
                    '別途コレクション解放の仕組みを構築してその仕組みの内部で行う
                    Continue For
                ElseIf TypeOf work Is Control Then
                    Continue For
                End If
                ' Goes one level deep: objects held by this form's fields are scanned with
                ' isChildSearch False, so their own DataSet fields are cleared, but nothing deeper
                ' is followed.
                If isChildSearch Then
                    ReleaseDataset(work, False)
                End If
            End If
        Next
    End Sub
#End Region
End Class
