' Provides a phone-number input built from three digit-only text boxes separated by two labels,
' and exposes the whole number as one hyphen-joined string. Setting Tel, Value or DBValue splits
' the input on hyphens, strips non-digits and caps the three parts at 5, 4 and 4 digits before
' writing the boxes. Reading joins the trimmed box texts. Overwrite, read-only and error states
' are applied to all three boxes, and OverWriteWork keeps the boxes in step when one box changes
' on its own. When AutoFitResize is on, each resize recomputes widths and then positions, and a
' context menu and mouse handling route item-help requests through the shared HelpController.
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Library

''' <summary>標準コントロール（電話番号）の Windows フォーム表示を担うクラス</summary>
<Designer(GetType(JalnorexTelEditor.Design))> _
<Attribute.ClassVersion("10.0.4")> Public Partial Class JalnorexTelEditor
    Inherits UserControl
    Implements IJalnorexHelpControl, IJalnorexErrorControl

    ''' <summary>電話番号全体が上書き状態となったことを通知します。</summary>
    Public Event OverWriteCheckedChanged()

    ''' <summary>各コントロールの配置を、全体のサイズに応じて自動的に変更するか否かを取得、または設定します。</summary>
    ''' <value>自動変更する場合、true。</value>
    ''' <returns>自動変更する場合、true。</returns>
    <Category("Jalnorex")> _
    <Description("各コントロールの配置を、全体のサイズに応じて自動的に変更します。")> _
    <DefaultValue(True)> _
    Public Property AutoFitResize() As Boolean
        Get
            ' Read by SetControlSize and SetControlLocation; when false, resizing leaves the child
            ' boxes and labels where the designer put them.
            Return m_AutoFitResize
        End Get
        Set(ByVal Value As Boolean)
            m_AutoFitResize = Value
        End Set
    End Property
    Dim m_AutoFitResize As Boolean = True

    '各コントロールのサイズオリジナル情報
    Dim designSize As New Size
    Dim designLocation As New Point

    ''' <summary>
    ''' Fixed pixel width given to each of the two hyphen labels in the automatic layout, so the
    ''' three boxes share whatever width is left.
    ''' </summary>
    Private Const m_labelWidth As Integer = 18

    ''' <summary>各電話番号入力欄のフォントサイズを取得、または設定します。</summary>
    ''' <value>適用するフォント。</value>
    ''' <returns>設定されている現在のフォント。</returns>
    <Description("各電話番号入力欄のフォントサイズを取得、または設定します。")> _
    <Category("Jalnorex")> Public Property TelFont() As Font
        Get
            ' Only the first box is read; the setter gives all three boxes the same font, so they
            ' normally match.
            Return txtTel1.Font
        End Get
        Set(ByVal Value As Font)
            txtTel1.Font = Value
            txtTel2.Font = Value
            txtTel3.Font = Value
        End Set
    End Property

    ''' <summary>上書き連動機能を使うかどうかを取得、または設定します。</summary>
    <Description("上書き連動機能を使うかどうかを取得、または設定します。")> _
    <Category("Jalnorex")> _
    <DefaultValue(True)> Public Property UseOverWrite() As Boolean
        Get
            Return txtTel1.UseOverWrite
        End Get
        Set(ByVal Value As Boolean)
            ' While the control is read-only, the requested value is ignored and overwrite is
            ' forced off. ReadOnlyAll is then reapplied, which resets tab stops and colors on
            ' every box.
            If (m_ReadOnly) Then
                txtTel1.UseOverWrite = False
                txtTel2.UseOverWrite = False
                txtTel3.UseOverWrite = False
                ReadOnlyAll = True
            Else
                txtTel1.UseOverWrite = Value
                txtTel2.UseOverWrite = Value
                txtTel3.UseOverWrite = Value
            End If
        End Set
    End Property

    ''' <summary>電話番号全体が上書き状態であるかどうかを取得、または設定します。</summary>
    ''' <value>上書き状態にする場合、true。</value>
    ''' <returns>上書き状態である場合、true。</returns>
    ''' <remarks>既存顧客住所などの既存データの再入力を想定して用意されています。</remarks>
    <Browsable(False)> _
    Public Property IsOverWrite() As Boolean
        Get
            ' Reports only the first box; the setter and OverWriteWork keep the other two equal to
            ' it.
            Return txtTel1.IsOverWrite
        End Get
        Set(ByVal Value As Boolean)
            txtTel1.IsOverWrite = Value
            txtTel2.IsOverWrite = Value
            txtTel3.IsOverWrite = Value
            ' Raised once, after all three boxes have been updated, so listeners never see a
            ' partly switched state.
            RaiseEvent OverWriteCheckedChanged()
        End Set
    End Property

    ''' <summary>電話番号全体をデータベース用の値で取得、または設定します (未入力の場合 DBNull.Value が返されます)。</summary>
    ''' <value>適用する値。</value>
    ''' <returns>設定されている現在の電話番号。</returns>
    ''' <remarks>未入力と DBNull.Value はその性質上等価ではないので注意してください。</remarks>
    <Browsable(False)> _
    Public Property DBValue() As Object
        Get
            ' In VB, comparing a String to Nothing is also true for "", so an empty number is
            ' returned as DBNull.Value.
            If Value = Nothing Then
                Return DBNull.Value
            Else
                Return Value
            End If
        End Get
        Set(ByVal Value As Object)
            ' DBNull becomes Nothing, which GetSplitData treats as "", so all three boxes are
            ' cleared.
            If TypeOf Value Is DBNull Then
                Me.Value = Nothing
            Else
                Me.Value = NullReplace.NStr(Value)
            End If
        End Set
    End Property

    ''' <summary>[このプロパティには現在推奨するプロパティがあります。Tel を使ってください]電話番号全体を取得、または設定します。</summary>
    ''' <value>適用する値。</value>
    ''' <returns>設定されている現在の電話番号。</returns>
    ''' <remarks>電話番号を入力している間、電話番号文字列はTelプロパティにより更新されます。</remarks>
    <Browsable(False)> _
    Public Property Value() As String
        Get
            ' Plain alias of Tel; both names go through the same split and join logic.
            Return Tel
        End Get
        Set(ByVal Value As String)
            Tel = Value
        End Set
    End Property

    ''' <summary>電話番号全体を取得、または設定します。</summary>
    ''' <value>適用する値。</value>
    ''' <returns>設定されている現在の電話番号。</returns>
    ''' <remarks>電話番号を入力している間、電話番号文字列はTelプロパティにより更新されます。</remarks>
    <Browsable(False)> _
    Public Property Tel() As String
        Get
            ' Returns an empty string only when all three parts are blank. Otherwise blank parts
            ' still get their hyphens, so an empty middle box gives "03--5678".
            If Tel1.Trim = String.Empty AndAlso _
                Tel2.Trim = String.Empty AndAlso _
                Tel3.Trim = String.Empty Then
                Return String.Empty
            Else
                Return Tel1.Trim & "-" & Tel2.Trim & "-" & Tel3.Trim
            End If
        End Get
        Set(ByVal Value As String)
            'Throwは特に必要なし。
            Dim dataArray() As String = GetSplitData(Value)

            ' Each part passes through the Tel1, Tel2 and Tel3 setters, so non-digits are dropped
            ' there. For example, "0312345678" with no hyphens lands entirely in Tel1 and is cut
            ' to "03123", while the other two boxes are cleared.
            Me.Tel1 = dataArray(0)
            Me.Tel2 = dataArray(1)
            Me.Tel3 = dataArray(2)
        End Set
    End Property

    ''' <summary>GrapeCity部分の、市内局番のつもり</summary>
    ''' <value>適用する値。</value>
    ''' <returns>設定されている現在の市内局番。</returns>
    <Browsable(False)> _
    Public Property Tel1() As String
        Get
            Return txtTel1.Text
        End Get
        Set(ByVal Value As String)
            ' Keeps at most 5 digits; any other characters are removed before the text reaches the
            ' box.
            txtTel1.Text = GetNumberOnly(Value, 5)
        End Set
    End Property
    ''' <summary>GrapeCity部分の、加入始末番号のつもり</summary>
    ''' <value>適用する値。</value>
    ''' <returns>設定されている現在の加入始末番号。</returns>
    <Browsable(False)> _
    Public Property Tel2() As String
        Get
            Return txtTel2.Text
        End Get
        Set(ByVal Value As String)
            ' Keeps at most 4 digits, as for the third part.
            txtTel2.Text = GetNumberOnly(Value, 4)
        End Set
    End Property
    ''' <summary>GrapeCity部分の、加入番号のつもり</summary>
    ''' <value>適用する値。</value>
    ''' <returns>設定されている現在の加入番号。</returns>
    <Browsable(False)> _
    Public Property Tel3() As String
        Get
            Return txtTel3.Text
        End Get
        Set(ByVal Value As String)
            ' Keeps at most 4 digits, as for the second part.
            txtTel3.Text = GetNumberOnly(Value, 4)
        End Set
    End Property

    ''' <summary>
    ''' Backing field for ReadOnlyAll; UseOverWrite also reads it to refuse turning overwrite on.
    ''' </summary>
    Private m_ReadOnly As Boolean = False
    ''' <summary>電話番号全体を読み取り専用にするかどうかを取得または設定します。</summary>
    ''' <value>読み取り専用にする場合、true。</value>
    ''' <returns>読み取り専用である場合、true。</returns>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(Boolean), "False")> _
    <Description("電話番号全体を読み取り専用にするかどうかを取得または設定します。")> _
    Public Property ReadOnlyAll() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ReadOnly = Value
            ' Tab stops are turned off on the control and on each box, so a read-only control is
            ' skipped by keyboard navigation.
            Me.TabStop = Not Value
            'TabStopは、Whidbey/.NET2.0から使用可能

            '個々のコントロール全部ReadOnly化し、かつ、BackColorも書き換える
            For Each c As JalnorexResultTextEditorForUserControl In New JalnorexResultTextEditorForUserControl() {txtTel1, txtTel2, txtTel3}
                c.TabStop = Not Value
                ' Only the ReadOnly property is set here. The inline note explains that the box's
                ' own ReadOnly handling sets its internal read-only flag, and that flag must be
                ' kept.
                c.ReadOnly = Value '追加クラスなので、標準クラスにReadOnlyColor設定するロジックを入れるのはやめておこう
                '標準クラスのプロパティ<ReadOnly>は、その中で<IsReadOnly>がtrue代入されているため、
                'それを維持すること。これを崩すと、読み取り専用が内部に伝えられないため。
                c.BackColor = If(Value, Color.FromArgb(220, 210, 255), Color.White)
                c.ForeColor = Color.Black
            Next
        End Set
    End Property

    ''' <summary>現在、電話番号全体が変更時エラー表示状態であるかどうかを取得します。</summary>
    ''' <returns>エラー表示状態である場合、true。</returns>
    Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
        Get
            ' Tracks the whole control's error state, which the SetError and ClearError overloads
            ' use to skip repeated calls.
            Return m_IsError
        End Get
    End Property
    Private m_IsError As Boolean = False

#Region "内部クラス"
    ''' <summary>
    ''' Designer attached through the class attribute; it controls which properties the design
    ''' surface shows.
    ''' </summary>
    Friend Class Design
        Inherits Windows.Forms.Design.ControlDesigner
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            ' Removes DBValue from the designer's property list before the base designer finishes
            ' filtering.
            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub
    End Class
#End Region

    ''' <summary>JalnorexTelEditor クラスの新しいインスタンスを初期化します。</summary>
    Public Sub New()
        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        EditContextMenu()
    End Sub

#Region "--------ヘルプ関係--------"

    Private WithEvents myContext As ContextMenu
    Private WithEvents HelpMenu As MenuItem

    ''' <summary>
    ''' Called from the constructor after InitializeComponent; it replaces any designer-set context
    ''' menu with one that holds a single help item.
    ''' </summary>
    Private Sub EditContextMenu()
        myContext = New ContextMenu
        HelpMenu = New MenuItem("項目ヘルプ")
        Me.myContext.MenuItems.Add(HelpMenu)
        Me.ContextMenu = myContext
    End Sub

    ''' <summary>カーソルをヘルプカーソルから元に戻します</summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Only acts while item-help mode is active; otherwise the cursor is left as it is.
        If HelpController.Instance.IsItemHelp = False Then Exit Sub
        Me.ResetCursor()
    End Sub

    ''' <summary>ヘルプコントロールを取得する</summary>
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    ''' <summary>ヘルプコントロールを設定する</summary>
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    ''' <summary>ヘルプカーソルに設定する</summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Does nothing once item-help mode is already active.
        If HelpController.Instance.IsItemHelp Then Exit Sub
        Me.Cursor = Cursors.Arrow
        Me.Cursor = Cursors.Help
    End Sub

    ''' <summary>ヘルプコントロール</summary>
    Private m_HelpControl As System.Windows.Forms.Control

    Private Sub myContext_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles myContext.Popup
        ' The help item is enabled only when the hosting form is a FormBase, which is checked each
        ' time the menu opens.
        If TypeOf Me.FindForm Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub

    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenu.Click
        ' Puts the owning form into item-help mode and then shows help for this control.
        HelpController.Instance.SetItemHelpMode(Me.FindForm)
        HelpController.Instance.ShowItemHelp(Me)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' While item-help mode is on, a click shows help for this control instead of normal mouse
        ' handling. The base call is skipped, so MouseDown subscribers do not see that click.
        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me)
            Exit Sub
        End If
        MyBase.OnMouseDown(e)
    End Sub

#End Region

    ''' <summary>サイズ変更時に(Replaces WndProc)矯正する。列幅を自動調整する</summary>
    ''' <remarks>WndProcを上書くと、CPUに負荷が掛かってしまう。</remarks>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Sizes must be set before positions, because SetControlLocation places each child at the
        ' running sum of the widths before it. The base call comes last, so Resize handlers see
        ' the final layout.
        SetControlSize()
        SetControlLocation()
        MyBase.OnResize(e)
    End Sub

    Private Sub txtTel1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTel1.Enter
        ' Text is left-aligned while the box has focus for editing and centered again on leaving;
        ' each box gets the same pair of handlers.
        txtTel1.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
    End Sub

    Private Sub txtTel1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTel1.Leave
        txtTel1.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
    End Sub

    Private Sub txtTel2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTel2.Enter
        txtTel2.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
    End Sub

    Private Sub txtTel2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTel2.Leave
        txtTel2.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
    End Sub

    Private Sub txtTel3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTel3.Enter
        txtTel3.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
    End Sub

    Private Sub txtTel3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTel3.Leave
        txtTel3.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
    End Sub

    ''' <summary>入力値の種類のチェック</summary>
    Private Sub txtTel1_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles txtTel1.TextChanging
        ' e.Result is the text the box would hold after the change. Empty text is allowed so the
        ' box can be cleared, and any result with a non-digit is cancelled.
        If e.Result = String.Empty Then Exit Sub
        If System.Text.RegularExpressions.Regex.IsMatch(e.Result, "^[0-9]+$") = False Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    ''' <summary>入力値の種類のチェック</summary>
    Private Sub txtTel2_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles txtTel2.TextChanging
        If e.Result = String.Empty Then Exit Sub
        ' Same digit-only rule as the first box.
        If System.Text.RegularExpressions.Regex.IsMatch(e.Result, "^[0-9]+$") = False Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    ''' <summary>入力値の種類のチェック</summary>
    Private Sub txtTel3_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles txtTel3.TextChanging
        If e.Result = String.Empty Then Exit Sub
        ' Same digit-only rule as the first box.
        If System.Text.RegularExpressions.Regex.IsMatch(e.Result, "^[0-9]+$") = False Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub txtTel1_OverWriteCheckedChanged() Handles txtTel1.OverWriteCheckedChanged
        ' The box whose overwrite state changed is passed first, and its state is copied to the
        ' other two.
        OverWriteWork(txtTel1, txtTel2, txtTel3)
    End Sub

    Private Sub txtTel2_OverWriteCheckedChanged() Handles txtTel2.OverWriteCheckedChanged
        OverWriteWork(txtTel2, txtTel1, txtTel3)
    End Sub

    Private Sub txtTel3_OverWriteCheckedChanged() Handles txtTel3.OverWriteCheckedChanged
        OverWriteWork(txtTel3, txtTel1, txtTel2)
    End Sub

    ''' <summary>
    ''' Always returns exactly three elements. Missing parts are empty and any parts after the third
    ''' are dropped, so "1-2-3-4" gives {"1","2","3"} and "" gives {"","",""}.
    ''' </summary>
    Private Function GetSplitData(ByVal target As String) As String()
        If target = Nothing Then
            target = ""
        End If
        Dim result(2) As String
        Dim telParts() As String = target.Split("-"c)

        result(0) = String.Empty
        result(1) = String.Empty
        result(2) = String.Empty
        ' The loop bound is the smaller of the part count and 3, which guards against both short
        ' and long input.
        For i As Integer = 0 To Math.Min(telParts.Length, result.Length) - 1
            result(i) = telParts(i)
        Next

        Return result
    End Function

    ''' <summary>数値以外を削除する関数。maxCharCntはいくつまで検索するか</summary>
    ''' <param name="target">削除したい対象文字列</param>
    ''' <param name="maxCharCnt">何文字まで検索するかを指定する</param>
    ''' <returns>数字以外を削除し、maxCharCntまでの文字数だけを返す</returns>
    ''' <remarks>途中の数字以外の文字を削除するために使用している。</remarks>
    Private Function GetNumberOnly(ByVal target As String, ByVal maxCharCnt As Integer) As String
        ' A Nothing or empty target yields an empty result.
        If target = Nothing Then
            target = ""
        End If
        Dim result As String = String.Empty
        '数字の範囲の16進数表記
        Dim c0 As Char = ChrW(&H30)
        ' Only the ASCII digits 0 through 9 pass; full-width digits and all other characters are
        ' skipped.
        Dim c9 As Char = ChrW(&H39)

        For Each c As Char In target
            If c0 <= c AndAlso c <= c9 Then
                result = result & c
            End If
            ' The length check runs after each character, so scanning stops as soon as maxCharCnt
            ' digits are collected. For example, "(03)12 34" with a limit of 5 gives "03123".
            If maxCharCnt <= result.Length Then
                Exit For
            End If
        Next

        Return result
    End Function

    Private Sub SetControlSize()
        ' Nothing is resized when AutoFitResize is false.
        If (m_AutoFitResize = False) Then Exit Sub
        txtTel1.Height = Me.Height
        txtTel2.Height = Me.Height
        txtTel3.Height = Me.Height
        lblTelKigo1.Height = Me.Height
        lblTelKigo2.Height = Me.Height

        lblTelKigo1.Width = m_labelWidth
        lblTelKigo2.Width = m_labelWidth

        ' The two later boxes each get 30.5% of the width left after the labels, and the first box
        ' takes the remainder. For a width of 236: 236-36=200, 200*0.61/2=61, so txtTel2=61,
        ' txtTel3=61 and txtTel1=236-61-61-36=78.
        txtTel2.Width = CInt((Me.Width - m_labelWidth - m_labelWidth) * 0.61 / 2)
        txtTel3.Width = CInt((Me.Width - m_labelWidth - m_labelWidth) * 0.61 / 2)
        txtTel1.Width = Me.Width - txtTel2.Width - txtTel3.Width - m_labelWidth - m_labelWidth

        ' If the five children together end up wider than the control, the control is widened to
        ' fit them.
        If Me.Width < txtTel1.Width + txtTel2.Width + txtTel3.Width + m_labelWidth + m_labelWidth Then
            Me.Width = txtTel1.Width + txtTel2.Width + txtTel3.Width + m_labelWidth + m_labelWidth
        End If
    End Sub

    Private Sub SetControlLocation()
        If (m_AutoFitResize = False) Then Exit Sub
        ' All children are pinned to the top, since SetControlSize has already made them full
        ' height.
        txtTel1.Top = 0
        txtTel2.Top = 0
        txtTel3.Top = 0
        lblTelKigo1.Top = 0
        lblTelKigo2.Top = 0

        ' Children are laid out left to right, each starting where the previous one ends. With the
        ' widths 78/18/61/18/61 they start at 0, 78, 96, 157 and 175, and the row ends at 236.
        Dim leftPos As Integer = 0
        txtTel1.Left = leftPos
        leftPos += txtTel1.Width
        lblTelKigo1.Left = leftPos
        leftPos += lblTelKigo1.Width
        txtTel2.Left = leftPos
        leftPos += txtTel2.Width
        lblTelKigo2.Left = leftPos
        leftPos += lblTelKigo2.Width
        txtTel3.Left = leftPos
        leftPos += txtTel3.Width
    End Sub

    ''' <summary>
    ''' Re-entry guard. If setting a sibling's IsOverWrite raises that sibling's change event, its
    ''' handler calls back into OverWriteWork and returns at once instead of recursing.
    ''' </summary>
    Private OverWriteWorking As Boolean = False
    Private Sub OverWriteWork(ByVal mainControl As JalnorexResultTextEditorForUserControl, _
                                ByVal sub1Control As JalnorexResultTextEditorForUserControl, _
                                ByVal sub2Control As JalnorexResultTextEditorForUserControl)
        If OverWriteWorking Then Exit Sub
        OverWriteWorking = True
        ' The siblings always take the main box's current state, so all three boxes end up equal.
        If mainControl.IsOverWrite Then
            sub1Control.IsOverWrite = True
            sub2Control.IsOverWrite = True
        Else
            sub1Control.IsOverWrite = False
            sub2Control.IsOverWrite = False
        End If
        ' The whole-control event is raised inside the guard, before the flag is cleared.
        RaiseEvent OverWriteCheckedChanged()
        OverWriteWorking = False
    End Sub

    ''' <summary>電話番号全体を変更時エラー表示状態にします。</summary>
    Public Sub SetError() Implements IJalnorexErrorControl.SetError
        ' An already-flagged control ignores the call, so the boxes are marked only once per
        ' error.
        If IsError Then Exit Sub

        txtTel1.SetError()
        txtTel2.SetError()
        txtTel3.SetError()

        ' The flag is set only after all three boxes have been marked.
        m_IsError = True
    End Sub

    ''' <summary>電話番号全体を変更時表示状態にします（ツールチップにエラー内容を表示）。</summary>
    ''' <param name="ErrorCaption">エラーの意味を表すタイトル文字列。</param>
    ''' <param name="ErrorText">エラーの詳細を説明する文字列。</param>
    Public Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) Implements IJalnorexErrorControl.SetError
        ' If an error is already shown, the new caption and text are ignored until ClearError
        ' runs.
        If IsError Then Exit Sub

        txtTel1.SetError(ErrorCaption, ErrorText)
        txtTel2.SetError(ErrorCaption, ErrorText)
        txtTel3.SetError(ErrorCaption, ErrorText)

        m_IsError = True
    End Sub

    ''' <summary>電話番号全体の変更時エラー表示状態を解除します。</summary>
    Public Sub ClearError() Implements IJalnorexErrorControl.ClearError
        ' Does nothing unless an error is shown, mirroring the SetError guard.
        If Not IsError Then Exit Sub

        txtTel1.ClearError()
        txtTel2.ClearError()
        txtTel3.ClearError()

        ' Cleared last, after every box has dropped its error display.
        m_IsError = False
    End Sub
End Class
