' Ties a pop-up guide form (JalnorexGuideForm) to one input target, which is a plain Control, a
' cell of an ElTabelle Sheet or a cell of a MultiRowSheet, and can also tie it to a narrowing
' source that is read when the guide opens. Designer-set properties hold the targets and the
' display options. The WithEvents handlers open the guide when the target is entered (if
' IsViewConnect is on), pass typed text and Up/Down keys to the open form, and close it when the
' target is left. Each close made by the component goes through DeleteGuide and raises GuideClose
' once, with m_CloseRaised keeping the form's own Closed handler from raising it again. ParentForm
' must be set before DisplayGuide runs, and at most one guide form is held, in m_GuideForm.
Imports System.ComponentModel

Partial Public Class JalnorexGuide
    Inherits System.ComponentModel.Component

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Chains to the parameterless constructor so the property defaults are set, then registers
    ''' with the designer container so the component is disposed along with its form.
    ''' </summary>
    Public Sub New(ByVal Container As IContainer)
        MyClass.New()

        Container.Add(Me)

    End Sub

    ''' <summary>
    ''' The properties start at the values their DefaultValue attributes name, since the designer
    ''' writes no line for a property left at its default.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        m_AddGuide = True
        m_IsViewConnect = True
        ' Keep these four values in step with the DefaultValue attributes on IsAddGuide,
        ' IsViewConnect, GridCodeWidth and GridNameWidth (True, True, 50, 135).
        m_GridCodeWidth = 50
        m_GridNameWidth = 135
    End Sub

    ''' <summary>
    ''' Disposes only the designer container; the guide form is released through DeleteGuide.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' The form that hosts the guide. DisplayGuide throws if it is unset, DeleteGuide repaints and
    ''' reactivates it, and GetGuideViewData takes its UserContext.
    ''' </summary>
    Private WithEvents m_ParentForm As FormBase
    ''' <summary>
    ''' Non-Nothing only while a guide is open. DisplayGuide returns early when it is set, so
    ''' repeated enter events never create a second form.
    ''' </summary>
    Private WithEvents m_GuideForm As JalnorexGuideForm
    Dim m_GuideViewName As String
    Dim m_GuideTitle As String
    Dim m_GuidePosition As GuidePos
    Dim m_AddGuide As Boolean
    Private WithEvents m_TargetControl As Control
    Dim m_IsViewConnect As Boolean
    Dim m_IsNarrow As Boolean
    Dim m_NarrowLock As Boolean


    '入力制限用コントロールTargetWorkSheet
    Private WithEvents m_TargetMRowSheet As GrapeCity.Win.ElTabelle.MultiRowSheet
    ''' <summary>
    ''' The one cell of the MultiRowSheet that acts as the target. Handlers compare ActivePosition
    ''' against it, so other cells of the same sheet neither open nor close the guide.
    ''' </summary>
    Dim m_TargetMRowSheetPosition As GrapeCity.Win.ElTabelle.MPosition
    Private WithEvents m_TargetWorkSheet As GrapeCity.Win.ElTabelle.Sheet
    Dim m_TargetWorkSheetPosition As GrapeCity.Win.ElTabelle.Position


    ''' <summary>
    ''' Cells read for the narrowing text when IsNarrow is on; DisplayGuide takes them once, at open
    ''' time.
    ''' </summary>
    Dim m_NarrowMRowSheetPosition As GrapeCity.Win.ElTabelle.MPosition
    Dim m_NarrowWorkSheetPosition As GrapeCity.Win.ElTabelle.Position

    ''' <summary>
    ''' Screen rectangle of the target, recomputed each time a guide opens and exposed read-only
    ''' through TargetRect.
    ''' </summary>
    Dim m_TargetRect As Rectangle
    ''' <summary>
    ''' Has no DefaultValue attribute, so the designer writes it whenever it differs from an empty
    ''' Size.
    ''' </summary>
    Dim m_GuideSize As Size
    Dim m_GridCodeWidth As Integer
    Dim m_GridNameWidth As Integer


    '追加 Mod Start
    <Category("Jalnorex"), _
      DefaultValue(""), _
      Description("入力ガイドに与えるビューテーブル名を取得 または設定します。")> _
    Public Property GuideViewName() As String
        Get
            Return m_GuideViewName
        End Get
        Set(ByVal value As String)
            m_GuideViewName = value
        End Set
    End Property

    <Category("Jalnorex"), _
      Description("親フォームを指定します。")> _
      Property ParentForm() As FormBase
        Get
            Return m_ParentForm
        End Get
        Set(ByVal value As FormBase)
            m_ParentForm = value
        End Set
    End Property
    ''' <summary>
    ''' The designer finds ShouldSerializeX/ResetX pairs by name. ParentForm is written to the
    ''' form's code only when set, and "Reset" in the property grid clears it. The same pair pattern
    ''' repeats for each reference-typed property below.
    ''' </summary>
    Private Function ShouldSerializeParentForm() As Boolean
        Return Not (m_ParentForm Is Nothing)
    End Function
    Private Sub ResetParentForm()
        m_ParentForm = Nothing
    End Sub

    <Category("Jalnorex"), _
        DefaultValue(""), _
        Description("入力ガイドのタイトルバーに表示する内容を取得 または設定します。")> _
        Public Property GuideTitle() As String
        Get
            Return m_GuideTitle
        End Get
        Set(ByVal value As String)
            m_GuideTitle = value
        End Set
    End Property
    ''' <summary>
    ''' Stored by GuidePosition; AutoPosition, value 0, is what a new component starts with.
    ''' </summary>
    Public Enum GuidePos
        AutoPosition = 0
        RightDown = 1
        RightUp = 2
        LeftDown = 3
        LeftUp = 4
        TopLeft = 5
        TopMiddle = 6
        TopRight = 7
        BottomLeft = 8
        BottomMiddle = 9
        BottomRight = 10
    End Enum
    ''' <summary>
    ''' The default is given as a type plus string and converted to GuidePos.AutoPosition. The
    ''' field's initial zero already equals it, so the constructor needs no line for it.
    ''' </summary>
    <Category("Jalnorex"), _
     Description("入力ガイドの表示位置を取得 または設定します。"), _
     DefaultValue(GetType(GuidePos), "AutoPosition")> _
     Public Property GuidePosition() As GuidePos
        Get
            Return m_GuidePosition
        End Get
        Set(ByVal value As GuidePos)
            m_GuidePosition = value
        End Set
    End Property

    <Category("Jalnorex"), _
      Description("入力内容を入力ガイドの選択に反映させるコントロールを取得 または設定します。")> _
    Public Property TargetControl() As Control
        Get
            Return m_TargetControl
        End Get
        Set(ByVal value As Control)
            m_TargetControl = value
        End Set
    End Property
    Private Function ShouldSerializeTargetControl() As Boolean
        Return Not (m_TargetControl Is Nothing)
    End Function
    Private Sub ResetTargetControl()
        m_TargetControl = Nothing
    End Sub

    <Category("Jalnorex"), _
     Description("入力内容を入力ガイドの選択に反映させるMultiRowSheetを取得 または設定します。")> _
   Public Property TargetMRowSheet() As GrapeCity.Win.ElTabelle.MultiRowSheet
        Get
            Return m_TargetMRowSheet
        End Get
        Set(ByVal value As GrapeCity.Win.ElTabelle.MultiRowSheet)
            m_TargetMRowSheet = value
        End Set
    End Property
    Private Function ShouldSerializeTargetMRowSheet() As Boolean
        Return Not (m_TargetMRowSheet Is Nothing)
    End Function
    Private Sub ResetTargetMRowSheet()
        m_TargetMRowSheet = Nothing
    End Sub

    <Category("Jalnorex"), _
     Description("入力内容を入力ガイドの選択に反映させるMultiRowSheet内のセルの位置を取得 または設定します。")> _
           Public Property TargetMRowSheetPosition() As GrapeCity.Win.ElTabelle.MPosition
        Get
            Return m_TargetMRowSheetPosition
        End Get
        Set(ByVal value As GrapeCity.Win.ElTabelle.MPosition)
            m_TargetMRowSheetPosition = value
        End Set
    End Property

    <Category("Jalnorex"), _
        Description("入力内容を入力ガイドの選択に反映させるSheetを取得 または設定します。")> _
        Public Property TargetWorkSheet() As GrapeCity.Win.ElTabelle.Sheet
        Get
            Return m_TargetWorkSheet
        End Get
        Set(value As GrapeCity.Win.ElTabelle.Sheet)
            m_TargetWorkSheet = value
        End Set
    End Property
    Private Function ShouldSerializeTargetWorkSheet() As Boolean
        Return Not (m_TargetWorkSheet Is Nothing)
    End Function
    Private Sub ResetTargetWorkSheet()
        m_TargetWorkSheet = Nothing
    End Sub

    <Category("Jalnorex"), _
     Description("入力内容を入力ガイドの選択に反映させるSheetを内のセル取得 または設定します。")> _
           Public Property TargetWorkSheetPosition() As GrapeCity.Win.ElTabelle.Position
        Get
            Return m_TargetWorkSheetPosition
        End Get
        Set(ByVal value As GrapeCity.Win.ElTabelle.Position)
            m_TargetWorkSheetPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid because it is computed at run time, not configured.
    ''' </summary>
    <Browsable(False)> _
     Public ReadOnly Property TargetRect() As Rectangle
        Get
            Return m_TargetRect
        End Get
    End Property

    <Category("Jalnorex"), _
       DefaultValue(False), _
       Description("入力ガイドの絞込条件を使用するかを取得 または設定します。")> _
       Public Property IsNarrow() As Boolean
        Get
            Return m_IsNarrow
        End Get
        Set(ByVal value As Boolean)
            m_IsNarrow = value
        End Set
    End Property

    '追加 Mod End
    Private WithEvents m_NarrowControl As Control


    ''' <summary>
    ''' Has no DefaultValue; ShouldSerializeNarrowControl decides whether the designer writes it.
    ''' </summary>
    <Description("入力ガイドの絞込条件と連動するコントロールを取得 または設定します。")> _
    <Category("Jalnorex")> _
    Public Property NarrowControl() As Control
        Get
            Return m_NarrowControl
        End Get
        Set(ByVal value As Control)
            m_NarrowControl = value
        End Set
    End Property
    Private Function ShouldSerializeNarrowControl() As Boolean
        Return Not (m_NarrowControl Is Nothing)
    End Function
    Private Sub ResetNarrowControl()
        m_NarrowControl = Nothing
    End Sub

    Private WithEvents m_NarrowMRowSheet As GrapeCity.Win.ElTabelle.MultiRowSheet
    <Category("Jalnorex"), _
     Description("入力ガイドの絞込条件と連動するMultiRowSheetを取得 または設定します。")> _
   Public Property NarrowMRowSheet() As GrapeCity.Win.ElTabelle.MultiRowSheet
        Get
            Return m_NarrowMRowSheet
        End Get
        Set(ByVal value As GrapeCity.Win.ElTabelle.MultiRowSheet)
            m_NarrowMRowSheet = value
        End Set
    End Property
    Private Function ShouldSerializeNarrowMRowSheet() As Boolean
        Return Not (m_NarrowMRowSheet Is Nothing)
    End Function
    Private Sub ResetNarrowMRowSheet()
        m_NarrowMRowSheet = Nothing
    End Sub

    <Category("Jalnorex"), _
    Description("入力ガイドの絞込条件と連動するMultiRowSheet内のセルの位置を取得 または設定します。")> _
    Public Property NarrowMRowSheetPosition() As GrapeCity.Win.ElTabelle.MPosition
        Get
            Return m_NarrowMRowSheetPosition
        End Get
        Set(ByVal value As GrapeCity.Win.ElTabelle.MPosition)
            m_NarrowMRowSheetPosition = value
        End Set
    End Property

    Private WithEvents m_NarrowWorkSheet As GrapeCity.Win.ElTabelle.Sheet
    ''' <summary>
    ''' Going by the code, this sheet is only read, at NarrowWorkSheetPosition, for the narrowing
    ''' text in DisplayGuide; it is never watched as a target.
    ''' </summary>
    <Category("Jalnorex"), _
        Description("入力内容を入力ガイドの選択に反映させるSheetを取得 または設定します。")> _
        Public Property NarrowWorkSheet() As GrapeCity.Win.ElTabelle.Sheet
        Get
            Return m_NarrowWorkSheet
        End Get
        Set(value As GrapeCity.Win.ElTabelle.Sheet)
            m_NarrowWorkSheet = value
        End Set
    End Property
    Private Function ShouldSerializeNarrowWorkSheet() As Boolean
        Return Not (m_NarrowWorkSheet Is Nothing)
    End Function
    Private Sub ResetNarrowWorkSheet()
        m_NarrowWorkSheet = Nothing
    End Sub

    <Category("Jalnorex"), _
     Description("入力内容を入力ガイドの選択に反映させるSheet内のセルを取得 または設定します。")> _
           Public Property NarrowWorkSheetPosition() As GrapeCity.Win.ElTabelle.Position
        Get
            Return m_NarrowWorkSheetPosition
        End Get
        Set(ByVal value As GrapeCity.Win.ElTabelle.Position)
            m_NarrowWorkSheetPosition = value
        End Set
    End Property

    <Category("Jalnorex"), _
     Description("入力ガイドの絞込条件リストを固定するかを取得 または設定します。"), _
           DefaultValue(False)> _
           Public Property NarrowLock() As Boolean
        Get
            Return m_NarrowLock
        End Get
        Set(ByVal value As Boolean)
            m_NarrowLock = value
        End Set
    End Property

    <Category("Jalnorex"), _
     Description("入力ガイドのガイド登録機能を使用するかを取得 または設定します。"), _
     DefaultValue(True)> _
     Public Property IsAddGuide() As Boolean
        Get
            Return m_AddGuide
        End Get
        Set(ByVal value As Boolean)
            m_AddGuide = value
        End Set
    End Property

    <Category("Jalnorex"), _
      Description("入力ガイドの画面サイズを取得 または設定します。")> _
    Public Property GuideSize() As Size
        Get
            Return m_GuideSize
        End Get
        Set(ByVal value As Size)
            m_GuideSize = value
        End Set
    End Property

    <Category("Jalnorex"), _
      Description("入力ガイドのコード欄の列の幅を取得 または設定します。"), _
      DefaultValue(50)> _
      Public Property GridCodeWidth() As Integer
        Get
            Return m_GridCodeWidth
        End Get
        Set(ByVal value As Integer)
            m_GridCodeWidth = value
        End Set
    End Property
    <Category("Jalnorex"), _
      Description("入力ガイドの名称欄の列の幅を取得 または設定します。"), _
      DefaultValue(135)> _
      Public Property GridNameWidth() As Integer
        Get
            Return m_GridNameWidth
        End Get
        Set(ByVal value As Integer)
            m_GridNameWidth = value
        End Set
    End Property

    ''' <summary>
    ''' When False, the Enter and EnteredCell handlers open nothing, but the public DisplayGuide
    ''' still opens a guide on request.
    ''' </summary>
    <Category("Jalnorex"), _
Description("ガイド表示時にビューテーブルから情報を取得する場合True、取得しない場合False"), _
  DefaultValue(True)> _
  Property IsViewConnect() As Boolean
        Get
            Return m_IsViewConnect
        End Get
        Set(ByVal value As Boolean)
            m_IsViewConnect = value
        End Set
    End Property

    '2008/04/02項目移動イベントテスト（フラグを立てないため）
    Private Function IsExcuteTargetEvent(ByVal HandleControl As Object) As Boolean
        ' Picks which configured target drives the guide, in the priority order Control, then
        ' Sheet, then MultiRowSheet. With both TargetControl and TargetWorkSheet set, for example,
        ' a sheet event returns False, so only the control opens and feeds the guide. Any other
        ' object falls off the end and returns the default False.
        If HandleControl Is Nothing Then
            Return False
        ElseIf HandleControl Is m_TargetControl Then
            Return True
        ElseIf HandleControl Is m_TargetWorkSheet Then
            Return m_TargetControl Is Nothing
        ElseIf HandleControl Is m_TargetMRowSheet Then
            Return m_TargetControl Is Nothing And m_TargetWorkSheet Is Nothing

        End If
    End Function

    '追加 Mod Start
    Private Sub m_TargetControl_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_TargetControl.Enter
        ' The control's current text becomes the guide's initial search text.
        If m_IsViewConnect Then
            DisplayGuide(m_TargetControl.Text, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enter covers focus arriving at the sheet and EnteredCell covers moves between cells inside
    ''' it; both go to the same check.
    ''' </summary>
    Private Sub m_TargetWorkSheet_EnteredCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetWorkSheet.EnteredCell
        If m_IsViewConnect Then
            DiplayGuideForWorkSheet()
        End If
    End Sub

    Private Sub m_TargetWorkSheet_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetWorkSheet.Enter
        If m_IsViewConnect Then
            DiplayGuideForWorkSheet()
        End If
    End Sub

    Private Sub DiplayGuideForWorkSheet()
        ' Opens only when this sheet is the prevailing target and the active cell is exactly
        ' TargetWorkSheetPosition. Because DisplayGuide returns when a form exists, Enter and
        ' EnteredCell firing together do not open two guides.
        If IsExcuteTargetEvent(m_TargetWorkSheet) And (m_TargetWorkSheet.ActivePosition.Equals(m_TargetWorkSheetPosition)) Then
            DisplayGuide(m_TargetWorkSheet.ActiveCell.Text, Nothing)
        End If
    End Sub
    Private Sub m_TargetMRowSheet_EnteredCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetMRowSheet.EnteredCell
        If m_IsViewConnect Then
            DiplayGuideForMRowSheet()
        End If
    End Sub

    Private Sub m_TargetMRowSheet_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetMRowSheet.Enter
        If m_IsViewConnect Then
            DiplayGuideForMRowSheet()
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the Sheet version, compared against the MultiRowSheet's MPosition.
    ''' </summary>
    Private Sub DiplayGuideForMRowSheet()
        If IsExcuteTargetEvent(m_TargetMRowSheet) And (m_TargetMRowSheet.ActivePosition.Equals(m_TargetMRowSheetPosition)) Then

            DisplayGuide(m_TargetMRowSheet.ActiveCell.Text, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Set to False when a guide opens and to True just before the component itself raises
    ''' GuideClose, so m_GuideForm_Closed can tell whether the close was already reported.
    ''' </summary>
    Private m_CloseRaised As Boolean
    ''' <summary>
    ''' Closes whenever a guide is open, without the target-priority check the sheet handlers use.
    ''' </summary>
    Private Sub m_TargetControl_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_TargetControl.Leave
        If Not m_GuideForm Is Nothing Then
            m_CloseRaised = True
            ' The selection and the KeepHighlighted flag must be read before DeleteGuide, which
            ' disposes the form and sets m_GuideForm to Nothing.
            Dim ActiveGuideData As GuideRowData = m_GuideForm.GetActiveGuideData
            Dim IsHilight As Boolean = m_GuideForm.dgdGuide.KeepHighlighted
            DeleteGuide()
            RaiseEvent GuideClose(ActiveGuideData, IsHilight)
        End If
    End Sub
#Region "入力コントロールイベント処理"
    ''' <summary>
    ''' Reacts only to a leave from the target cell while a guide is open; moves between other cells
    ''' are ignored.
    ''' </summary>
    Private Sub m_TargetWorkSheet_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.LeaveCellEventArgs) Handles m_TargetWorkSheet.LeaveCell
        ' A leave already cancelled by another handler keeps the active cell in place, so the
        ' guide is left open.
        If e.Cancel = True Then
            Exit Sub
        End If
        If m_GuideForm Is Nothing Then
            Exit Sub
        End If
        '処理を行うデータの判定
        If (IsExcuteTargetEvent(m_TargetWorkSheet) = False Or (m_TargetWorkSheet.ActivePosition.Equals(m_TargetWorkSheetPosition) = False)) Then
            Exit Sub
        End If

        ' For a Cancel or Delete move, the new position is pinned to the current cell and the
        ' guide stays open instead of closing.
        If e.MoveStatus = GrapeCity.Win.ElTabelle.MoveStatus.Cancel Or e.MoveStatus = GrapeCity.Win.ElTabelle.MoveStatus.Delete Then

            e.NewPosition = m_TargetWorkSheet.ActivePosition

            Exit Sub
        End If
        m_CloseRaised = True
        Dim ActiveGuideData As GuideRowData = m_GuideForm.GetActiveGuideData
        Dim IsHilight As Boolean = m_GuideForm.dgdGuide.KeepHighlighted
        DeleteGuide()
        RaiseEvent GuideClose(ActiveGuideData, IsHilight)

    End Sub


    ''' <summary>
    ''' Covers focus leaving the whole sheet while the target cell is active, which LeaveCell does
    ''' not report.
    ''' </summary>
    Private Sub m_TargetWorkSheet_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetWorkSheet.Leave
        If m_GuideForm Is Nothing Then
            Exit Sub
        End If
        '処理を行うデータの判定
        If (IsExcuteTargetEvent(m_TargetWorkSheet) = False Or (m_TargetWorkSheet.ActivePosition.Equals(m_TargetWorkSheetPosition) = False)) Then
            Exit Sub
        End If
        m_CloseRaised = True
        Dim ActiveGuideData As GuideRowData = m_GuideForm.GetActiveGuideData
        Dim IsHilight As Boolean = m_GuideForm.dgdGuide.KeepHighlighted
        DeleteGuide()
        RaiseEvent GuideClose(ActiveGuideData, IsHilight)

    End Sub

    ''' <summary>
    ''' Mirrors the Sheet LeaveCell handler, using the MultiRowSheet's MPosition and
    ''' MLeaveCellEventArgs.
    ''' </summary>
    Private Sub m_TargetMRowSheet_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles m_TargetMRowSheet.LeaveCell
        If e.Cancel = True Then
            Exit Sub
        End If
        If m_GuideForm Is Nothing Then
            Exit Sub
        End If
        '処理を行うデータの判定
        If (IsExcuteTargetEvent(m_TargetMRowSheet) = False Or (m_TargetMRowSheet.ActivePosition.Equals(m_TargetMRowSheetPosition) = False)) Then
            Exit Sub
        End If

        If e.MoveStatus = GrapeCity.Win.ElTabelle.MoveStatus.Cancel Or e.MoveStatus = GrapeCity.Win.ElTabelle.MoveStatus.Delete Then

            e.NewPosition = m_TargetMRowSheet.ActivePosition

            Exit Sub
        End If
        m_CloseRaised = True
        Dim ActiveGuideData As GuideRowData = m_GuideForm.GetActiveGuideData
        Dim IsHilight As Boolean = m_GuideForm.dgdGuide.KeepHighlighted
        DeleteGuide()
        RaiseEvent GuideClose(ActiveGuideData, IsHilight)

    End Sub


    ''' <summary>
    ''' Mirrors the Sheet Leave handler for the MultiRowSheet.
    ''' </summary>
    Private Sub m_TargetMRowSheet_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetMRowSheet.Leave
        If m_GuideForm Is Nothing Then
            Exit Sub
        End If
        '処理を行うデータの判定
        If (IsExcuteTargetEvent(m_TargetMRowSheet) = False Or (m_TargetMRowSheet.ActivePosition.Equals(m_TargetMRowSheetPosition) = False)) Then
            Exit Sub
        End If
        m_CloseRaised = True
        Dim ActiveGuideData As GuideRowData = m_GuideForm.GetActiveGuideData
        Dim IsHilight As Boolean = m_GuideForm.dgdGuide.KeepHighlighted
        DeleteGuide()
        RaiseEvent GuideClose(ActiveGuideData, IsHilight)

    End Sub

    ''' <summary>
    ''' Each edit of the control's text is pushed to the open, visible guide through
    ''' ChangeTargetText.
    ''' </summary>
    Private Sub m_TargetControl_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_TargetControl.TextChanged
        If Not m_GuideForm Is Nothing AndAlso m_GuideForm.Visible Then
        Else
            Exit Sub
        End If

        If Not IsExcuteTargetEvent(m_TargetControl) Then
            Exit Sub
        End If

        m_GuideForm.ChangeTargetText(m_TargetControl.Text)
    End Sub
    Private Sub m_TargetControl_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TargetControl.KeyDown

        If Not m_GuideForm Is Nothing AndAlso m_GuideForm.Visible Then
        Else
            Exit Sub
        End If
        If Not IsExcuteTargetEvent(m_TargetControl) Then
            Exit Sub
        End If
        ' Only Up and Down go to the guide. e.Handled is not set here, so the control also
        ' receives the key.
        If Not (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) Then
            Exit Sub
        End If

        m_GuideForm.MoveSelectRow(e.KeyCode)
    End Sub

    ''' <summary>
    ''' For sheets, text edits arrive as CellNotify. Only ValueChanged on the target cell is
    ''' forwarded, and its text is read from ActiveCell.
    ''' </summary>
    Private Sub m_TargetWorkSheet_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.CellNotifyEventArgs) Handles m_TargetWorkSheet.CellNotify
        If Not m_GuideForm Is Nothing AndAlso m_GuideForm.Visible Then
        Else
            Exit Sub
        End If
        If Not IsExcuteTargetEvent(m_TargetWorkSheet) Then
            Exit Sub
        End If
        If Not (e.Name = GrapeCity.Win.ElTabelle.CellNotifyEvents.ValueChanged) Then
            Exit Sub
        End If
        If Not e.Position.Equals(m_TargetWorkSheetPosition) Then
            Exit Sub
        End If
        m_GuideForm.ChangeTargetText(m_TargetWorkSheet.ActiveCell.Text)

    End Sub
    Private Sub m_TargetMRowSheet_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) Handles m_TargetMRowSheet.CellNotify
        If Not m_GuideForm Is Nothing AndAlso m_GuideForm.Visible Then
        Else
            Exit Sub
        End If
        If Not IsExcuteTargetEvent(m_TargetMRowSheet) Then
            Exit Sub
        End If
        If Not (e.Name = GrapeCity.Win.ElTabelle.CellNotifyEvents.ValueChanged) Then
            Exit Sub
        End If
        If Not e.Position.Equals(m_TargetMRowSheetPosition) Then
            Exit Sub
        End If
        m_GuideForm.ChangeTargetText(m_TargetMRowSheet.ActiveCell.Text)

    End Sub
#End Region

#Region "Form表示"
    ''' <summary>
    ''' Reads the initial text from the highest-priority target, using the configured cell position
    ''' rather than the active cell. If no target is set, the text stays Nothing and the private
    ''' overload exits without opening.
    ''' </summary>
    Public Sub DisplayGuide(Optional ByVal ViewData As Framework.Data.GuideResultData = Nothing)
        Dim TargetText As String
        If IsExcuteTargetEvent(TargetControl) = True Then
            TargetText = TargetControl.Text
        ElseIf IsExcuteTargetEvent(TargetWorkSheet) = True Then
            TargetText = TargetWorkSheet(TargetWorkSheetPosition.Column, TargetWorkSheetPosition.Row).Text()

        ElseIf IsExcuteTargetEvent(TargetMRowSheet) Then
            TargetText = TargetMRowSheet(TargetMRowSheetPosition.MRow, TargetMRowSheetPosition.Column, TargetMRowSheetPosition.Row).Text()
        End If
        DisplayGuide(TargetText, ViewData)
    End Sub
    ''' <summary>
    ''' The steps are: require ParentForm, stop if a guide is already open, read the narrowing text,
    ''' compute the target's screen rectangle, build the form, then return focus to the parent form.
    ''' </summary>
    Private Sub DisplayGuide(ByVal InitTargetText As String, Optional ByVal ViewData As Framework.Data.GuideResultData = Nothing)
        Dim NarrowText As String = ""
        If ParentForm Is Nothing Then
            Throw New System.Exception("ParentFormプロパティが設定されていません")
        End If
        If Not m_GuideForm Is Nothing Then
            Exit Sub
        End If
        ' Narrowing sources are tried in the order Control, MultiRowSheet, Sheet, which differs
        ' from the target order. With IsNarrow off, or no source set, the narrowing text stays "".
        If m_IsNarrow Then
            If Not m_NarrowControl Is Nothing Then
                NarrowText = m_NarrowControl.Text
            ElseIf Not m_NarrowMRowSheet Is Nothing Then
                ' The MultiRowSheet cell is indexed directly by its MPosition, while the Sheet
                ' below is indexed by column then row.
                NarrowText = m_NarrowMRowSheet(m_NarrowMRowSheetPosition).Text
            ElseIf Not m_NarrowWorkSheet Is Nothing Then
                NarrowText = m_NarrowWorkSheet(m_NarrowWorkSheetPosition.Column, m_NarrowWorkSheetPosition.Row).Text
            End If
        End If
        If m_TargetControl IsNot Nothing Then

            ' Location is relative to the control's parent, so the parent's RectangleToScreen
            ' converts it to screen coordinates. This needs the control to have a parent.
            m_TargetRect = m_TargetControl.Parent.RectangleToScreen( _
                                                                     New Rectangle(m_TargetControl.Location, m_TargetControl.Size))
        ElseIf m_TargetWorkSheet IsNot Nothing Then
            ' The cell rectangle comes in the sheet's client coordinates and is converted to
            ' screen coordinates. It uses the active cell, which the enter handlers have already
            ' matched to the target position.
            m_TargetRect = m_TargetWorkSheet.PositionToRectangle(m_TargetWorkSheet.ActivePosition)
            m_TargetRect = m_TargetWorkSheet.RectangleToScreen(m_TargetRect)
        ElseIf m_TargetMRowSheet IsNot Nothing Then
            m_TargetRect = m_TargetMRowSheet.PositionToRectangle(m_TargetMRowSheet.ActivePosition)
            m_TargetRect = m_TargetMRowSheet.RectangleToScreen(m_TargetRect)

        Else
            ' With no target set, no form is built and m_CloseRaised is left unchanged.
            Exit Sub
        End If
        m_CloseRaised = False
        If ViewData Is Nothing Then
            ' Without ViewData the form is built from this component alone. With it, the other
            ' constructor receives the preloaded data. Both pass True, while GetNarrowCondition
            ' builds its form with False.
            m_GuideForm = New JalnorexGuideForm(Me, InitTargetText, NarrowText, True)
        Else
            m_GuideForm = New JalnorexGuideForm(ViewData, Me, InitTargetText, NarrowText, True)
        End If
        ParentForm.Focus()
    End Sub
#End Region

#Region "コントロールフォーカスイベント処理"

    ''' <summary>
    ''' Disposes the open guide and returns its active row. With no guide open, it returns the
    ''' default GuideRowData, whose four strings are Nothing. It does not raise GuideClose; callers
    ''' inside this class raise it after calling.
    ''' </summary>
    Public Function DeleteGuide() As GuideRowData
        Dim ActiveGuideData As GuideRowData
        If Not m_GuideForm Is Nothing Then
            ActiveGuideData = m_GuideForm.GetActiveGuideData
            m_GuideForm.Dispose()
            m_GuideForm = Nothing

            ' Repaints the parent form where the guide was and activates it so input goes back to
            ' it.
            ParentForm.Invalidate()
            ParentForm.Activate()
        End If
        Return ActiveGuideData
    End Function


#End Region

#Region "ダイアログメソッド"
    '追加 Mod End
    Public Function GetNarrowCondition(ByVal TargetText As String) As GuideRowData()
        ' A short-lived form used only for its GetNarrowCondition lookup. It is not stored in
        ' m_GuideForm, so its events are not handled and any open guide is left alone.
        Dim NarrowForm As New JalnorexGuideForm(Me, "", "", False)
        Dim NarrowText As GuideRowData() = NarrowForm.GetNarrowCondition(TargetText)
        NarrowForm.Dispose()
        Return NarrowText
    End Function

    'ガイドの内容を取得するテスト用
    Public Function GetGuideViewData() As Framework.Data.GuideResultData
        Dim ReturnData As New Framework.Data.GuideResultData
        ' Needs ParentForm to be set; otherwise reading UserContext throws a
        ' NullReferenceException.
        Dim UserContext As Framework.Data.UserContextData = ParentForm.UserContext

        Dim GuideBL As New ServiceGateway.FwkGuideLogicGW

        ' Fetches the guide data through the service gateway for GuideViewName, passing IsNarrow.
        ReturnData = GuideBL.GetGuideData(UserContext, GuideViewName, IsNarrow)
        Return ReturnData
    End Function

#End Region

#Region "EventHandle Form"

    ''' <summary>
    ''' The selected row comes from the event rather than from the form; only KeepHighlighted is
    ''' read before the form is disposed.
    ''' </summary>
    Private Sub m_GuideForm_OkClose(ByVal GuideData As GuideRowData) Handles m_GuideForm.OkClose
        m_CloseRaised = True
        Dim IsHilight As Boolean = m_GuideForm.dgdGuide.KeepHighlighted
        DeleteGuide()
        RaiseEvent GuideClose(GuideData, IsHilight)

    End Sub
    ''' <summary>
    ''' Cancel reports Nothing, which for this Structure parameter arrives as a default GuideRowData
    ''' with all fields Nothing, and False.
    ''' </summary>
    Private Sub m_GuideForm_CancelClose() Handles m_GuideForm.CancelClose
        m_CloseRaised = True
        DeleteGuide()
        RaiseEvent GuideClose(Nothing, False)
    End Sub
#End Region

#Region "GuideEventHandle Form"
    ''' <summary>
    ''' Passes the form's registration request to the host as AddGuide. The host can add the new row
    ''' back through AddGuideRow.
    ''' </summary>
    Private Sub m_GuideForm_GuideAdd(ByVal AddText As String, ByVal GuideData As GuideRowData) Handles m_GuideForm.GuideAdd
        RaiseEvent AddGuide(AddText, GuideData)
    End Sub
#End Region

    ''' <summary>
    ''' Needs an open guide; with m_GuideForm at Nothing this throws a NullReferenceException.
    ''' </summary>
    Public Sub AddGuideRow(ByVal GuideData As GuideRowData)
        m_GuideForm.AddGuideRow(GuideData)
    End Sub


    ''' <summary>
    ''' Unlike the MultiRowSheet handler, this checks neither Visible nor the target priority. It
    ''' sets e.Handled so the sheet does not also act on the Up/Down key.
    ''' </summary>
    Private Sub m_TargetWorkSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TargetWorkSheet.KeyDown
        If Not m_GuideForm Is Nothing And m_TargetWorkSheet.ActivePosition.Equals(m_TargetWorkSheetPosition) Then
            If (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) Then
                m_GuideForm.MoveSelectRow(e.KeyCode)
                e.Handled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Forwards Up/Down without setting e.Handled, so the MultiRowSheet still receives the key as
    ''' well.
    ''' </summary>
    Private Sub m_TargetMRowSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TargetMRowSheet.KeyDown
        If Not m_GuideForm Is Nothing AndAlso m_GuideForm.Visible Then
        Else
            Exit Sub
        End If
        If Not IsExcuteTargetEvent(m_TargetMRowSheet) Then
            Exit Sub
        End If
        If m_TargetMRowSheet.ActivePosition.Equals(m_TargetMRowSheetPosition) Then
            If (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) Then
                m_GuideForm.MoveSelectRow(e.KeyCode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no guide is open; otherwise paging is left to the form.
    ''' </summary>
    Public Sub PageScroll(ByVal IsFoward As Boolean)
        If Not m_GuideForm Is Nothing Then
            m_GuideForm.PageScroll(IsFoward)
        End If
    End Sub

    '2016/06/20
    Private Sub m_GuideForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_GuideForm.Closed
        ' Handles a form closed by some other route. The reference is cleared first so later
        ' handlers see no guide. GuideClose(Nothing, False) is raised only if the component has
        ' not already reported this close.
        m_GuideForm = Nothing
        If Not m_CloseRaised Then
            RaiseEvent GuideClose(Nothing, False)
        End If
    End Sub


#Region "イベント定義"
    Public Event AddGuide(ByVal AddText As String, ByVal SelectData As GuideRowData)
    ''' <summary>
    ''' A value type holding the name and code of the chosen row and of its narrowing entry. Passing
    ''' Nothing yields all four fields Nothing.
    ''' </summary>
    Public Structure GuideRowData
        Dim Name As String
        Dim Code As String
        Dim NarrowName As String
        Dim NarrowCode As String
    End Structure
    ''' <summary>
    ''' The second argument carries the grid's KeepHighlighted value on OK and leave closes, and
    ''' False on cancel or on a close from another route.
    ''' </summary>
    Public Event GuideClose(ByVal SelectData As GuideRowData, ByVal IsOKClose As Boolean)

#End Region
End Class
