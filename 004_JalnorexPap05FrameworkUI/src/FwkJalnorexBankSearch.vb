' Extends the inherited search guide so that, when the guide closes, the chosen row is written
' back to the calling input and focus moves on. The input is either a plain control
' (TargetControl) or one cell of an ElTabelle sheet (TargetWorkSheet at TargetWorkSheetPosition).
' ShowGuide hooks key events on that target and strips its Enter/Tab shortcuts. Enter/Tab,
' Shift+Enter/Tab and the inherited GuideClose event all end in CloseMyGuide. CloseMyGuide turns
' the selected DataSet and the key and cell flags into a ClosedFwkBankSearchEventArgs, raises
' ClosedBankSearch and, if IsDefaultCloseAction is on, fills the target and next field and moves
' focus. The key and cell flags are cleared only by ShowGuide, so ShowGuide must start each use.
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports Jalnorex.Pap05.Framework.Library.NullReplace

''' <summary>
''' Holds per-use state in private flags that the key handlers and Notify set and the
''' GetGuideCloseInfo methods read. A control target takes precedence over a sheet target whenever
''' both are set.
''' </summary>
<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("10.0.1")> Public Class FwkJalnorexBankSearch
    Inherits JalnorexBankSearch

#Region "メンバー"
    ''' <summary>
    ''' Set by Notify on Enter/Tab or by the sheet KeyDown handler, and cleared only in ShowGuide;
    ''' the close-info methods test it before any code or focus checks, so it decides the focus
    ''' method first.
    ''' </summary>
    Private m_IsKeyNextControl As Boolean = False                     ' 次コントロールに移る為のキーが押された
    Private m_IsKeyPrevControl As Boolean = False                     ' 前コントロールに移る為のキーが押された
    ''' <summary>
    ''' Set only by Notify(MoveStatusMouseClick) and read only by the worksheet close-info method,
    ''' where it forces FocusMethod.MouseClick.
    ''' </summary>
    Private m_IsMouseClick As Boolean = False                         ' マウスクリック
    ''' <summary>
    ''' This flag and the next are set by Notify(PrevCell/NextCell) and are consulted only for a
    ''' worksheet target, alongside the key flags.
    ''' </summary>
    Private m_IsPrevCell As Boolean = False                           ' 前セルに移動
    Private m_IsNextCell As Boolean = False                           ' 後セルに移動
    Private m_IsShow As Boolean = False                               ' ガイドを表示
    ''' <summary>
    ''' Read by both default close actions: for a control, true writes row column 2 or restores
    ''' PreEditValue; for a sheet, true writes e.Code. False blanks the target either way.
    ''' </summary>
    Private m_IsCodeInput As Boolean = False                          ' コードを入力した場合で選択された場合にコードをコントロールに設定するか true：設定する False：設定しない
    Private m_IsDefaultCloseAction As Boolean = True                  ' デフォルトクロースアクションを実行する TRUE:実行する、FALSE:実行しない
    ''' <summary>
    ''' ShowGuide forces this to true and DefaultCloseAction sets it to false for a sheet target, so
    ''' the sheet's LeaveCell and Leave handlers only blank the cell and delete the guide while the
    ''' guide is still open.
    ''' </summary>
    Private m_IsWorkSheetFocusOut As Boolean = True                   ' ワークシートのアクティブポジションがはずれるときにガイドを閉じる場合True
    ''' <summary>
    ''' Captured in ShowGuide from the target's text and written back to a control target when
    ''' IsCodeInput is set but no row was chosen.
    ''' </summary>
    Private m_PreEditValue As String                                  ' ガイドがアクティブになる前の値
    ''' <summary>
    ''' Supplies ActiveControl for the "is focus still on the target" tests and is the container
    ''' whose GetNextControl walks the tab order.
    ''' </summary>
    Private m_CalledParentContainer As ContainerControl               ' コントロールがあるコンテナー
#End Region

#Region "列挙体"
    ''' <summary>
    ''' ガイドがアクティブになった方法
    ''' </summary>
    ''' <remarks></remarks>
    Enum FocusMethod
        ''' <summary>
        ''' マウスクリック
        ''' </summary>
        ''' <remarks></remarks>
        MouseClick = 0
        ''' <summary>
        ''' 前のコントロールに移動
        ''' </summary>
        ''' <remarks></remarks>
        PrevControl = 1
        ''' <summary>
        ''' 名称コントロールに移動
        ''' </summary>
        ''' <remarks></remarks>
        NameControl = 2
        ''' <summary>
        ''' コードコントロールに移動
        ''' </summary>
        ''' <remarks>
        ''' 次のコントロールに移動
        ''' </remarks>
        NextControl = 3
    End Enum

    ''' <summary>
    ''' ターゲットの種類
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum TargetShurui
        ''' <summary>
        ''' コントロールがターゲット
        ''' </summary>
        ''' <remarks></remarks>
        TargetControl = 0
        ''' <summary>
        ''' ワークシートがターゲット
        ''' </summary>
        ''' <remarks></remarks>
        TargetWorkSheet = 1
        ''' <summary>
        ''' その他がターゲット
        ''' </summary>
        ''' <remarks></remarks>
        [Else] = 2
    End Enum

    ''' <summary>
    ''' 通知の種類
    ''' </summary>
    ''' <remarks></remarks>
    Enum NotifyShurui
        ''' <summary>
        ''' EnterTabキーが押された
        ''' </summary>
        ''' <remarks></remarks>
        EnterOrTabKeyDown = 0
        ''' <summary>
        ''' ShiftEnterTabキーが押された
        ''' </summary>
        ''' <remarks></remarks>
        ShiftEnterOrTabKeyDown = 1
        ''' <summary>
        ''' MoveStatus通知でMouseClickが通知された
        ''' </summary>
        ''' <remarks>
        ''' 使わない
        ''' </remarks>
        MoveStatusMouseClick = 2
        ''' <summary>
        ''' 前のセルへの移動があった
        ''' </summary>
        ''' <remarks></remarks>
        PrevCell = 3
        ''' <summary>
        ''' 後のセルへの移動があった
        ''' </summary>
        ''' <remarks></remarks>
        NextCell = 4
    End Enum

#End Region

#Region "構造体"
    ''' <summary>
    ''' Carries the close result to ClosedBankSearch handlers and to the default close action. As a
    ''' value type it is copied on each pass, so changes a handler makes to its e never reach
    ''' DefaultCloseAction.
    ''' </summary>
    Structure ClosedFwkBankSearchEventArgs
        ''' <summary>
        ''' フォーカスの移動方法
        ''' </summary>
        ''' <remarks></remarks>
        Public FocusInfo As FocusMethod
        ''' <summary>
        ''' 表示されていた一覧行が選択されたか
        ''' </summary>
        ''' <remarks>
        ''' TRUE:選択された、FALSE:選択されなかった
        ''' </remarks>
        Public NameSelected As Boolean
        ''' <summary>
        ''' 取得対象コントロールに設定するコード
        ''' </summary>
        ''' <remarks></remarks>
        Public Code As String
        ''' <summary>
        ''' 取得対象コントロールに設定する名称
        ''' </summary>
        ''' <remarks></remarks>
        Public Name As String
        ''' <summary>
        ''' 選択した行
        ''' </summary>
        ''' <remarks></remarks>
        Public SelectDataRow As DataRow
    End Structure
#End Region

#Region "イベント"

    ''' <summary>
    ''' ガイドクローズイベント
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">GuideCloseEventArgs</param>
    ''' <remarks></remarks>
    Public Event ClosedBankSearch(ByVal sender As Object, ByVal e As FwkJalnorexBankSearch.ClosedFwkBankSearchEventArgs)

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The same container is passed to the base class and kept here for focus lookups and tab-order
    ''' walks.
    ''' </summary>
    Public Sub New(ByVal container As ContainerControl)
        MyBase.New(container)
        m_CalledParentContainer = container
    End Sub
#End Region

#Region "プロパティ"

    ''' <summary>
    ''' デフォルトクロースアクションを実行するか、実行しないか
    ''' </summary>
    ''' <value></value>
    ''' <returns>TRUE:実行する、FALSE:実行しない</returns>
    ''' <remarks>デフォルト値：TRUE</remarks>
    Public Property IsDefaultCloseAction() As Boolean
        Get
            Return m_IsDefaultCloseAction
        End Get
        Set(ByVal value As Boolean)
            m_IsDefaultCloseAction = value
        End Set
    End Property

    ''' <summary>
    ''' コードを入力した場合で選択された場合にコントロールにコードを設定する必要があるか決定する
    ''' </summary>
    ''' <value></value>
    ''' <remarks>TRUE：必要、FALSE：不要、デフォルト値：FALSE</remarks>
    Public Property IsCodeInput() As Boolean
        Get
            Return m_IsCodeInput
        End Get
        Set(ByVal value As Boolean)
            m_IsCodeInput = value
        End Set
    End Property

    ''' <summary>
    ''' ガイド表示されているかを取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsGuideShow() As Boolean
        Get
            ' True from ShowGuide until CloseMyGuide finishes; the worksheet close-info method
            ' returns MouseClick at once when it is false.
            Return m_IsShow
        End Get
    End Property

    ''' <summary>
    ''' ガイドがアクティブになる前の値を取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PreEditValue() As String
        Get
            Return m_PreEditValue
        End Get
    End Property

    ''' <summary>
    ''' ターゲットの種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property TargetMode() As TargetShurui
        Get
            ' Checked in this order, so a non-Nothing TargetControl wins even when TargetWorkSheet
            ' is also set; with neither set the result is Else, and the init and default-action
            ' code then does nothing.
            If TargetControl IsNot Nothing Then
                Return TargetShurui.TargetControl
            End If

            If TargetWorkSheet IsNot Nothing Then
                Return TargetShurui.TargetWorkSheet
            End If

            Return TargetShurui.[Else]
        End Get
    End Property

    ''' <summary>
    ''' このガイドの実行元フォーム・コントロール
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>カーソルの移動</remarks>
    Private ReadOnly Property ParentContainer() As ContainerControl
        Get
            Return m_CalledParentContainer
        End Get
    End Property

#Region "通常のコントロールがターゲットの場合に必要な変数"

    ''' <summary>
    ''' WithEvents: assigning a control here attaches the KeyDown handler below, and setting it to
    ''' Nothing detaches it.
    ''' </summary>
    Private WithEvents m_CalledControl As Control
#End Region

#Region "ワークシートがターゲットの場合に必要な変数"
    ''' <summary>
    ''' Assigning a sheet attaches the KeyDown, LeaveCell and Leave handlers below;
    ''' DefaultCloseActionSheet sets it to Nothing to detach them.
    ''' </summary>
    Private WithEvents m_CalledWorkSheet As GrapeCity.Win.ElTabelle.Sheet
#End Region
#End Region

#Region "WithEventsで処理されるメソッド"
    ''' <summary>
    ''' The inherited guide closing by its own means takes the same close path as the key-driven
    ''' closes in Notify, with whatever DataSet and OK flag it reports.
    ''' </summary>
    Private Sub FwkJalnorexBankSearch_GuideClose(ByVal selectData As DataSet, ByVal isOKClose As Boolean) Handles Me.GuideClose
        CloseMyGuide(selectData, isOKClose)
    End Sub

#Region "通常のコントロールがターゲットの場合"
    ''' <summary>
    ''' m_CalledKeydown
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">キーイベントクラス</param>
    ''' <remarks></remarks>
    Private Sub m_CalledControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_CalledControl.KeyDown
        ' ENTERキーまたは、TABが押された
        If (e.KeyCode = Keys.Enter Or _
           e.KeyCode = Keys.Tab) AndAlso _
           e.Shift = False Then
            ' Enter/Tab with no Shift closes the guide as OK through Notify; marking the key
            ' handled stops the control from also acting on it.
            Notify(NotifyShurui.EnterOrTabKeyDown)
            e.Handled = True
        ElseIf (e.KeyCode = Keys.Enter Or _
               e.KeyCode = Keys.Tab) AndAlso _
               e.Shift Then
            ' Shift + ENTERキーまたは、Shift + TABが押された
            Notify(NotifyShurui.ShiftEnterOrTabKeyDown)
            e.Handled = True
        End If
    End Sub
#End Region

#Region "ワークシートがターゲットの場合"
    ''' <summary>
    ''' m_CalledWorkSheet_KeyDown
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">キーイベントクラス</param>
    ''' <remarks>ワークシート専用</remarks>
    Private Sub m_CalledWorkSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_CalledWorkSheet.KeyDown
        ' Ignores anything not raised by a sheet and keys an earlier handler already consumed.
        If TypeOf sender Is GrapeCity.Win.ElTabelle.Sheet = False Then
            Exit Sub
        End If

        If e.Handled = True Then
            Exit Sub
        End If

        Dim targetSht As GrapeCity.Win.ElTabelle.Sheet = DirectCast(sender, GrapeCity.Win.ElTabelle.Sheet)

        ' Keys matter only while the active cell is the guide's own cell, for example
        ' TargetWorkSheetPosition (2,5); Enter pressed in cell (3,5) returns here and leaves the
        ' guide open.
        If targetSht.ActivePosition.Row <> Me.TargetWorkSheetPosition.Row Then
            Exit Sub
        End If

        If targetSht.ActivePosition.Column <> Me.TargetWorkSheetPosition.Column Then
            Exit Sub
        End If

        ' ENTERキーまたは、TABが押された
        If (e.KeyCode = Keys.Enter Or _
            e.KeyCode = Keys.Tab) AndAlso _
            e.Shift = False Then
            ' The key flag is set before Notify so the close-info method, run inside Notify, sees
            ' both it and the NextCell flag; LeaveCell also reads it to hold the cell in place.
            m_IsKeyNextControl = True
            Notify(NotifyShurui.NextCell)
            e.Handled = True
        ElseIf (e.KeyCode = Keys.Enter Or _
        e.KeyCode = Keys.Tab) AndAlso _
        e.Shift Then
            ' Shift + ENTERキーまたは、Shift + TABが押された
            m_IsKeyPrevControl = True
            Notify(NotifyShurui.PrevCell)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' ワークシートからセルがリーブする場合
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">LeaveCellEventArgs</param>
    ''' <remarks></remarks>
    Private Sub m_CalledWorkSheet_LeaveCell(ByVal sender As Object, _
                                            ByVal e As GrapeCity.Win.ElTabelle.LeaveCellEventArgs) Handles m_CalledWorkSheet.LeaveCell
        ' Reacts only while the sheet itself is the container's active control; a cell leave
        ' caused by focus already being on another control is skipped.
        If ParentContainer.ActiveControl.Name <> DirectCast(sender, GrapeCity.Win.ElTabelle.Sheet).Name Then
            Exit Sub
        End If

        ' After Enter/Tab or Shift+Enter/Tab, a Next or Prev move is cancelled by setting
        ' NewPosition to the current active cell, so the sheet does not step the cell itself; the
        ' default close action picks the destination instead.
        If m_IsKeyNextControl OrElse m_IsKeyPrevControl Then
            Select Case e.MoveStatus
                Case GrapeCity.Win.ElTabelle.MoveStatus.Next
                    e.NewPosition = New GrapeCity.Win.ElTabelle.Position(DirectCast(sender _
                                                                                    , GrapeCity.Win.ElTabelle.Sheet).ActivePosition.Column _
                                                                        , DirectCast(sender, GrapeCity.Win.ElTabelle.Sheet).ActivePosition.Row)
                    Exit Sub
                Case GrapeCity.Win.ElTabelle.MoveStatus.Prev
                    e.NewPosition = New GrapeCity.Win.ElTabelle.Position(DirectCast(sender _
                                                                                    , GrapeCity.Win.ElTabelle.Sheet).ActivePosition.Column _
                                                                        , DirectCast(sender, GrapeCity.Win.ElTabelle.Sheet).ActivePosition.Row)
                    Exit Sub
            End Select
        End If

        ' Other cell moves while the guide is open blank the guide's cell and drop the guide,
        ' unless DefaultCloseAction has already cleared m_IsWorkSheetFocusOut.
        If m_IsWorkSheetFocusOut Then
            ' Bounds check: with MaxRows = 10 only rows 0 to 9 are written; a position at row 10
            ' or beyond is skipped, but the guide is still deleted.
            If Me.TargetWorkSheetPosition.Row <= Me.m_CalledWorkSheet.MaxRows - 1 Then
                Me.TargetWorkSheet(Me.TargetWorkSheetPosition.Column, Me.TargetWorkSheetPosition.Row).Text = ""
            End If
            DeleteGuide()
        End If
    End Sub

#End Region

#Region "コンストラクタでCalledControlにセットされる"
    ''' <summary>
    ''' ワークシートからフォーカスが抜けた場合
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">LeaveCellEventArgs</param>
    ''' <remarks>ワークシート限定</remarks>
    Private Sub m_CalledWorkSheet_Leave(ByVal sender As Object, _
                                        ByVal e As EventArgs) Handles m_CalledWorkSheet.Leave
        ' Focus leaving the whole sheet gets the same treatment as leaving the cell: blank the
        ' guide's cell if its row exists, then delete the guide.
        If m_IsWorkSheetFocusOut Then
            If Me.TargetWorkSheetPosition.Row <= Me.m_CalledWorkSheet.MaxRows - 1 Then
                Me.TargetWorkSheet(Me.TargetWorkSheetPosition.Column, Me.TargetWorkSheetPosition.Row).Text = ""
            End If
            DeleteGuide()
        End If
    End Sub
#End Region

#End Region

#Region "メソッド"
    ''' <summary>
    ''' ガイドを表示する メソッド名を変えたくないので差し替え
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub ShowGuide()
        ' The base guide is shown first, then the target is hooked. Because the flags below are
        ' reset only here, every close reads the state of the current showing.
        MyBase.ShowGuide()
        InitalizeTarget()
        ' Clears every key and cell flag left from the previous use, so an earlier Enter cannot
        ' steer this close.
        m_IsKeyNextControl = False
        m_IsKeyPrevControl = False
        m_IsMouseClick = False
        m_IsPrevCell = False
        m_IsNextCell = False
        m_IsShow = True
        ' フォーカスアウトについては強制true
        m_IsWorkSheetFocusOut = True

        ' PreEditValueの設定
        Select Case TargetMode
            ' PreEditValue is taken after InitalizeTarget; if there is no target it keeps the
            ' value from the previous showing.
            Case TargetShurui.TargetControl
                m_PreEditValue = Me.TargetControl.Text
            Case TargetShurui.TargetWorkSheet
                m_PreEditValue = Me.TargetWorkSheet(Me.TargetWorkSheetPosition.Column, Me.TargetWorkSheetPosition.Row).Text
        End Select
    End Sub

    ''' <summary>
    ''' 初期設定を行う
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitalizeTarget()
        ' Hooks events on whichever target TargetMode reports; no target means no handlers and no
        ' shortcut changes.
        Select Case TargetMode
            Case TargetShurui.TargetControl
                InitalizeTargetControl()
            Case TargetShurui.TargetWorkSheet
                InitalizeTargetWorkSheet()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' 通常のコントロールの場合の初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitalizeTargetControl()
        ' Assigning the WithEvents field attaches m_CalledControl_KeyDown to the target.
        m_CalledControl = TargetControl
        ''数値入力・英数字入力・文字列入力の場合,ショートカットキーを削除する
        Dim CalledControl As Control = TargetControl
        ' Only the two editor types shown have their shortcuts changed. Removing Enter,
        ' Shift+Enter, Tab and Shift+Tab from their shortcut table leaves those keys to the
        ' KeyDown handler; other controls keep their shortcuts.
        If TypeOf CalledControl Is JalnorexNumericEditor Then
            With DirectCast(CalledControl, JalnorexNumericEditor).Shortcuts
                .Remove(Keys.Enter)
                .Remove(Keys.Shift Or Keys.Enter)
                .Remove(Keys.Tab)
                .Remove(Keys.Shift Or Keys.Tab)
            End With

        ElseIf TypeOf CalledControl Is JalnorexTextEditor Then
            With DirectCast(CalledControl, JalnorexTextEditor).Shortcuts
                .Remove(Keys.Enter)
                .Remove(Keys.Shift Or Keys.Enter)
                .Remove(Keys.Tab)
                .Remove(Keys.Shift Or Keys.Tab)
            End With
        End If
    End Sub

    ''' <summary>
    ''' ワークシートの場合の初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitalizeTargetWorkSheet()
        ' Defensive guard; InitalizeTarget only calls this when TargetMode already reported a
        ' sheet.
        If TargetWorkSheet Is Nothing Then
            Exit Sub
        End If
        ' ショートカットキーを除外
        m_CalledWorkSheet = TargetWorkSheet
        ' The same four keys are dropped from the sheet's shortcut table so
        ' m_CalledWorkSheet_KeyDown can intercept them.
        m_CalledWorkSheet.ShortCuts.Remove(Keys.Enter)
        m_CalledWorkSheet.ShortCuts.Remove(Keys.Shift Or Keys.Enter)
        m_CalledWorkSheet.ShortCuts.Remove(Keys.Tab)
        m_CalledWorkSheet.ShortCuts.Remove(Keys.Shift Or Keys.Tab)
    End Sub

    ''' <summary>
    ''' ガイドクローズ情報を取得する
    ''' </summary>
    ''' <param name="selectData">選択されたデータ行</param>
    ''' <param name="isOKClose">選択されてクローズされたか</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' TRUE：選択されてクローズ、FALSE：選択されず</remarks>
    Private Function GetGuideCloseInfo(ByVal selectData As DataSet, ByVal isOKClose As Boolean) As ClosedFwkBankSearchEventArgs
        ' With no target (TargetMode Else) this default survives: FocusInfo is MouseClick (enum
        ' value 0), NameSelected is false, and Code and Name are Nothing.
        Dim e As ClosedFwkBankSearchEventArgs = New ClosedFwkBankSearchEventArgs

        Select Case TargetMode
            Case TargetShurui.TargetControl
                ' コントロールの場合
                e = GetGuideCloseInfoTargetControl(selectData, isOKClose)
            Case TargetShurui.TargetWorkSheet
                '　ワークシートの場合
                e = GetGuideCloseInfoTargetWorkSheet(selectData, isOKClose)
        End Select

        ' SelectDataRowを生成する
        If selectData IsNot Nothing AndAlso _
           0 < selectData.Tables.Count AndAlso _
           0 < selectData.Tables.Item(0).Rows.Count Then
            ' SelectDataRow is the first row of the first table, and only when both exist;
            ' otherwise it is Nothing. The default close actions need it to fill the next field.
            e.SelectDataRow = selectData.Tables.Item(0).Rows.Item(0)
        Else
            e.SelectDataRow = Nothing
        End If

        Return e
    End Function

    ''' <summary>
    ''' ガイドクローズ情報を取得する
    ''' </summary>
    ''' <param name="selectData">選択されたデータ行</param>
    ''' <param name="isOKClose">選択されてクローズされたか</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGuideCloseInfoTargetControl(ByVal selectData As DataSet, ByVal isOKClose As Boolean) As ClosedFwkBankSearchEventArgs
        ' Chooses the focus method and returns code and name only for a confirmed selection.
        ' Branch order matters: the key flags are tested before any code or focus test, so they
        ' override them.
        Dim e As ClosedFwkBankSearchEventArgs = New ClosedFwkBankSearchEventArgs

        ' ※フォーカスについて
        ' ターゲットの状況と渡すべきフォーカス方法

        '　ターゲットにすでに移動している場合、選択されてクローズ
        '  m_IsKeyNextControlで反応して、OK
        '  m_IsKeyPrevControlで反応して、ガイドを閉じる方法
        '　m_IsMouseClickでは来ないことが前提(そのためチェックしない)
        '  上記以外でOKは、マウスクリック

        '　ターゲットにいる（ガイドにはいる）がまだフォーカスは移っていない場合
        '　m_IsKeyNextControlで反応して、OKクローズ、フォーカス移動には持っていかない
        '　m_IsKeyPrevControlで反応して、キャンセルクローズ、フォーカス移動には持っていかない
        '　上記以外でコードが表示されている場合は、次へ移動(OKクローズ)
        '　上記以外で名称がブランクだった場合、名称に移動（キャンセルクローズ）
        '(m_IsMouseClickは、あり得ないので放置)

        'ターゲットにいない場合（ターゲット移動後）
        '　->　ハズレの場合：マウスクリックとみなす(今の所のコントロールでの取得が不可）
        '　->　上記以外：無視・マウスクリックとみなす

        '　マウスクリックの場合
        '　通常時：NOTHING
        '　前コントロールに行く時：NOTHING
        '　次へ行くとき：NOTHING
        '　戻るとき（実際の処理は前の処理と同じだが)
        '　（無法処理はクローズしない）

        ' 今のガイドがターゲットのガイドかチェック
        Dim targetCtl As Control = ParentContainer.ActiveControl
        ' An empty name stands in for "no active control", so the name comparison further down
        ' never dereferences Nothing.
        Dim targetCtlName As String = ""
        If targetCtl IsNot Nothing Then
            targetCtlName = targetCtl.Name
        End If

        ' 選択されたコードと名称を取得する
        Dim code As String = ""
        Dim nm As String = ""
        ' The code is read from column 4 of the selected row, and the name from the inherited
        ' DataIndexTargetName column.
        Dim col As Integer = 4

        ' A non-Nothing selectData is read at table 0, row 0 directly, with no row-count check at
        ' this point.
        If selectData IsNot Nothing Then
            ' 選択されたコード取得
            code = NStr(selectData.Tables.Item(0).Rows.Item(0).Item(col))
            ' 選択された名称取得
            nm = NStr(selectData.Tables.Item(0).Rows.Item(0).Item(DataIndexTargetName))
        End If

        ' ターゲットにすでに移動している場合、選択されてクローズ
        ' (Enter on a text that selects no row selects nothing.)
        If isOKClose = True AndAlso _
            m_IsKeyNextControl = True AndAlso selectData IsNot Nothing Then
            ' Enter with a selected row ends here as NextControl with code and name. Enter with no
            ' row (selectData Nothing, code "") fails this test and every later test whose
            ' isOKClose part is true, so it ends in the final Else as MouseClick, which moves no
            ' focus.
            e.FocusInfo = FocusMethod.NextControl
            e.NameSelected = True
            e.Code = code
            e.Name = nm
        ElseIf isOKClose = True AndAlso _
            m_IsKeyPrevControl = True Then
            ' An OK close after Shift+Enter/Tab still counts as a move back and drops the
            ' selection.
            e.FocusInfo = FocusMethod.PrevControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        ElseIf isOKClose = False AndAlso _
            m_IsKeyNextControl = True Then
            ' A cancel close after Enter/Tab sends focus to the name control and selects nothing.
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        ElseIf isOKClose = False AndAlso _
            m_IsKeyPrevControl = True Then
            ' Shift+Enter/Tab together with a cancel close, which is what Notify produces for
            ' ShiftEnterOrTabKeyDown, moves back to the previous control.
            e.FocusInfo = FocusMethod.PrevControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
            ' 上記以外でコードが表示されている場合は、次へ移動(OK)
        ElseIf isOKClose = True AndAlso _
               code <> "" AndAlso _
               TargetControl.Focused = True Then
            ' With no key flag, an OK close that has a code while the target still holds focus
            ' behaves like Enter.
            e.FocusInfo = FocusMethod.NextControl
            e.NameSelected = True
            e.Code = code
            e.Name = nm
            ' 上記以外でコードが表示されている場合は、名称に移動（キャンセルクローズ）
        ElseIf isOKClose = False AndAlso _
               code <> "" AndAlso _
               TargetControl.Focused = True Then
            ' With no key flag, a cancel close that has a code while the target has focus goes to
            ' the name control with nothing selected.
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
            '　上記以外で名称がブランクだった場合、名称に移動（キャンセルクローズ）
        ElseIf isOKClose = False AndAlso _
               code = "" AndAlso _
               TargetControl Is Nothing Then
            ' Tested before the two branches below that read TargetControl.Name and Focused, and
            ' only when isOKClose is false and code is "".
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        ElseIf isOKClose = False AndAlso _
               code = "" AndAlso _
               TargetControl.Focused = True Then
            ' The cancel close with an empty code while the target has focus also goes to the name
            ' control.
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        ElseIf isOKClose = False AndAlso _
               targetCtlName = TargetControl.Name Then
            ' The target is the container's active control by name even though Focused was false,
            ' for example when focus is inside a child of it; this is still treated as a cancel to
            ' the name control.
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        Else
            '　上記以外、ターゲットコントロールにいない場合は、マウスクリックとみなす
            e.FocusInfo = FocusMethod.MouseClick
            ' Every other case, including an OK close with an empty code, drops the selection and
            ' stops focus movement.
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        End If

        ' The caller overwrites SelectDataRow on the returned copy afterwards.
        Return e
    End Function

    ''' <summary>
    ''' ガイドクローズ情報を取得する
    ''' </summary>
    ''' <param name="selectData">選択されたデータ行</param>
    ''' <param name="isOKClose">選択されてクローズされたか</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGuideCloseInfoTargetWorkSheet(ByVal selectData As DataSet, ByVal isOKClose As Boolean) As ClosedFwkBankSearchEventArgs
        ' Worksheet version of the decision table. It also honours the cell flags from Notify, and
        ' a mouse click or a sheet that has lost focus is tested first so that nothing moves.
        Dim e As ClosedFwkBankSearchEventArgs = New ClosedFwkBankSearchEventArgs

        ' A close arriving after CloseMyGuide has already run, or before ShowGuide, reports
        ' MouseClick and leaves Code and Name at Nothing.
        If Not m_IsShow Then
            e.FocusInfo = FocusMethod.MouseClick
            e.NameSelected = False
            Return e
        End If

        ' ※フォーカスについて
        ' ターゲットの状況と渡すべきフォーカス方法

        ' ターゲットにすでに移動している場合、選択されてクローズ
        '  m_IsKeyNextControlで反応して、OK
        '  m_IsKeyPrevControlで反応して、ガイドを閉じる方法(キャンセル)
        '　次の行で、NEXTCELLの場合、OK
        '　前の行で、PREVCELLの場合、キャンセル
        ' 次の処理に何があっても（上記の場合を抜いて）、NEXT CELLなら次へ
        ' 次の処理に何があっても（上記の場合を抜いて）、PREVCELLなら戻る
        '　上記以外でOKは、マウスクリック

        '　ターゲットにいるがまだフォーカスは移っていない場合
        '　m_IsKeyNextControlで反応して、OKクローズ、フォーカス移動に持っていかない
        '　m_IsKeyPrevControlで反応して、キャンセルクローズ、フォーカス移動に持っていかない
        '　上記以外でコードが表示されている場合は、次へ移動(OK)
        '　上記以外で名称がブランクだった場合、名称に移動（キャンセル）

        'ターゲットにいない場合（移動してしまった後）
        '　->　ハズレの場合：マウスクリックとみなす（今の所の手段ではわからない）
        '　->　上記以外：無視、マウスクリックとみなす

        '　マウスクリックの場合
        '　->　通常時：NOTHING
        '　->　前コントロールに行く時：NOTHING
        '　->　次へ行くとき：NOTHING
        '　->　戻るとき（実際の処理は前の処理と同じだが)

        ' 今のガイドがターゲットのガイドかチェック
        Dim targetCtlName As String = ""

        ' Compared with the sheet's name below, so focus on any other control makes the close a
        ' mouse click.
        If Me.ParentContainer.ActiveControl IsNot Nothing Then
            targetCtlName = Me.ParentContainer.ActiveControl.Name
        End If

        '　マウスクリックの場合
        ' ->　通常時：NOTHING
        ' ->　前コントロールに行く時：NOTHING
        ' ->　次へ行くとき：NOTHING
        ' ->　戻るとき（実際の処理は前の処理と同じだが)

        ' 選択されたコードと名称を取得する
        Dim code As String = ""
        Dim nm As String = ""
        ' Same layout as the control version: code from column 4, name from DataIndexTargetName.
        Dim col As Integer = 4

        If selectData IsNot Nothing Then
            ' 選択されたコード取得
            code = NStr(selectData.Tables.Item(0).Rows.Item(0).Item(col))
            ' 選択された名称取得
            nm = NStr(selectData.Tables.Item(0).Rows.Item(0).Item(DataIndexTargetName))
        End If

        ' Tested first, so a mouse click or focus outside the sheet makes the close a mouse click,
        ' which leaves focus where the user put it.
        If m_IsMouseClick OrElse _
                targetCtlName <> Me.TargetWorkSheet.Name Then
            e.FocusInfo = FocusMethod.MouseClick
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
            ' 次の行で、NEXTCELLの場合、OK
        ElseIf (isOKClose = True AndAlso _
               m_IsKeyNextControl = True) OrElse _
               m_IsNextCell Then
            ' Enter/Tab in the sheet sets both m_IsKeyNextControl and m_IsNextCell and closes as
            ' OK, so it lands here even when the code is empty.
            e.FocusInfo = FocusMethod.NextControl
            e.NameSelected = True
            e.Code = code
            e.Name = nm
            '　前の行で、PREVCELLの場合、キャンセル
        ElseIf (isOKClose = True AndAlso _
                m_IsKeyPrevControl = True) OrElse _
               m_IsPrevCell Then
            ' Shift+Enter/Tab sets m_IsPrevCell and closes as cancel, so it lands here, moves back
            ' and selects nothing.
            e.FocusInfo = FocusMethod.PrevControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        ElseIf isOKClose = False AndAlso _
               m_IsKeyNextControl = True Then
            ' Reached only when the key flag is set without the matching cell flag and the close
            ' is a cancel.
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        ElseIf isOKClose = False AndAlso _
               m_IsKeyPrevControl = True Then
            e.FocusInfo = FocusMethod.PrevControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
            ' 上記以外でコードが表示されている場合は、次へ移動(OK)
        ElseIf isOKClose = True AndAlso _
               code <> "" Then
            ' With no flags, an OK close that carries a code is treated like Enter.
            e.FocusInfo = FocusMethod.NextControl
            e.NameSelected = True
            e.Code = code
            e.Name = nm
            ' 上記以外でコードが表示されている場合は、名称に移動
        ElseIf isOKClose = False AndAlso _
               code <> "" Then
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
            '　上記以外で名称がブランクだった場合、名称に移動
        ElseIf isOKClose = False AndAlso _
               code = "" AndAlso _
               DirectCast(Me.TargetWorkSheet, Control).Focused = True AndAlso _
               Not m_IsMouseClick Then
            ' The Not m_IsMouseClick test always holds here, because the first branch already took
            ' every mouse-click case.
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        ElseIf isOKClose = False AndAlso _
               DirectCast(Me.TargetWorkSheet, Control).Focused = False Then
            ' A cancel close while the sheet is not focused goes to the name position. The first
            ' branch has already caught most such cases through the active-control name test.
            e.FocusInfo = FocusMethod.NameControl
            e.NameSelected = False
            e.Code = ""
            e.Name = ""
        End If

        ' When no branch matches, for example an OK close with an empty code and no flags, e keeps
        ' its defaults: FocusInfo MouseClick (0), NameSelected false, Code and Name Nothing.
        Return e
    End Function

    ''' <summary>
    ''' ガイドの操作があった場合Notifyで通知して、処理を返す
    ''' </summary>
    ''' <param name="info">通知内容</param>
    ''' <remarks>
    ''' 引数がイベントを元に作成されるため、pbulicにしてEventが起因する場合はNotifyを発生するようにする
    ''' </remarks>
    Public Sub Notify(ByVal info As NotifyShurui)
        ' Public so callers can forward notifications themselves. Each case sets its flag before
        ' closing, so the close-info methods read the new state.
        Select Case info
            Case NotifyShurui.EnterOrTabKeyDown
                ' ENTERキーまたは、TABが押された
                m_IsKeyNextControl = True
                ' DeleteGuide is evaluated first and its result is the DataSet passed in as the
                ' selection, so the guide is removed before the close info is built.
                CloseMyGuide(DeleteGuide(), True)
            Case NotifyShurui.ShiftEnterOrTabKeyDown
                ' Shift + ENTERキーまたは、Shift + TABが押された
                m_IsKeyPrevControl = True
                CloseMyGuide(DeleteGuide(), False)
            ' Sets the flag and does not close; the next close of a sheet target is then reported
            ' as a mouse click.
            Case NotifyShurui.MoveStatusMouseClick
                ' マウスクリックされた
                m_IsMouseClick = True
            Case NotifyShurui.PrevCell
                '　Move statusのPREVCELLが通知された
                m_IsPrevCell = True
                ' PrevCell closes as cancel and NextCell closes as OK, which selects the
                ' PrevControl or NextControl branch of the worksheet decision table.
                CloseMyGuide(DeleteGuide(), False)
            Case NotifyShurui.NextCell
                '　Move statusのNEXTCELLが通知された
                m_IsNextCell = True
                CloseMyGuide(DeleteGuide(), True)
        End Select
    End Sub

    ''' <summary>
    ''' ガイドを閉じる
    ''' </summary>
    ''' <param name="selectData">選択されたデータ行</param>
    ''' <param name="isOKClose">選択されてクローズされたか</param>
    ''' <remarks>
    ''' TRUE：選択されてクローズ、FALSE：選択されず</remarks>
    Private Sub CloseMyGuide(ByVal selectData As DataSet, ByVal isOKClose As Boolean)
        ' Steps run in order: build the info, notify listeners, run the optional default action,
        ' then mark the guide hidden. The default action runs after listeners, using its own copy
        ' of e.
        Dim e As ClosedFwkBankSearchEventArgs = New ClosedFwkBankSearchEventArgs

        ' 閉じる情報の取得
        e = GetGuideCloseInfo(selectData, isOKClose)

        ' デフォルトの通知
        RaiseEvent ClosedBankSearch(Me, e)

        ' デフォルトアクションを実行する
        If Me.IsDefaultCloseAction Then
            ' Listeners that handle focus themselves can turn IsDefaultCloseAction off; then the
            ' target stays attached and only m_IsShow changes.
            DefaultCloseAction(e)
        End If

        ' Cleared last, so the worksheet close-info method, which returns early when the guide is
        ' not shown, still saw it as shown during this close.
        m_IsShow = False
    End Sub

    ''' <summary>
    ''' ガイドを閉じた時にデフォルトの処理を行う
    ''' </summary>
    ''' <param name="e">クローズ情報</param>
    ''' <remarks></remarks>
    Private Sub DefaultCloseAction(ByVal e As ClosedFwkBankSearchEventArgs)
        ' Dispatches on the current target; this runs before the target is cleared, so TargetMode
        ' still reflects the guide's caller.
        Select Case TargetMode
            Case TargetShurui.TargetControl
                ' コントロールの場合
                If TargetControl Is Nothing Then
                    ' Guard kept for a target that has already gone; the guide is deleted and
                    ' nothing else happens.
                    DeleteGuide()
                    Exit Sub
                End If
                DefaultCloseActionControl(e)
            ' For a sheet, m_IsWorkSheetFocusOut goes false before any cell is written or moved,
            ' so the LeaveCell and Leave handlers triggered by the default action do not blank the
            ' cell or delete the guide again.
            Case TargetShurui.TargetWorkSheet
                '　ワークシートの場合
                m_IsWorkSheetFocusOut = False
                DefaultCloseActionSheet(e)
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' 通常のコントロールのターゲットの場合デフォルトの処理を行う
    ''' </summary>
    ''' <param name="e">クローズ情報</param>
    ''' <remarks></remarks>
    Private Sub DefaultCloseActionControl(ByVal e As ClosedFwkBankSearchEventArgs)
        ' 次にフォーカスの行く位置 の設定
        Dim nextControlName As String = ""
        ' The first control in tab order after the target that is one of the listed editor types
        ' and does not have the back color FromArgb(255, 255, 192); this is the field that
        ' receives the selected data.
        Dim nextTargetControl As Control = GetNextControl(TargetControl, True)
        Dim selectDataRow As DataRow
        ' 空のコントロールに移動する場合に、ブランクの所があればそこに移動する
        Dim focusControl As Control = Nothing

        ' ターゲットにコードを設定する
        ' ターゲットには空を設定する
        If IsCodeInput AndAlso e.NameSelected AndAlso e.SelectDataRow IsNot Nothing Then
            ' The control receives column 2 of the row, while the event's Code came from column 4.
            TargetControl.Text = NStr(e.SelectDataRow(2))
        ElseIf IsCodeInput Then
            ' Code input without a confirmed row puts back the text the target had when the guide
            ' opened.
            TargetControl.Text = PreEditValue
        ElseIf Not IsCodeInput Then
            ' Without code input the target is always emptied.
            TargetControl.Text = ""
        End If

        ' 次の入力項目に結果を設定する
        If e.NameSelected AndAlso e.SelectDataRow IsNot Nothing AndAlso nextTargetControl IsNot Nothing Then
            ' The loop body runs at most once because of the Exit For, so only the lowest column
            ' index that is not one of the three excluded indexes is copied.
            selectDataRow = e.SelectDataRow
            Dim rowIndex As Integer
            For rowIndex = 0 To selectDataRow.ItemArray.Length - 1
                ' For example, if the three excluded indexes were 0, 1 and 3, column 2 would be
                ' written into the next field and no other column would be.
                If rowIndex <> DataIndexTargetCode AndAlso _
                    rowIndex <> DataIndexNarrowCode AndAlso _
                    rowIndex <> DataIndexNarrowName Then
                    nextTargetControl.Text = NStr(selectDataRow(rowIndex))

                    ' ブランクの所があればそこに移動する
                    If focusControl Is Nothing AndAlso nextTargetControl.Text = "" Then
                        ' If the copied value is empty, that field becomes the focus candidate so
                        ' the user can fill it in.
                        focusControl = nextTargetControl
                    End If

                    ' 移動先コントロールが選択された場合は、次の入力項目に移動する
                    nextTargetControl = GetNextControl(nextTargetControl, True)
                    ' After the copy, nextTargetControl points one writable control past the
                    ' filled field.
                    Exit For
                End If
            Next rowIndex
        End If

        ' 次のフォーカス移動のコントロールを設定する
        If nextTargetControl IsNot Nothing Then
            ' まだフォーカスが移る場所がある
            nextTargetControl = GetNextControl(nextTargetControl, False)
            ' Steps back one writable control and then forward to the next focusable one, which
            ' uses the TabStop rules of GetNextFocus rather than the back-color rules of
            ' GetNextControl.
            nextTargetControl = GetNextFocus(nextTargetControl, True)
        Else
            ' With no writable control after the target, focus goes to the first focusable control
            ' after the target.
            nextTargetControl = GetNextFocus(TargetControl, True)
        End If

        ' ブランクの所があればそこに移動する
        If focusControl IsNot Nothing Then
            ' In the case handled here the blank field is the first writable control after the
            ' target, and focus goes straight to it; otherwise the back color of the focusable
            ' control before it decides.
            If focusControl.Name <> GetNextControl(TargetControl, True).Name Then
                ' If the focusable control before the blank field has the back color FromArgb(255,
                ' 255, 192), focus goes to that control instead of the blank field.
                If GetNextFocus(focusControl, False).BackColor.Equals(System.Drawing.Color.FromArgb(255, 255, 192)) Then
                    nextTargetControl = GetNextFocus(focusControl, False)
                Else
                    nextTargetControl = focusControl
                End If
            Else
                nextTargetControl = focusControl
            End If
        End If

        ' フォーカスの移動が行われる場合
        If e.FocusInfo = FocusMethod.NameControl Then
            ' 名称にフォーカスを移動する場合
            nextTargetControl = GetNextFocus(TargetControl, True)
        ElseIf e.FocusInfo = FocusMethod.PrevControl Then
            '　前のコントロールにフォーカス移動
            nextTargetControl = GetNextFocus(TargetControl, False)
        End If

        ' The references are cleared before focus moves; clearing m_CalledControl detaches the
        ' KeyDown handler, so keys in the old target no longer close a guide.
        TargetControl = Nothing
        m_CalledControl = Nothing

        ' マウスクリックの場合フォーカス移動は行わない
        If e.FocusInfo <> FocusMethod.MouseClick AndAlso _
                    nextTargetControl IsNot Nothing Then
            ' A mouse click leaves focus where the user clicked; a Nothing destination means no
            ' focusable control was found.
            nextTargetControl.Focus()
        End If
    End Sub

    ''' <summary>
    ''' ワークシートの場合デフォルトの処理を行う
    ''' </summary>
    ''' <param name="e">クローズ情報</param>
    ''' <remarks></remarks>
    Private Sub DefaultCloseActionSheet(ByVal e As ClosedFwkBankSearchEventArgs)
        ' 次にフォーカスの行く位置 の設定
        Dim nextControlName As String = ""
        ' Starts from the sheet's active cell, which the KeyDown handler requires to equal
        ' TargetWorkSheetPosition, and finds the next cell that passes the back-color and editor
        ' filter.
        Dim nextTargetSheetPosition As Position = GetNextPosition(TargetWorkSheet, TargetWorkSheet.ActivePosition, True)
        Dim selectDataRow As DataRow
        ' 空のコントロールに移動する場合に、ブランクの所があればそこに移動する
        Dim focusSheetPosition As Position = TargetWorkSheet.ActivePosition

        ' セルを強制的に非編集状態にする
        TargetWorkSheet.KeyAction(GrapeCity.Win.ElTabelle.KeyAction.EndEdit)

        ' ターゲットにコードを設定する
        ' ターゲットには空を設定する
        If Me.IsCodeInput Then
            ' The edit was ended above, before any text is written. e.Code is the column-4 value
            ' for a confirmed selection and empty or Nothing otherwise, so the cell is blanked
            ' when nothing was chosen.
            TargetWorkSheet(Me.TargetWorkSheetPosition.Column, Me.TargetWorkSheetPosition.Row).Text = e.Code
        Else
            ' Without code input the guide's cell is always blanked.
            TargetWorkSheet(Me.TargetWorkSheetPosition.Column, Me.TargetWorkSheetPosition.Row).Text = ""
        End If

        ' 次の入力項目に結果を設定する
        If e.NameSelected AndAlso e.SelectDataRow IsNot Nothing AndAlso Not nextTargetSheetPosition.IsEmpty Then
            ' As with a control target, at most one column, the lowest index not excluded, is
            ' copied into the next cell.
            selectDataRow = e.SelectDataRow
            Dim rowIndex As Integer
            For rowIndex = 0 To selectDataRow.ItemArray.Length - 1
                If rowIndex <> DataIndexTargetCode AndAlso _
                    rowIndex <> DataIndexNarrowCode AndAlso _
                    rowIndex <> DataIndexNarrowName Then
                    ' The cell at nextTargetSheetPosition gets the value; an empty value makes
                    ' that cell the focus candidate below.
                    TargetWorkSheet(nextTargetSheetPosition.Column, nextTargetSheetPosition.Row).Text = NStr(selectDataRow(rowIndex))

                    ' ブランクの所があればそこに移動する
                    If focusSheetPosition.Equals(TargetWorkSheet.ActivePosition) AndAlso _
                        TargetWorkSheet(nextTargetSheetPosition.Column, nextTargetSheetPosition.Row).Text = "" Then
                        ' focusSheetPosition still equals the active cell until a blank cell is
                        ' found, so only the first blank cell is remembered.
                        focusSheetPosition = nextTargetSheetPosition
                    End If

                    ' 移動先コントロールが選択された場合は、次の入力項目に移動する
                    nextTargetSheetPosition = GetNextPosition(TargetWorkSheet, nextTargetSheetPosition, True)
                    ' Moves one eligible cell past the filled cell; it may become the Nothing
                    ' position at the sheet's last cell.
                    Exit For
                End If
            Next rowIndex
        End If

        ' 次のフォーカス移動のコントロールを設定する
        If Not nextTargetSheetPosition.IsEmpty Then
            ' Steps back one eligible cell, then forward to the next unlocked cell with a
            ' supported editor, mirroring the control version.
            nextTargetSheetPosition = GetNextPosition(TargetWorkSheet, nextTargetSheetPosition, False)
            nextTargetSheetPosition = GetNextFocusPosition(TargetWorkSheet, nextTargetSheetPosition, True)
        Else
            ' No eligible cell was found after the active cell, so the next focusable cell after
            ' the guide's own cell is used.
            nextTargetSheetPosition = GetNextFocusPosition(TargetWorkSheet, TargetWorkSheetPosition, True)
        End If

        ' ブランクの所があればそこに移動する
        If Not focusSheetPosition.Equals(TargetWorkSheetPosition) Then
            ' A blank cell that is already the next focusable cell after the guide's cell simply
            ' takes focus. Otherwise the back color of the focusable cell before it decides.
            If Not GetNextFocusPosition(TargetWorkSheet, TargetWorkSheetPosition, True).Equals(focusSheetPosition) Then
                Dim focusPositionBack As Position = GetNextFocusPosition(TargetWorkSheet, focusSheetPosition, False)
                ' Reads the back color of the focusable cell just before the blank cell;
                ' FromArgb(255, 255, 192) there sends focus to that cell.
                Dim ColorValue As System.Drawing.Color = TargetWorkSheet(focusPositionBack.Column, focusPositionBack.Row).BackColor
                If ColorValue.Equals(System.Drawing.Color.FromArgb(255, 255, 192)) Then
                    nextTargetSheetPosition = GetNextFocusPosition(TargetWorkSheet, focusSheetPosition, False)
                Else
                    nextTargetSheetPosition = focusSheetPosition
                End If
            Else
                nextTargetSheetPosition = focusSheetPosition
            End If
        End If

        ' フォーカスの移動が行われる場合
        If e.FocusInfo = FocusMethod.NameControl Then
            ' 名称にフォーカスを移動する場合
            nextTargetSheetPosition = GetNextFocusPosition(TargetWorkSheet, TargetWorkSheetPosition, True)
        ElseIf e.FocusInfo = FocusMethod.PrevControl Then
            '　前のコントロールにフォーカス移動
            nextTargetSheetPosition = GetNextFocusPosition(TargetWorkSheet, TargetWorkSheetPosition, False)
        End If

        ' マウスクリックの場合フォーカス移動は行わない
        If e.FocusInfo <> FocusMethod.MouseClick Then
            ' The position is cleared before ActivePosition is set; while ActivePosition is moved
            ' the LeaveCell handler is still attached but m_IsWorkSheetFocusOut is false, so the
            ' cell is not blanked. Clearing m_CalledWorkSheet then detaches the handlers.
            Me.TargetWorkSheetPosition = Nothing
            TargetWorkSheet.ActivePosition = nextTargetSheetPosition
            TargetWorkSheet = Nothing
            m_CalledWorkSheet = Nothing
        Else
            ' For a mouse click the active cell is left alone, and the target is still released
            ' and its handlers detached.
            Me.TargetWorkSheetPosition = Nothing
            TargetWorkSheet = Nothing
            m_CalledWorkSheet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 次のコントロールを取得する
    ''' </summary>
    ''' <param name="currentControl">コントロール</param>
    ''' <param name="forward">進む場合True(Nextの移動)、戻る場合False(PREVの移動)</param>
    ''' <returns>次の進む場所の有効なコントロールを返す(使用可能で使用していないもの)</returns>
    ''' <remarks></remarks>
    Private Function GetNextControl(ByVal currentControl As Control, ByVal forward As Boolean) As Control
        ' GetNextControl(control, forward)は、FORM or CONTAINEにいないとダメであった
        Dim resultControl As Control = ParentContainer.GetNextControl(currentControl, forward)

        ' ParentContainer.GetNextControl returns Nothing at the end of the tab order, which ends
        ' the search.
        If resultControl Is Nothing Then
            Return Nothing
        End If

        ' タブストップが設定されているコントロール
        ' Readonlyになっているコントロール
        ' Writableあっているコントロール
        If resultControl.BackColor.Equals(System.Drawing.Color.FromArgb(255, 255, 192)) OrElse _
       TypeOf resultControl Is JalnorexTextEditor = False AndAlso _
            TypeOf resultControl Is JalnorexNumericEditor = False AndAlso _
            TypeOf resultControl Is JalnorexMultiLineTextBox = False AndAlso _
            TypeOf resultControl Is JalnorexDateTimeEditor = False AndAlso _
            TypeOf resultControl Is JalnorexComboEditor = False AndAlso _
            TypeOf resultControl Is JalnorexDateTimeEditor2 = False AndAlso _
            TypeOf resultControl Is JalnorexCheckEditor = False Then

            ' Skips controls with the back color FromArgb(255, 255, 192) and any control not of
            ' the seven listed editor types, recursing from the skipped control until one
            ' qualifies or the order runs out.
            Return GetNextControl(resultControl, forward)
        End If

        Return resultControl
    End Function

    ''' <summary>
    ''' 次のフォーカス移動ができるコントロールを取得する
    ''' </summary>
    ''' <param name="currentControl">コントロール</param>
    ''' <param name="forward">進む場合TRUE(Nextの移動)、戻る場合FALSE(PREVの移動)</param>
    ''' <returns>次の進む場所の有効なコントロールを返す()</returns>
    ''' <remarks></remarks>
    Private Function GetNextFocus(ByVal currentControl As Control, ByVal forward As Boolean) As Control
        ' GetNextControl(control, forward)は、FORM or CONTAINEにいないとダメであった
        Dim resultControl As Control = ParentContainer.GetNextControl(currentControl, forward)

        ' Same walk as GetNextControl, but the skip rule is a false TabStop instead of the back
        ' color, and buttons and radio buttons also qualify.
        If resultControl Is Nothing Then
            Return Nothing
        End If

        ' タブストップが設定されているコントロール
        ' Readonlyになっているコントロール
        ' Writableあっているコントロール
        If resultControl.TabStop = False OrElse _
       TypeOf resultControl Is JalnorexTextEditor = False AndAlso _
                TypeOf resultControl Is JalnorexNumericEditor = False AndAlso _
                TypeOf resultControl Is JalnorexMultiLineTextBox = False AndAlso _
                TypeOf resultControl Is JalnorexDateTimeEditor = False AndAlso _
                TypeOf resultControl Is JalnorexComboEditor = False AndAlso _
                TypeOf resultControl Is JalnorexRadioButton = False AndAlso _
                TypeOf resultControl Is JalnorexButton = False AndAlso _
                TypeOf resultControl Is JalnorexDateTimeEditor2 = False AndAlso _
                TypeOf resultControl Is JalnorexCheckEditor = False Then
            ' A control is skipped if its TabStop is false or it is none of the nine listed types;
            ' the walk recurses one control at a time.
            Return GetNextFocus(resultControl, forward)
        End If

        Return resultControl
    End Function

    ''' <summary>
    ''' 次の移動位置を取得する
    ''' </summary>
    ''' <param name="sht">ワークシート</param>
    ''' <param name="pos">現在のPosition</param>
    ''' <param name="forward">進む場合True(Nextの移動)、戻る場合False(Prevの移動)</param>
    ''' <returns>次の移動できる位置を返す</returns>
    ''' <remarks></remarks>
    Private Function GetNextPosition(ByVal sht As GrapeCity.Win.ElTabelle.Sheet, _
                                     ByVal pos As GrapeCity.Win.ElTabelle.Position, _
                                     ByVal forward As Boolean) As GrapeCity.Win.ElTabelle.Position

        Dim nullPos As GrapeCity.Win.ElTabelle.Position = Nothing
        Dim resultPos As GrapeCity.Win.ElTabelle.Position = New GrapeCity.Win.ElTabelle.Position


        ' Walks cells row by row. With MaxColumns = 5 and MaxRows = 3, forward from (1,0) gives
        ' (2,0), forward from (4,1) wraps to (0,2), and backward from (0,1) gives (4,0).
        If forward AndAlso pos.Column < sht.MaxColumns - 1 Then
            resultPos = New GrapeCity.Win.ElTabelle.Position(pos.Column + 1, pos.Row)
        ElseIf forward AndAlso sht.MaxColumns - 1 <= pos.Column Then
            If pos.Row < sht.MaxRows - 1 Then
                resultPos = New GrapeCity.Win.ElTabelle.Position(0, pos.Row + 1)
            Else
                ' Forward from the last cell, for example (4,2) in a 5 x 3 sheet, returns the
                ' Nothing position, which the callers test with IsEmpty.
                Return nullPos
            End If
        ElseIf Not forward AndAlso 0 < pos.Column Then
            resultPos = New GrapeCity.Win.ElTabelle.Position(pos.Column - 1, pos.Row)
        ElseIf Not forward AndAlso 0 = pos.Column Then
            If 0 < pos.Row Then
                resultPos = New GrapeCity.Win.ElTabelle.Position(sht.MaxColumns - 1, pos.Row - 1)
            Else
                Return nullPos
            End If
        Else
            Return nullPos
        End If

        ' 移動してもよいセルかチェック
        If Not sht(resultPos.Column, resultPos.Row).BackColor.Equals(System.Drawing.Color.FromArgb(255, 255, 192)) Then
            ' A cell qualifies when its back color is not FromArgb(255, 255, 192) and its editor
            ' is a text, number, date, superior combo or combo box editor; the lock state is not
            ' checked here.
            If TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.TextEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.NumberEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.DateEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.ComboBoxEditor Then

                Return resultPos
            End If
        End If

        ' Recurses from the rejected cell, so every ineligible cell is skipped until one qualifies
        ' or the edge of the sheet returns the Nothing position.
        Return GetNextPosition(sht, resultPos, forward)

    End Function

    ''' <summary>
    ''' 次にフォーカスが移る移動位置を取得する
    ''' </summary>
    ''' <param name="sht">ワークシート</param>
    ''' <param name="pos">現在のPosition</param>
    ''' <param name="forward">進む場合True(Nextの移動)、戻る場合False(Prevの移動)</param>
    ''' <returns>次のフォーカスに移動できる位置を返す(使用可能で使用していないもの)</returns>
    ''' <remarks></remarks>
    Private Function GetNextFocusPosition(ByVal sht As GrapeCity.Win.ElTabelle.Sheet, _
                                     ByVal pos As GrapeCity.Win.ElTabelle.Position, _
                                     ByVal forward As Boolean) As GrapeCity.Win.ElTabelle.Position

        Dim nullPos As GrapeCity.Win.ElTabelle.Position = Nothing
        Dim resultPos As GrapeCity.Win.ElTabelle.Position = New GrapeCity.Win.ElTabelle.Position


        ' Same row-by-row walk and edge handling as GetNextPosition; only the eligibility test
        ' differs.
        If forward AndAlso pos.Column < sht.MaxColumns - 1 Then
            resultPos = New GrapeCity.Win.ElTabelle.Position(pos.Column + 1, pos.Row)
        ElseIf forward AndAlso sht.MaxColumns - 1 <= pos.Column Then
            If pos.Row < sht.MaxRows - 1 Then
                resultPos = New GrapeCity.Win.ElTabelle.Position(0, pos.Row + 1)
            Else
                Return nullPos
            End If
        ElseIf Not forward AndAlso 0 < pos.Column Then
            resultPos = New GrapeCity.Win.ElTabelle.Position(pos.Column - 1, pos.Row)
        ElseIf Not forward AndAlso 0 = pos.Column Then
            If 0 < pos.Row Then
                resultPos = New GrapeCity.Win.ElTabelle.Position(sht.MaxColumns - 1, pos.Row - 1)
            Else
                Return nullPos
            End If
        Else
            Return nullPos
        End If

        ' 移動してもよいセルかチェック
        If sht(resultPos.Column, resultPos.Row).Lock = False Then
            ' Here a cell qualifies when it is not locked and has one of the five editor types;
            ' back color is ignored, so this finds cells the user can actually focus.
            If TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.TextEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.NumberEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.DateEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor OrElse _
                TypeOf sht(resultPos.Column, resultPos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.ComboBoxEditor Then

                Return resultPos
            End If
        End If

        ' Recursion skips each locked cell and each cell with another editor until an eligible
        ' cell or a sheet edge is reached.
        Return GetNextFocusPosition(sht, resultPos, forward)

    End Function
#End Region

End Class
