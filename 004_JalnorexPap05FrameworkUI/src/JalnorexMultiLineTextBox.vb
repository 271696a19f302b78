' Builds a multi-row text box from a vertical stack of borderless single-row GrapeCity Edit
' controls, one per MaxRow, inside a container that paints its own background and border. A
' separate holder control, m_EditPropertyHolder, stores the forwarded settings: many setters write
' it before copying the value to each row, and CopyEditControlProperty applies it to rows rebuilt
' by InitializeEditControls. Rows report overflow, edge keys, edge deletions and text changes
' through Friend events, and the container moves text and focus between rows in response. The full
' text lives in m_Text, joined with CrLf at rows marked HasCrLf, and ReflectText and ReflectView
' copy it from the rows and back into them.
#Region "参照"
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.ComponentModel
Imports GrapeCity.Win.Input
#End Region

''' <summary>
''' 複数行に文字列を表示するための独自コントロールです。
''' 内部コントロールとしてV1.Editを使用し、表示行数に応じた数のコントロールを生成します。
''' </summary>
''' <remarks></remarks>
<Designer(GetType(JalnorexMultiLineTextBoxDesigner)), _
Jalnorex.Pap05.Framework.Library.Attribute.ClassVersion("10.0.4")> _
Partial Public Class JalnorexMultiLineTextBox
    Implements IJalnorexErrorControl, IJalnorexHelpControl


#Region "フィールドステートメント"
    '----------------------------------------------------------------------
#Region "ローカルフィールドステートメント"
    '----------------------------------------------------------------------
    Private m_IsError As Boolean = False

    ''' <summary>
    ''' Wrapper that exposes the four hold colour fields below through HoldColor. It keeps a
    ''' reference to this control and reads and writes its fields directly, so it holds no colour
    ''' copies of its own.
    ''' </summary>
    Private m_HoldColor As HoldColorsInfo = New HoldColorsInfo(Me)

    ''' <summary>
    ''' Control whose item help is shown instead of this one's while help mode is on; Nothing means
    ''' OnMouseDown and each row's help menu show help for this control itself.
    ''' </summary>
    Private m_HelpControl As Windows.Forms.Control

    ' フォーカス保留
    Protected holdForeColor As Color
    ''' <summary>
    ''' Together with holdForeColor, these are the colours in effect before Enter switched to
    ''' FocusForeColor and FocusBackColor. Leave restores them, and SetError and ClearError edit
    ''' this pair instead of the live colours while the control is active.
    ''' </summary>
    Protected holdBackColor As Color

    ''' <summary>
    ''' Colours saved by SetError before it applies the error colours, and put back by ClearError;
    ''' whether they came from the live colours or from the focus-hold pair depends on IsActived
    ''' when SetError ran.
    ''' </summary>
    Protected holdErrForeColor As Color
    Protected holdErrBackColor As Color

    ''' <summary>
    ''' Balloon-tip settings in force before SetError, restored by ClearError so that an error
    ''' caption set through SetError(caption, text) goes away with the error.
    ''' </summary>
    Private holdErrTipInfo As TipInfo
#End Region
    '----------------------------------------------------------------------
#Region "ローカル変数フィールドステートメント"
    '----------------
    Private holdCursor As Cursor
    ''' <summary>
    ''' True between this control's Enter and Leave handlers; SetError and ClearError use it to
    ''' choose between changing the live colours and changing the colours Leave will restore.
    ''' </summary>
    Protected IsActived As Boolean = False


    ''' <summary>
    ''' Store for forwarded property values and never one of the visible rows: getters read from it,
    ''' and CopyEditControlProperty copies from it into each new row, so settings survive a MaxRow
    ''' change that rebuilds the rows. Its changed events are re-raised as this control's events.
    ''' </summary>
    Private WithEvents m_EditPropertyHolder As SingleLineTextBox = New SingleLineTextBox
    ''' <summary>
    ''' One SingleLineTextBox per row, with the index equal to the row's FieldId. It starts as a
    ''' single Nothing slot until the constructor calls InitializeEditControls, which is why the
    ''' loops over it skip Nothing entries.
    ''' </summary>
    Private m_EditControls(0) As SingleLineTextBox
    ''' <summary>
    ''' Row count; the MaxRow setter rejects values below 1, so m_MaxRow - 1 is a valid last index
    ''' whenever the rows exist.
    ''' </summary>
    Private m_MaxRow As Integer = 1
    Private m_MaxLength As Integer = 24
    ''' <summary>
    ''' Backing value for AutoSize. When True, AdjustSize sets the height to the row height times
    ''' MaxRow plus the border allowance, and LayoutControls calls AdjustSize after it places the
    ''' rows.
    ''' </summary>
    Private IsAutoSize As Boolean = False
    ''' <summary>
    ''' Rows are created with BorderStyle None, so this value only decides what OnPaint draws around
    ''' them and the offsets LayoutControls uses.
    ''' </summary>
    Private m_BorderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    ''' <summary>
    ''' Full text of all rows, joined with CrLf after each row that has HasCrLf. Reading Text
    ''' rebuilds it from the rows through ReflectText; setting Text stores it and pushes it into the
    ''' rows through ReflectView.
    ''' </summary>
    Private m_Text As String = ""
    ''' <summary>
    ''' Border colour that OnPaint uses when BorderStyle is FixedSingle; rows take the holder's
    ''' SingleBorderColor instead of this one.
    ''' </summary>
    Private m_SingleBorderColor As Color = Color.SteelBlue
    ''' <summary>
    ''' Menu the constructor assigns to the container. No row exists yet at that point, so the
    ''' ContextMenu setter gives it only to the holder and the base control, and rows keep the menu
    ''' each one builds in its own constructor.
    ''' </summary>
    Private WithEvents MyContext As ContextMenu = New ContextMenu
    ''' <summary>
    ''' Set by AddOverWriteContextMenu. When True, InitializeEditControls adds the overwrite items
    ''' again to the freshly created rows.
    ''' </summary>
    Private AddOverWriteMenu As Boolean = False
    ''' <summary>
    ''' Read only by InitializeEditControls: when the overwrite items are rebuilt and this is True,
    ''' OnOverWriteMenuClick(True) checks them on every new row.
    ''' </summary>
    Protected IsOverWriteMenuChecked As Boolean
    Private m_IsSpaceAlign As Boolean = False
    ''' <summary>
    ''' GrapeCity IME helper. ImeSentenceMode and CopyEditControlProperty use it to read the
    ''' sentence mode from the holder and apply it to rows.
    ''' </summary>
    Private WithEvents m_Ime As GrapeCity.Win.Input.Ime = New GrapeCity.Win.Input.Ime
#End Region
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Order matters here: the container menu is assigned while rows are still absent, so it
    ''' reaches only the holder and the base control; then InitializeEditControls builds MaxRow rows
    ''' (one by default) and lays them out.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.ContextMenu = MyContext
        InitializeEditControls()
    End Sub
#End Region

#Region "イベントステートメント"
    '----------------------------------------------------------------------
    '内部コントロールの公開イベント
    '----------------------------------------------------------------------
    ''' <summary>
    ''' AcceptsTabプロパティの値が変更されたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event AcceptsTabChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' AutoSizeプロパティの値が変更されたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event AutoSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' BorderStyleプロパティの値が変更されたときに発生します。
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event BorderStyleChanged(ByVal e As System.EventArgs)
    ''' <summary>
    ''' コントロールがテキストコントロールである場合に、コントロールの編集状態が変更したときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event EditStatusChanged(ByVal sender As Object, ByVal e As EditStatusChangedEventArgs)
    ''' <summary>
    ''' HideSelectionプロパティの値が変更されたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event HideSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' コンピュータ上にない文字を入力しようとしたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event InvalidInput(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' コントロールが持っているテキストが例外キーコードに対応する入力操作で終了されたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event KeyExit(ByVal sender As Object, ByVal e As KeyExitEventArgs)
    ''' <summary>
    ''' Modifiedプロパティの値が変更されたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ModifiedChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' ReadOnlyプロパティの値が変更されたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' コントロールのテキストが先行入力内容により変更されようとしたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TextChanging(ByVal sender As Object, ByVal e As TextChangingEventArgs)
    ''' <summary>
    ''' バルーンチップが閉じられたときに発生します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TipClosed(ByVal sender As Object, ByVal e As TipClosedEventArgs)
    '----------------------------------------------------------------------
#End Region

#Region "コントロールアクティブ関連処理"
    ''' <summary>
    ''' ターゲットコントロールへフォーカスを移動します。
    ''' </summary>
    ''' <param name="Index">対象コントロールのインデックス</param>
    ''' <remarks></remarks>
    Public Event FocusEvent(ByVal Index As Integer)

    ''' <summary>
    ''' Raises FocusEvent for a row index. The Enter handler attaches SetFocus to that event, so a
    ''' call with 0 moves keyboard focus into the first row; the index must be within the row array.
    ''' </summary>
    Public Sub FocusRaiseEvent(ByVal Index As Integer)
        RaiseEvent FocusEvent(Index)
    End Sub

    ''' <summary>
    ''' スケール中かどうかを取得または設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>スケール中にTrue、以外False</remarks>
    Public Property IsScaleChanging() As Boolean
        Get
            ' While True, OnSizeChanged skips LayoutControls, so the control can be resized by
            ' scaling code without the rows being re-laid out at each intermediate size.
            Return m_IsScaleChanging
        End Get
        Set(ByVal value As Boolean)
            m_IsScaleChanging = value
        End Set
    End Property
    ''' <summary>スケール中かどうかを取得または設定するための内部変数</summary>
    Private m_IsScaleChanging As Boolean = False

    ''' <summary>
    ''' Hidden from the designer and from IntelliSense. Replacing the wrapper changes which object
    ''' HoldColor returns, but each wrapper still edits the fields of the control it was built with.
    ''' </summary>
    <Browsable(False), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property HoldColor() As HoldColorsInfo
        Get
            Return m_HoldColor
        End Get
        Set(ByVal value As HoldColorsInfo)
            m_HoldColor = value
        End Set
    End Property

    ''' <summary>
    ''' Handles a row's CedeFocusEvent by moving focus to the neighbouring row and setting the caret
    ''' to cursolPosition. Nothing happens at the edges: Backward from row 0, or Forward and
    ''' Dispatch from the last row. Moving down is refused unless something lies below: the current
    ''' row ends with a break, or the next row has text or a break. Example: with MaxRow 3, row 0
    ''' holding 'abc' without a break and row 1 empty, Right at the end of row 0 leaves focus where
    ''' it is.
    ''' </summary>
    Private Sub OnCedeFocus(ByVal fieldId As Integer, ByVal cursolPosition As Integer, ByVal dir As Direction)
        ' And binds tighter than Or in VB, so this reads as three direction-and-row pairs, any one
        ' of which ends the call.
        If dir = Direction.Backward And fieldId = 0 Or _
           dir = Direction.Forward And fieldId = m_MaxRow - 1 Or _
           dir = Direction.Dispatch And fieldId = m_MaxRow - 1 Then
            Return
        End If

        If dir = Direction.Forward Or dir = Direction.Dispatch Then
            Dim hasNext As Boolean = False
            If m_EditControls(fieldId).HasCrLf Then
                hasNext = True
            End If
            fieldId = fieldId + 1
            If m_EditControls(fieldId).HasCrLf Or 0 < m_EditControls(fieldId).Text.Length Then
                hasNext = True
            End If
            If Not hasNext Then
                Return
            End If
        Else
            fieldId = fieldId - 1
        End If
        ' TakeFocus puts the caret at the end for Backward, at the start for Forward, and leaves
        ' it alone for Dispatch; the next line then sets it to the position passed by the row.
        ' Left and Backspace pass m_MaxLength, and Right passes 0.
        m_EditControls(fieldId).TakeFocus(dir)
        m_EditControls(fieldId).SelectionStart = cursolPosition
    End Sub

    ''' <summary>
    ''' Receives text a row pushed out, either overflow or the part after a line break, and puts it
    ''' in front of the next row's text with SetText Forward. From the last row the text is not
    ''' placed anywhere. The prepend assigns the next row's Text, whose setter runs CheckWordwrap,
    ''' so overflow can cascade row by row down to the bottom.
    ''' </summary>
    Private Sub OnDispatchString(ByVal fieldId As Integer, ByVal overflowstring As String, ByVal overflowcrlf As Boolean)
        If fieldId = m_MaxRow - 1 Then
            Return
        End If
        fieldId = fieldId + 1
        m_EditControls(fieldId).SetText(Direction.Forward, overflowstring, overflowcrlf)
    End Sub

    ''' <summary>
    ''' Handles Delete at the end of a row or Backspace at its start. Forward removes the first
    ''' character of the next row, or its break if that row is empty; Backward removes the last
    ''' character or the break of the previous row. It acts only when the key left this row
    ''' unchanged, meaning BeforeText still equals Text, so a key that already deleted something
    ''' inside the row does not also delete across the boundary.
    ''' </summary>
    Private Sub OnDeleteEdge(ByVal fieldId As Integer, ByVal dir As Direction)
        If dir = Direction.Backward And fieldId = 0 Or _
           dir = Direction.Forward And fieldId = m_MaxRow - 1 Or _
           dir = Direction.Dispatch And fieldId = m_MaxRow - 1 Then
            Return
        End If
        If m_EditControls(fieldId).BeforeText <> m_EditControls(fieldId).Text Then
            Return
        End If

        If dir = Direction.Forward Or dir = Direction.Dispatch Then
            fieldId = fieldId + 1
            m_EditControls(fieldId).DeleteTip()
        Else
            fieldId = fieldId - 1
            m_EditControls(fieldId).DeleteEnd()
        End If
    End Sub

    ''' <summary>
    ''' Re-syncs after a row's text changed. ReflectText gathers every row into m_Text, and
    ''' ReflectView clears the rows and lays the text out again, which re-wraps it. The caret is
    ''' then found by walking down from the edited row and subtracting each row's length until the
    ''' position fits. Example: caret 30 from row 0, after the rebuild row 0 has 24 characters and
    ''' row 1 has 10; 30 &gt; 24, so the caret becomes 6 in row 1.
    ''' </summary>
    Private Sub OnTextChangedChild(ByVal fieldId As Integer, ByVal cursolPosition As Integer)
        Dim row As Integer
        ReflectText()
        ReflectView()
        If 0 < fieldId Or fieldId < m_MaxRow - 1 Then
            ' The last row has no row below it, so a caret past its text is moved back to the end
            ' of that text, unless the row is empty.
            If fieldId = m_MaxRow - 1 Then
                row = fieldId
                If Not (cursolPosition <= m_EditControls(row).Text.Length Or m_EditControls(row).Text.Length = 0) Then
                    cursolPosition = m_EditControls(row).Text.Length
                End If
            Else
                For i As Integer = fieldId To m_MaxRow - 1
                    row = i
                    ' Stop on the first row that can hold the remaining caret offset, or on an
                    ' empty row.
                    If cursolPosition <= m_EditControls(row).Text.Length Or m_EditControls(row).Text.Length = 0 Then
                        Exit For
                    End If
                    cursolPosition = cursolPosition - m_EditControls(row).Text.Length
                Next
            End If
            m_EditControls(row).Focus()
            m_EditControls(row).SelectionStart = cursolPosition
        End If
    End Sub

    ''' <summary>
    ''' Called when a row sees Enter without Ctrl. Focus leaves the whole control for the next
    ''' control in the form's tab order, or the previous one with Shift. KeyExit is then raised with
    ''' a GrapeCity ExitKeys value chosen by the direction.
    ''' </summary>
    Private Sub OnKeyDownChild(ByVal forword As Boolean)
        Me.FindForm().SelectNextControl(Me, forword, True, True, True)
        Dim args As KeyExitEventArgs
        If forword Then
            args = New KeyExitEventArgs(CType(3, GrapeCity.Win.Input.ExitKeys))
        Else
            args = New KeyExitEventArgs(CType(4, GrapeCity.Win.Input.ExitKeys))
        End If
        OnKeyExit(Me, args)
    End Sub

    ''' <summary>
    ''' A click on an empty row below the text does not leave the caret there. The method walks
    ''' upward until it reaches row 0, a row with text or a break, or a row directly under one with
    ''' a break, and focuses that row with the clicked caret position. Example: rows 'ab', '', ''
    ''' with no breaks; a click on row 2 ends on row 0.
    ''' </summary>
    Private Sub OnClickChild(ByVal fieldId As Integer, ByVal cursolPosition As Integer)
        Dim editcontol As SingleLineTextBox = m_EditControls(fieldId)
        If fieldId = 0 OrElse editcontol.Text <> "" OrElse editcontol.HasCrLf OrElse m_EditControls(fieldId - 1).HasCrLf Then
            editcontol.Focus()
            editcontol.SelectionStart = cursolPosition
        Else
            OnClickChild(fieldId - 1, cursolPosition)
        End If
    End Sub

    ''' <summary>
    ''' オーバーライトメニューがクリックされたときに実行する
    ''' </summary>
    ''' <param name="chk">チェックがON/OFF</param>
    ''' <remarks></remarks>
    Protected Sub OnOverWriteMenuClick(ByVal chk As Boolean)
        ' Sets the overwrite check mark to the same state on every row that has the item, then
        ' reports the new state through OnOverWriteCheckedChanged. EditMode itself is not changed
        ' here.
        If Not Me.m_EditControls Is Nothing Then

            Dim editcontol As SingleLineTextBox
            For Each editcontol In Me.m_EditControls
                If Not editcontol Is Nothing Then
                    If Not editcontol.OverWriteMenu Is Nothing Then
                        editcontol.OverWriteMenu.Checked = chk
                    End If
                End If
            Next
        End If
        RaiseEvent OnOverWriteCheckedChanged(chk)
    End Sub

    ''' <summary>
    ''' Raised after every row's overwrite item has been set; chked is the state the menu now shows.
    ''' </summary>
    Protected Friend Event OnOverWriteCheckedChanged(ByVal chked As Boolean)

    ''' <summary>
    ''' Paints the background and border of the container itself, because the rows are borderless
    ''' and sit inside the margin set by LayoutControls. Fixed3D draws a sunken 3D border and
    ''' FixedSingle a solid line in SingleBorderColor.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.SuspendLayout()
        Dim brush As SolidBrush = Nothing
        If Me.Enabled Then
            brush = New SolidBrush(Me.BackColor)
        ElseIf Me.DisabledBackColor.ToKnownColor() = KnownColor.Window Then
            brush = New SolidBrush(Color.FromKnownColor(KnownColor.Control))
        Else
            brush = New SolidBrush(Me.DisabledBackColor)
        End If
        e.Graphics.FillRectangle(brush, Me.ClientRectangle)
        brush.Dispose()
        Select Case Me.BorderStyle
            Case Windows.Forms.BorderStyle.Fixed3D
                ControlPaint.DrawBorder3D(e.Graphics, Me.ClientRectangle, Border3DStyle.Sunken)
            Case Windows.Forms.BorderStyle.FixedSingle
                ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, m_SingleBorderColor, ButtonBorderStyle.Solid)
        End Select
        MyBase.OnPaint(e)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Handler for the holder's BackColorChanged, attached in InitializeEditControls, and not an
    ''' override of the base method. It copies the colour onto every row, raises the base event and
    ''' repaints the container background.
    ''' </summary>
    Protected Overloads Sub OnBackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not m_EditControls Is Nothing Then
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.BackColor = Me.BackColor
                End If
            Next
        End If
        MyBase.OnBackColorChanged(e)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Same pattern for fonts. A font change alters row height, so AdjustSize and LayoutControls
    ''' run before the base event is raised.
    ''' </summary>
    Protected Overloads Sub OnFontChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not m_EditControls Is Nothing Then
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.Font = Me.Font
                End If
            Next
            Me.AdjustSize()
            Me.LayoutControls()
        End If
        MyBase.OnFontChanged(e)
        Me.Invalidate()
    End Sub

    Protected Overloads Sub OnForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not m_EditControls Is Nothing Then
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.ForeColor = Me.ForeColor
                End If
            Next
        End If
        MyBase.OnForeColorChanged(e)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Row widths follow the container width, so every resize re-lays the rows out, except while
    ''' IsScaleChanging is True.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        If Not m_EditControls Is Nothing AndAlso Not Me.IsScaleChanging Then
            LayoutControls()
        End If
        MyBase.OnSizeChanged(e)
    End Sub

    ''' <summary>
    ''' On entering the control it shows the balloon tip when the tip has a caption, saves the
    ''' current colours and switches to the focus colours, sets the caret at the start of row 0, and
    ''' focuses that row through FocusEvent.
    ''' </summary>
    Private Sub JalnorexMultiLineTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        If Me.TipInfo.Caption <> "" Then
            Me.ShowTip()
        End If
        ' The save must come before the assignment below; otherwise Leave would restore the focus
        ' colours instead of the originals.
        Me.holdForeColor = Me.ForeColor
        Me.holdBackColor = Me.BackColor
        Me.ForeColor = Me.FocusForeColor
        Me.BackColor = Me.FocusBackColor
        If Not m_EditControls(0) Is Nothing Then
            m_EditControls(0).SelectionStart = 0
            ' The handler is removed before being added, so repeated Enter events keep a single
            ' SetFocus subscription and the raise focuses row 0 once.
            RemoveHandler FocusEvent, AddressOf SetFocus
            AddHandler FocusEvent, AddressOf SetFocus
            FocusRaiseEvent(0)
        End If
        Me.IsActived = True
    End Sub

    ''' <summary>
    ''' Puts back whatever the hold pair contains. If SetError or ClearError ran while the control
    ''' was active, they changed that pair, so Leave applies the error colours or the pre-error
    ''' colours accordingly.
    ''' </summary>
    Private Sub JalnorexMultiLineTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.CloseTip()
        Me.ForeColor = Me.holdForeColor
        Me.BackColor = Me.holdBackColor
        Me.IsActived = False
    End Sub

    Private Sub JalnorexMultiLineTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If Not m_EditControls(0) Is Nothing AndAlso m_EditControls(0).Focused Then
            m_EditControls(0).Focus()
        End If
    End Sub

    ''' <summary>
    ''' Target of FocusEvent; Index must lie within the row array, and only a Nothing row is
    ''' skipped.
    ''' </summary>
    Private Sub SetFocus(ByVal Index As Integer)
        If Not m_EditControls(Index) Is Nothing Then
            m_EditControls(Index).Focus()
        End If
    End Sub
#End Region

#Region "プロパティステートメント"
    '----------------------------------------------------------------------
#Region "拡張パブリックプロパティ宣言"
    '----------------------------------------------------------------------
    ''' <summary>
    ''' フォーカスを受取った時のフォアカラーの色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), _
    Browsable(True), _
    DefaultValue(GetType(Color), "WindowText"), _
    Description("フォーカスを受取った時のフォアカラーの色を選択")> _
    Public Property FocusForeColor() As Color
        Get
            ' Applied by the Enter handler and undone by Leave, so a change made while the control
            ' already has focus shows only after the next Enter.
            Return Me.m_FocusForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_FocusForeColor = value
        End Set
    End Property
    Private m_FocusForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' フォーカスを受取った時のバックカラーの色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), _
    Category("Jalnorex"), _
    DefaultValue(GetType(Color), "244,226,189"), _
    Description("フォーカスを受取った時のバックカラーの色を選択")> _
    Public Property FocusBackColor() As Color
        Get
            Return Me.m_FocusBackColor
        End Get
        Set(ByVal value As Color)
            Me.m_FocusBackColor = value
        End Set
    End Property
    ''' <summary>
    ''' Initial value matches the DefaultValue attribute string, so the designer treats this colour
    ''' as the default and does not serialise it.
    ''' </summary>
    Private m_FocusBackColor As Color = Color.FromArgb(244, 226, 189)

    <Description("行数を指定してください"), _
    DefaultValue(1), _
    Browsable(True)> _
    Public Property MaxRow() As Integer
        Get
            Return m_MaxRow
        End Get
        Set(ByVal value As Integer)
            ' Values below 1 are ignored and leave the row count as it was.
            If 1 > value Then
                ' 0行以下にはできない
                Return
            End If

            ' Outside the designer, a real change rebuilds every row through
            ' InitializeEditControls. The new rows are empty, and the next Text read rebuilds
            ' m_Text from them, so MaxRow should be set before Text. In the designer only the
            ' stored count changes.
            If m_MaxRow <> value Then
                m_MaxRow = value
                ' デザイン時はコントロールの初期化を行わない
                If Not Me.DesignMode Then
                    InitializeEditControls()
                End If
            End If
            ' AutoScrollの再描画処理
            Me.AutoScroll = Not Me.AutoScroll
            ' The two assignments leave AutoScroll at its old value, but each one goes through the
            ' AutoScroll override, which runs LayoutControls and Invalidate.
            Me.AutoScroll = Not Me.AutoScroll
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    DefaultValue(False), _
    Description("複数行に設定したテキストコントロールでTabキーを押したときに、次のコントロールへフォーカスを移動するのか、またはテキストコントロールにタブ文字を入力するのかを取得または設定します。")> _
    Public Overloads Property AcceptsTab() As Boolean
        Get
            Return m_EditPropertyHolder.AcceptsTab
        End Get
        Set(ByVal Value As Boolean)
            ' Pattern shared by the forwarded properties below: the value goes to
            ' m_EditPropertyHolder, which the getter reads and CopyEditControlProperty copies into
            ' rebuilt rows, and then to every existing row.
            m_EditPropertyHolder.AcceptsTab = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.AcceptsTab = Value
                End If
            Next
        End Set
    End Property

    <Browsable(True)> _
    Public Overrides Property AllowDrop() As Boolean
        Get
            ' The holder is Nothing only before this class's field initialisers have run, for
            ' example if a base constructor reads an overridden property; the base value is used
            ' then.
            If Not m_EditPropertyHolder Is Nothing Then
                Return m_EditPropertyHolder.AllowDrop
            Else
                Return MyBase.AllowDrop
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_EditPropertyHolder Is Nothing Then
                m_EditPropertyHolder.AllowDrop = Value
            End If
            If Not m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.AllowDrop = Value
                    End If
                Next
            End If
            MyBase.AllowDrop = Value
        End Set
    End Property

    <Browsable(True), _
    DefaultValue(GetType(AllowSpace), "Both"), _
    Description("入力可能なスペースの種類を取得または設定します。")> _
    Public Property AllowSpace() As AllowSpace
        Get
            Return m_EditPropertyHolder.AllowSpace
        End Get
        Set(ByVal Value As AllowSpace)
            m_EditPropertyHolder.AllowSpace = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.AllowSpace = Value
                End If
            Next
        End Set
    End Property

    <Browsable(True)> _
    Public Overrides Property Anchor() As AnchorStyles
        Get
            If Not Me.m_EditPropertyHolder Is Nothing Then
                ' Rows receive the same Anchor value, so anchoring applies to the rows inside the
                ' container as well as to the container inside its parent.
                Return m_EditPropertyHolder.Anchor
            Else
                Return MyBase.Anchor
            End If
        End Get
        Set(ByVal Value As AnchorStyles)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Me.m_EditPropertyHolder.Anchor = Value
            End If
            If Not m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.Anchor = Value
                    End If
                Next
            End If
            MyBase.Anchor = Value
        End Set
    End Property

    <Browsable(True)> _
    Public Overrides Property AutoScroll() As Boolean
        Get
            Return MyBase.AutoScroll
        End Get
        Set(ByVal Value As Boolean)
            ' Scrolling changes the width left for the rows, so they are re-laid out;
            ' LayoutControls narrows them when they are taller than the container.
            MyBase.AutoScroll = Value
            If Not m_EditControls Is Nothing Then
                LayoutControls()
            End If
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    DefaultValue(False), _
    Description("コントロールに割り当てられているフォントが変更されると、コントロールの高さが自動的に調整されるかどうかを示す値を取得または設定します。")> _
    Public Overloads Property AutoSize() As Boolean
        ' ※ここで辻褄を合わせたAutoSizeは機能していますが、
        ' 　右端で省略の表示が変更されるために、きれいに表示されません。
        ' 　この省略の動作をOFFにする方法を見つけなければ、
        ' 　実用にならないと思います。
        Get
            ' Reports IsAutoSize, the value last set here, not a value read back from the holder
            ' or the rows.
            AutoSize = IsAutoSize
        End Get
        Set(ByVal Value As Boolean)
            'ここでv1が動いてしまう。。。
            Me.m_EditPropertyHolder.AutoSize = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In Me.m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.AutoSize = Value
                End If
            Next
            ' Setting True resizes the height at once through AdjustSize; setting False leaves the
            ' current size as it is.
            Me.IsAutoSize = Value

            If Me.IsAutoSize Then
                Me.AdjustSize()
            End If
        End Set
    End Property
    <Browsable(True), _
    DefaultValue(GetType(Color), "Window")> _
    Public Overrides Property BackColor() As Color
        Get
            ' Returns the holder's colour. The setter colours the holder, the rows and the base,
            ' then Refresh repaints at once so the background OnPaint draws matches the rows.
            ' Enter, Leave, SetError and ClearError all change colours through this setter.
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Return Me.m_EditPropertyHolder.BackColor
            Else
                Return MyBase.BackColor
            End If
        End Get
        Set(ByVal Value As Color)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Me.m_EditPropertyHolder.BackColor = Value
            End If
            If Not m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.BackColor = Value
                    End If
                Next
            End If
            MyBase.BackColor = Value
            Me.Refresh()
        End Set
    End Property

    <Browsable(True)> _
    Public Overrides Property BackgroundImage() As Image
        Get
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Return m_EditPropertyHolder.BackgroundImage
            Else
                Return MyBase.BackgroundImage
            End If
        End Get
        Set(ByVal Value As Image)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                m_EditPropertyHolder.BackgroundImage = Value
            End If
            If Not m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.BackgroundImage = Value
                    End If
                Next
            End If
            MyBase.BackgroundImage = Value
        End Set
    End Property

    <Browsable(True), _
     DefaultValue(GetType(Color), "SteelBlue"), _
     Description("コントロールの境界線の色を取得または設定します。")> _
    Public Property SingleBorderColor() As Color
        Get
            Return m_SingleBorderColor
        End Get
        Set(ByVal Value As Color)
            ' Only OnPaint reads this, and only for FixedSingle borders.
            m_SingleBorderColor = Value
            Invalidate()
        End Set
    End Property
    <Browsable(True), _
    DefaultValue(GetType(System.Windows.Forms.BorderStyle), "FixedSingle"), _
    Description("コントロールの境界線の種類を取得または設定します。")> _
    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            ' BorderStyleChanged is raised before the new value is stored, so a handler that reads
            ' BorderStyle still sees the old style.
            If m_BorderStyle <> Value Then
                RaiseEvent BorderStyleChanged(EventArgs.Empty)
            End If
            m_BorderStyle = Value
            ' Layout runs on every set, even when the value is unchanged, because the border
            ' decides each row's offset and width.
            LayoutControls()
            Invalidate()
        End Set
    End Property

    <Browsable(True)> _
    Public Overrides Property ContextMenu() As ContextMenu
        Get
            ' The setter gives every existing row this menu in place of the one each row built
            ' itself. Rows created later by a MaxRow change do not get it, because
            ' CopyEditControlProperty does not copy ContextMenu.
            Return MyBase.ContextMenu
        End Get
        Set(ByVal Value As ContextMenu)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Me.m_EditPropertyHolder.ContextMenu = Value
            End If
            If Not Me.m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In Me.m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.ContextMenu = Value
                    End If
                Next
            End If
            MyBase.ContextMenu = Value
        End Set
    End Property

    <Browsable(True)> _
    Public Overrides Property Cursor() As Cursor
        Get
            Return m_EditPropertyHolder.Cursor
        End Get
        Set(ByVal Value As Cursor)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Me.m_EditPropertyHolder.Cursor = Value
            End If
            If Not m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In Me.m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.Cursor = Value
                    End If
                Next
            End If
            MyBase.Cursor = Value
        End Set
    End Property
    <Browsable(True), _
       DefaultValue(GetType(Color), "Control"), _
       Description("コントロールが無効の場合の背景色を取得または設定します。")> _
    Public Property DisabledBackColor() As Color
        Get
            Return m_EditPropertyHolder.DisabledBackColor
        End Get
        Set(ByVal Value As Color)
            m_EditPropertyHolder.DisabledBackColor = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.DisabledBackColor = Value
                End If
            Next
        End Set
    End Property

    <Browsable(True), _
    DefaultValue(GetType(Color), "GrayText"), _
    Description("コントロールが無効の場合の文字色を取得または設定します。")> _
    Public Property DisabledForeColor() As Color
        Get
            Return m_EditPropertyHolder.DisabledForeColor
        End Get
        Set(ByVal Value As Color)
            m_EditPropertyHolder.DisabledForeColor = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.DisabledForeColor = Value
                End If
            Next
        End Set
    End Property
    <Description("コントロールの編集モードを取得または設定します。"), _
    DefaultValue(GetType(EditMode), "Insert"), _
    Browsable(True)> _
    Public Property EditMode() As EditMode
        Get
            ' The container's KeyDown handler toggles this value on the Insert key; each set
            ' reaches every row.
            Return m_EditPropertyHolder.EditMode
        End Get
        Set(ByVal Value As EditMode)
            m_EditPropertyHolder.EditMode = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.EditMode = Value
                End If
            Next
        End Set
    End Property
    <Browsable(True), _
    DefaultValue(GetType(EllipsisMode), "None"), _
    Description("文字列がコントロールの幅よりも長いときに、省略文字を表示するかどうかを取得または設定します。")> _
    Public Property Ellipsis() As EllipsisMode
        Get
            Return m_EditPropertyHolder.Ellipsis
        End Get
        Set(ByVal Value As EllipsisMode)
            m_EditPropertyHolder.Ellipsis = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.Ellipsis = Value
                End If
            Next
        End Set
    End Property
    <Browsable(True)> _
    Public Shadows Property Enabled() As Boolean
        Get
            ' Declared Shadows rather than Overrides, as are ImeMode, TabStop and Visible below,
            ' so code that holds this control as a plain Control sets only the base value and the
            ' rows keep their own state.
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_EditPropertyHolder.Enabled = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.Enabled = Value
                End If
            Next
            MyBase.Enabled = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            ' True when any row holds focus; otherwise the container's own Focused value.
            If Not Me.m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In Me.m_EditControls
                    If Not editcontol Is Nothing Then
                        If editcontol.Focused Then
                            Return True
                        End If
                    End If
                Next
            End If
            Return MyBase.Focused
        End Get
    End Property

    <Browsable(True)> _
    Public Overrides Property Font() As Font
        Get
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Return m_EditPropertyHolder.Font
            Else
                Return MyBase.Font
            End If
        End Get
        Set(ByVal Value As Font)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Me.m_EditPropertyHolder.Font = Value
            End If
            If Not m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.Font = Value
                    End If
                Next
            End If
            ' Font changes alter the row height, so size and layout are recalculated before the
            ' base Font is set.
            Me.AdjustSize()
            Me.LayoutControls()
            MyBase.Font = Value
        End Set
    End Property

    <Browsable(True)> _
    Public Overrides Property ForeColor() As Color
        Get
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Return Me.m_EditPropertyHolder.ForeColor
            Else
                Return MyBase.ForeColor
            End If
        End Get
        Set(ByVal Value As Color)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Me.m_EditPropertyHolder.ForeColor = Value
            End If
            If Not Me.m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In Me.m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.ForeColor = Value
                    End If
                Next
            End If
            MyBase.ForeColor = Value
        End Set
    End Property

    <DefaultValue(False), _
    Description("コントロールがフォーカスを受け取ったときに、テキストを選択するかどうかを取得または設定します。")> _
    Public Property HighlightText() As Boolean
        Get
            Return m_EditPropertyHolder.HighlightText
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.HighlightText = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.HighlightText = Value
                End If
            Next
        End Set
    End Property
    <Browsable(True)> _
    Public Shadows Property ImeMode() As ImeMode
        Get
            Return MyBase.ImeMode
        End Get
        Set(ByVal Value As ImeMode)
            ' ImeModeChangingByMultiLintText is set around each row's assignment so that the row's
            ' ImeModeChanged handler stays silent. Otherwise it would raise ImeModeChangeEvent,
            ' and ChangeImeModeAll would set ImeMode on every row again from inside this loop.
            Me.m_EditPropertyHolder.ImeMode = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In Me.m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.ImeModeChangingByMultiLintText = True
                    editcontol.ImeMode = Value
                    editcontol.ImeModeChangingByMultiLintText = False
                End If
            Next
            MyBase.ImeMode = Value
        End Set
    End Property

    <Browsable(True), _
     DefaultValue(GetType(ImeSentenceMode), "Normal"), _
     Description("IMEの変換状態を取得または設定します。")> _
    Public Property ImeSentenceMode() As ImeSentenceMode
        Get
            ' The sentence mode is read from the holder through the Ime helper, and each row is
            ' given the same mode.
            Return m_Ime.GetImeSentenceMode(m_EditPropertyHolder)
        End Get
        Set(ByVal Value As ImeSentenceMode)
            m_Ime.SetImeSentenceMode(m_EditPropertyHolder, Value)
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    m_Ime.SetImeSentenceMode(editcontol, Value)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' 指定した行のテキストを取得または設定します。
    ''' </summary>
    ''' <param name="index">行のインデックス</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Property Item(ByVal index As Integer) As String
        Get
            ' Returns the text of one row without its break; an index past the last row gives
            ' Nothing.
            If MaxRow - 1 >= index Then
                Return m_EditControls(index).Text
            End If
            Return Nothing
        End Get
        Set(ByVal value As String)
            ' Writes one row so that it reads as that line of the text. Earlier rows that are
            ' empty and have no break get a break, and so does the row before each of them, and
            ' the row just above the target gets a break. Example: MaxRow 3, all rows empty,
            ' Item(2) = 'x': row 0 is empty, so it gets a break; row 1 is index - 1, so it gets a
            ' break; row 2 becomes 'x', and m_Text becomes CrLf, CrLf, 'x'.
            If MaxRow - 1 < index Then
                Return
            End If
            For i As Integer = 0 To index - 1
                If i = index - 1 Then
                    If 0 <= i Then
                        m_EditControls(i).HasCrLf = True
                    End If
                ElseIf m_EditControls(i).Text = "" AndAlso Not m_EditControls(i).HasCrLf Then
                    If 0 < i Then
                        m_EditControls(i - 1).HasCrLf = True
                    End If
                    m_EditControls(i).HasCrLf = True
                End If
            Next
            m_EditControls(index).Text = value
            ' When a following row holds text or a break, this row needs its own break so that the
            ' later row still starts a new line.
            If index + 1 <= MaxRow - 1 AndAlso (m_EditControls(index + 1).Text <> "" Or m_EditControls(index + 1).HasCrLf) Then
                m_EditControls(index).HasCrLf = True
            End If
            ' ReflectView lays the joined text out again, so a value longer than one row wraps
            ' into later rows and can push them down.
            ReflectText()
            ReflectView()
        End Set
    End Property

    <DefaultValue(24), _
    Description("１行に入力できる最大文字数を取得または設定します。"), _
    Browsable(True)> _
    Public Property MaxLength() As Integer
        Get
            ' Per-row limit compared with the row's Shift_JIS byte count in CheckWordwrap; a row
            ' that goes past it pushes the rest to the next row. CalculateControlSize also
            ' measures this many '0' characters for the row width.
            Return m_EditPropertyHolder.MaxLength
        End Get
        Set(ByVal Value As Integer)
            m_EditPropertyHolder.MaxLength = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In Me.m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.MaxLength = Value
                End If
            Next
        End Set
    End Property


    <Description("コントロールが作成されてから、またはコントロールが最後に設定されてから、ユーザーがテキストコントロールを変更したかどうかを示す値を取得または設定します。"), _
    DefaultValue(False), _
    Browsable(True)> _
    Public Property Modified() As Boolean
        Get
            ' True when any row is modified; the result is also written to the holder, so the
            ' holder stays in step with the rows.
            Dim editcontol As SingleLineTextBox
            For Each editcontol In Me.m_EditControls
                If Not editcontol Is Nothing Then
                    If editcontol.Modified Then
                        m_EditPropertyHolder.Modified = True
                        Return True
                    End If
                End If
            Next
            m_EditPropertyHolder.Modified = False
            Return m_EditPropertyHolder.Modified
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.Modified = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.Modified = Value
                End If
            Next
        End Set
    End Property
    <Description("オーバーフローチップを表示するかどうかを取得または設定します。"), _
    DefaultValue(False), _
    Browsable(True)> _
    Public Property OverflowTip() As Boolean
        Get
            Return m_EditPropertyHolder.OverflowTip
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.OverflowTip = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.OverflowTip = Value
                End If
            Next
        End Set
    End Property
    <Description("現在の編集モードが上書きに設定されているかどうかを取得します。"), _
    Browsable(False)> _
    Public ReadOnly Property OverWrite() As Boolean
        Get
            ' True as soon as any row reports overwrite mode; rows that do not are ignored.
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    If editcontol.OverWrite Then
                        Return editcontol.OverWrite
                    End If
                End If
            Next
            Return False
        End Get
    End Property
    <Description("パスワードの文字の代わりに表示するプレースホルダ文字を取得または設定します。"), _
    Browsable(True), _
    DefaultValue(GetType(Char), "")> _
    Public Property PasswordChar() As Char
        Get
            Return m_EditPropertyHolder.PasswordChar
        End Get
        Set(ByVal Value As Char)
            m_EditPropertyHolder.PasswordChar = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.PasswordChar = Value
                End If
            Next
        End Set
    End Property
    <Description("テキストコントロールに最適な高さを取得します。"), _
    Browsable(False)> _
    Public ReadOnly Property PreferredHeight() As Integer
        Get
            ' Height of the first row that reports a non-zero preferred height, not the height of
            ' all rows together; 0 when none does.
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    If editcontol.PreferredHeight <> 0 Then
                        Return editcontol.PreferredHeight
                    End If
                End If
            Next
            Return 0
        End Get
    End Property
    <DefaultValue(False), _
    Description("コントロールを読み込み専用モードにするかどうかを取得または設定します。"), _
    Browsable(True)> _
    Public Property [ReadOnly]() As Boolean
        Get
            ' Clear also reads this value and does nothing on a read-only control, and each row's
            ' OnKeyUp skips its cross-row editing while the row is read-only.
            Return m_EditPropertyHolder.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.ReadOnly = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.ReadOnly = Value
                End If
            Next
            Invalidate()
        End Set
    End Property
    <Browsable(True)> _
    Public Overrides Property RightToLeft() As RightToLeft
        Get
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Return m_EditPropertyHolder.RightToLeft
            Else
                Return MyBase.RightToLeft
            End If
        End Get
        Set(ByVal Value As RightToLeft)
            If Not Me.m_EditPropertyHolder Is Nothing Then
                Me.m_EditPropertyHolder.RightToLeft = Value
            End If
            If Not m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.RightToLeft = Value
                    End If
                Next
            End If
            MyBase.RightToLeft = Value
        End Set
    End Property
    <Description("ショートカットキーの動作を定義するShortcutCollectionオブジェクトを参照します。"), _
    Browsable(False)> _
    Public Property Shortcuts() As ShortcutCollection
        Get
            Return m_EditPropertyHolder.Shortcuts
        End Get
        Set(ByVal Value As ShortcutCollection)
            m_EditPropertyHolder.Shortcuts = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.Shortcuts = Value
                End If
            Next
        End Set
    End Property
    <Browsable(True)> _
    Public Shadows Property TabStop() As Boolean
        Get
            Return Me.m_EditPropertyHolder.TabStop
        End Get

        Set(ByVal value As Boolean)
            ' InitializeEditControls gives TabStop only to row 0, so only that row is updated here
            ' and tabbing into the control always lands on the first row.
            Me.m_EditPropertyHolder.TabStop = value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.TabStop = value
                    '一行目のコントロールのTabStopのみを変更する
                    Exit For
                End If
            Next
            MyBase.TabStop = value
        End Set

    End Property
    <Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            ' Always rebuilt from the rows, so a read reflects what the rows hold now. When the
            ' rows could not hold everything that was written, for example when text overflowed
            ' past the last row, the value read back is shorter than the value written.
            If Not Me.m_EditControls Is Nothing Then
                ReflectText()
            End If
            Return Me.m_Text
        End Get
        Set(ByVal Value As String)
            ' The string is stored as given and laid out into the rows; lines longer than a row
            ' wrap into the following rows.
            Me.m_Text = Value
            If Not m_EditControls Is Nothing Then
                ReflectView()
            End If
        End Set
    End Property
    <Description("コントロールのテキストの長さを取得します。"), _
    Browsable(False)> _
    Public ReadOnly Property TextLength() As Integer
        Get
            ' Rebuilds m_Text first, so the count includes the CrLf pairs added for row breaks.
            ReflectText()
            Return Me.m_Text.Length
        End Get
    End Property
    <Description("バルーンチップに表示する内容を取得または設定します。"), _
    Browsable(True)> _
    Public Property TipInfo() As TipInfo
        Get
            ' Enter shows the tip only when its Caption is not empty. SetError(caption, text)
            ' replaces this object, and ClearError puts the saved one back.
            Return m_EditPropertyHolder.TipInfo
        End Get
        Set(ByVal Value As TipInfo)
            m_EditPropertyHolder.TipInfo = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.TipInfo = Value
                End If
            Next
        End Set
    End Property
    <Browsable(True)> _
    Public Shadows Property Visible() As Boolean
        Get
            Return m_EditPropertyHolder.Visible
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.Visible = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.Visible = Value
                End If
            Next
            MyBase.Visible = Value
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
        Get
            ' Set only by SetError and cleared only by ClearError.
            Return m_IsError
        End Get
    End Property
    <Browsable(True)> _
    Protected Property OverWriteMenuEnabled() As Boolean
        Get
            Return Me.m_OverWriteMenuEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Shows or hides each row's overwrite item and its separator together. Rows without
            ' these items, before AddOverWriteContextMenu has run, are skipped, and the value is
            ' not applied again when the rows are rebuilt.
            If Not Me.m_EditControls Is Nothing Then
                Dim editcontol As SingleLineTextBox
                For Each editcontol In Me.m_EditControls
                    If Not editcontol Is Nothing Then
                        If Not editcontol.OverWriteMenu Is Nothing Then
                            editcontol.OverWriteMenu.Enabled = Value
                            editcontol.OverWriteMenu.Visible = Value
                            editcontol.Hyphen.Visible = Value
                        End If
                    End If
                Next
            End If
            m_OverWriteMenuEnabled = Value
        End Set
    End Property
    Private m_OverWriteMenuEnabled As Boolean = False

    ''' <summary>
    ''' コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse"), _
    Category("Jalnorex"), _
    DefaultValue(False)> _
    Public Property MenuLeftEnabled() As Boolean
        Get
            ' Each row's constructor starts its alignment items disabled, so this and the three
            ' similar properties below are what make the items usable.
            Return m_EditPropertyHolder.MenuLeftEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.MenuLeftEnabled = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.MenuLeftEnabled = Value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse"), _
    Category("Jalnorex"), _
    DefaultValue(False)> _
    Public Property MenuRightEnabled() As Boolean
        Get
            Return m_EditPropertyHolder.MenuRightEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.MenuRightEnabled = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.MenuRightEnabled = Value
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse"), _
    Category("Jalnorex"), _
     DefaultValue(False)> _
    Public Property MenuCenterEnabled() As Boolean
        Get
            Return m_EditPropertyHolder.MenuCenterEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.MenuCenterEnabled = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.MenuCenterEnabled = Value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' コンテキスト均等割りを使用する場合はTrue、使用しない場合はFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("コンテキスト均等割りを使用する場合はTrue、使用しない場合はFalse"), _
    Category("Jalnorex"), _
    DefaultValue(False)> _
    Public Property MenuEqualizeEnabled() As Boolean
        Get
            Return m_EditPropertyHolder.MenuEqualizeEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.MenuEqualizeEnabled = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.MenuEqualizeEnabled = Value
                End If
            Next
        End Set
    End Property
    Private m_MenuLeftEnabled As Boolean = False
    Private m_MenuRightEnabled As Boolean = False
    Private m_MenuCenterEnabled As Boolean = False
    Private m_MenuEqualizeEnabled As Boolean = False

    ''' <summary>
    ''' True...スペース埋めによる、右寄せ・中央揃えを行う。
    ''' False...TextAlignによる、右寄せ・中央揃えを行う。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("True...スペース埋めによる、右寄せ・中央揃えを行う。" & vbCrLf & _
                 "False...TextAlignによる、右寄せ・中央揃えを行う。"), _
    Category("Jalnorex"), _
    DefaultValue(False)> _
    Public Property IsSpaceAlign() As Boolean
        Get
            ' A row's own setter trims the text when padding is turned off and then applies the
            ' alignment again through SetText2.
            Return m_EditPropertyHolder.IsSpaceAlign
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.IsSpaceAlign = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.IsSpaceAlign = Value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' スペース埋めによる右寄せ・中央揃えのメニューチェック状態制御
    '''  コントロールがフォーカスを失った段階でクリアする場合True。
    '''  チェックをクリアしない場合False。。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("スペース埋めによる右寄せ・中央揃えのメニューチェック状態制御" & vbCrLf & _
                  "コントロールがフォーカスを失った段階でクリアする場合True。" & vbCrLf & _
                  "チェックをクリアしない場合False。。"), _
    Category("Jalnorex"), _
    DefaultValue(True)> _
    Public Property IsSpaceAlignCheckClear() As Boolean
        Get
            ' Read by OnValidated: a row that has both IsSpaceAlign and this setting loses its
            ' alignment setting after validation but keeps its text.
            Return m_EditPropertyHolder.IsSpaceAlignCheckClear
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.IsSpaceAlignCheckClear = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.IsSpaceAlignCheckClear = Value
                End If
            Next
        End Set
    End Property
    <DefaultValue(GetType(AlignHorizontal), "NotSet"), _
    Category("Jalnorex"), _
    Description("テキストの水平方向の位置を取得、又は設定します。")> _
    Public Property TextHAlign() As AlignHorizontal
        Get
            Return m_EditPropertyHolder.TextHAlign
        End Get
        Set(ByVal Value As AlignHorizontal)
            ' On a row, setting an alignment also turns IsEqualizeText off, so this property and
            ' IsEqualizeText override each other in the order they are set.
            m_EditPropertyHolder.TextHAlign = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.TextHAlign = Value
                End If
            Next
        End Set
    End Property

    <DefaultValue(False), _
    Category("Jalnorex"), _
    Description("均等割りを使用するか。")> _
    Public Property IsEqualizeText() As Boolean
        Get
            Return m_EditPropertyHolder.IsEqualizeText
        End Get
        Set(ByVal Value As Boolean)
            m_EditPropertyHolder.IsEqualizeText = Value
            Dim editcontol As SingleLineTextBox
            For Each editcontol In m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.IsEqualizeText = Value
                End If
            Next
        End Set
    End Property


    ''' <summary>
    ''' DBから値を取得する場合に使用する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("DBから値を取得する場合に使用する"), _
    Category("Jalnorex")> _
    Public Property DBValue() As Object
        Get
            ' An empty or Nothing text maps to DBNull.Value, so an empty control and a database
            ' null round-trip; the setter turns DBNull back into an empty text and converts other
            ' values with CStr.
            If Text = "" Or Text Is Nothing Then
                Return DBNull.Value
            Else
                Return Text
            End If
        End Get
        Set(ByVal value As Object)
            If TypeOf value Is DBNull Then
                Text = ""
            Else
                Text = CStr(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property and the four after it (AutoConvert, Format, HideSelection, IntegralHeight)
    ''' only keep a private value. They are hidden from the designer and described as not to be
    ''' used, and rows take the settings of the same name from the holder instead.
    ''' </summary>
    <DefaultValue(False), _
    Browsable(False), _
    Description("使用禁止")> _
    Public Property AcceptsReturn() As Boolean
        Get
            Return m_AcceptsReturn
        End Get
        Set(ByVal Value As Boolean)
            m_AcceptsReturn = Value
        End Set
    End Property
    Private m_AcceptsReturn As Boolean = False

    <DefaultValue(True), _
    Browsable(False), _
    Description("使用禁止")> _
    Public Property AutoConvert() As Boolean
        Get
            Return m_AutoConvert
        End Get
        Set(ByVal Value As Boolean)
            m_AutoConvert = Value
        End Set
    End Property
    Private m_AutoConvert As Boolean = True
    <DefaultValue(""), _
    Browsable(False), _
    Description("使用禁止")> _
    Public Property Format() As String
        Get
            Return m_Format
        End Get
        Set(ByVal Value As String)
            m_Format = Value
        End Set
    End Property
    Private m_Format As String = ""

    <DefaultValue(True), _
    Browsable(False), _
    Description("使用禁止")> _
    Public Property HideSelection() As Boolean
        Get
            Return m_HideSelection
        End Get
        Set(ByVal Value As Boolean)
            m_HideSelection = Value
        End Set
    End Property
    Private m_HideSelection As Boolean = True

    <DefaultValue(False), _
    Browsable(False), _
    Description("使用禁止")> _
    Public Property IntegralHeight() As Boolean
        Get
            Return m_IntegralHeight
        End Get
        Set(ByVal Value As Boolean)
            m_IntegralHeight = Value
        End Set
    End Property
    Private m_IntegralHeight As Boolean = False
#End Region
#End Region

#Region "エラー・ヘルプ関連処理"
    ''' <summary>
    ''' エラーが表示されていない前提で行う。
    ''' </summary>
    ''' <remarks>
    ''' エラー関連の情報を保持する
    ''' </remarks>
    <Browsable(False), _
    EditorBrowsable(EditorBrowsableState.Never)> _
    Public Class HoldColorsInfo

        ''' <summary>
        ''' Each property below reads and writes the parent's fields directly, so changes made
        ''' through this wrapper affect the parent's Enter, Leave and error handling.
        ''' </summary>
        Private parent As JalnorexMultiLineTextBox

        Public Sub New(ByVal parent As JalnorexMultiLineTextBox)
            Me.parent = parent

        End Sub

        Public Property HoldForColor() As Color
            Get
                Return Me.parent.holdForeColor
            End Get
            Set(ByVal Value As Color)
                Me.parent.holdForeColor = Value
            End Set
        End Property

        Public Property HoldBackColor() As Color
            Get
                Return Me.parent.holdBackColor
            End Get
            Set(ByVal Value As Color)
                Me.parent.holdBackColor = Value
            End Set
        End Property

        Public Property HoldErrForeColor() As Color
            Get
                Return Me.parent.holdErrForeColor
            End Get
            Set(ByVal Value As Color)
                Me.parent.holdErrForeColor = Value
            End Set
        End Property

        Public Property HoldErrBackColor() As Color
            Get
                Return Me.parent.holdErrBackColor
            End Get
            Set(ByVal Value As Color)
                Me.parent.holdErrBackColor = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' コントロールがエラー状態であればエラーを解除する。
    ''' </summary>
    ''' <remarks>
    ''' 保持したフォーカス・バックカラー、そしてバルーンチップを元に戻す。
    ''' </remarks>
    Public Sub ClearError() Implements IJalnorexErrorControl.ClearError
        ' Undoes SetError according to focus. While active, the saved pre-error colours go back
        ' into the hold pair, so the focus colours stay on screen and Leave restores the right
        ' ones; otherwise they are applied to the live colours at once.
        If IsError Then
            If Me.IsActived Then
                ' エラー解除後にフォーカスを持つだろう場合
                Me.holdForeColor = Me.holdErrForeColor
                Me.holdBackColor = Me.holdErrBackColor
            Else
                ' エラー解除後にフォーカスを持たないだろう場合
                Me.ForeColor = Me.holdErrForeColor
                Me.BackColor = Me.holdErrBackColor
            End If
            ' The tip saved by SetError comes back, removing any error caption.
            Me.TipInfo = Me.holdErrTipInfo
            Me.m_IsError = False
        End If
    End Sub

    ''' <summary>
    ''' コントロールがエラー状態でなければエラーを表示する。
    ''' </summary>
    ''' <remarks>
    ''' フォーカス・バックカラーを保持しエラーの色へ変更する。
    ''' </remarks>
    Public Overloads Sub SetError() Implements IJalnorexErrorControl.SetError
        ' Does nothing when the control is already in error, so the colours saved by the first
        ' call are never replaced by the error colours.
        If Not Me.IsError Then
            If Me.IsActived Then
                ' フォーカスを持つ時のエラー表示
                Me.holdErrForeColor = Me.holdForeColor
                Me.holdErrBackColor = Me.holdBackColor
                Me.holdForeColor = System.Drawing.Color.White
                Me.holdBackColor = System.Drawing.Color.FromArgb(255, 48, 48)
            Else
                ' フォーカスを持たない時のエラー表示
                Me.holdErrForeColor = Me.ForeColor
                Me.holdErrBackColor = Me.BackColor
                Me.ForeColor = System.Drawing.Color.White
                Me.BackColor = System.Drawing.Color.FromArgb(255, 48, 48)
            End If
            Me.holdErrTipInfo = New GrapeCity.Win.Input.TipInfo
            Me.holdErrTipInfo = Me.TipInfo
            Me.m_IsError = True
        End If
    End Sub

    ''' <summary>
    ''' タイトル、本文、そしてアイコン指定でエラーメッセージを作成する
    ''' </summary>
    ''' <param name="ErrorCaption"></param>
    ''' <param name="ErrorText"></param>
    ''' <remarks>
    ''' ErrBackColor,ErrForeColorの初期値は、PlumRed,White
    ''' </remarks>
    Public Overloads Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) Implements IJalnorexErrorControl.SetError

        ' The plain SetError runs first, so the current TipInfo is saved before it is replaced.
        ' With an empty caption only the colours change and the existing tip stays; otherwise a
        ' new tip with a fixed IconType value is shown.
        Me.SetError()
        If ErrorCaption <> "" Then
            Me.TipInfo = New GrapeCity.Win.Input.TipInfo
            Me.TipInfo.Caption = ErrorCaption
            Me.TipInfo.Text = ErrorText
            Me.TipInfo.Icon = CType(4, GrapeCity.Win.Input.IconType)
        End If
    End Sub

    Public Overloads Sub SetHelpControl(ByVal HelpControl As Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Passing Nothing returns to showing this control's own item help.
        Me.m_HelpControl = HelpControl
    End Sub

    Public Overloads Function GetHelpControl() As Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return Me.m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Skips when HelpController already reports item-help mode; otherwise it saves the current
        ' cursor in holdCursor so ClearHelpCursor can put it back.
        If HelpController.Instance.IsItemHelp Then
            Return
        End If
        Me.holdCursor = Me.Cursor
        Me.Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Restores holdCursor only while HelpController reports item-help mode; otherwise the
        ' cursor is left as it is.
        If Not HelpController.Instance.IsItemHelp Then
            Return
        End If
        Me.Cursor = Me.holdCursor
    End Sub
#End Region

#Region "内部コントロール初期化処理"
    ''' <summary>
    ''' Rebuilds all rows from scratch. It removes and disposes the existing rows and their own
    ''' menus (but not a menu that is the container's), resizes the array to MaxRow, creates rows
    ''' with FieldId equal to their index, and attaches their events to the container. It then
    ''' applies fixed row settings, copies the holder's settings and adds each row to Controls. Each
    ''' row stays between BeginInit and EndInit from creation until it has been added.
    ''' </summary>
    Private Sub InitializeEditControls()
        Me.SuspendLayout()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In m_EditControls
            If Not editcontol Is Nothing Then
                Me.Controls.Remove(editcontol)
                If Not editcontol.ContextMenu Is Nothing AndAlso Not editcontol.ContextMenu Is MyBase.ContextMenu Then
                    editcontol.ContextMenu.Dispose()
                End If
                editcontol.Dispose()
            End If
        Next
        ' ReDim Preserve keeps references to the disposed rows in the lower slots, but the loop
        ' below overwrites every slot with a new row.
        ReDim Preserve m_EditControls(m_MaxRow - 1)

        Dim row As Integer
        For row = 0 To Me.m_MaxRow - 1
            m_EditControls(row) = New SingleLineTextBox
            ' FieldId links each row's events back to its slot; every handler in the container
            ' indexes m_EditControls with it.
            m_EditControls(row).FieldId = row
            AddHandler m_EditControls(row).CedeFocusEvent, AddressOf OnCedeFocus
            AddHandler m_EditControls(row).DispatchStringEvent, AddressOf OnDispatchString
            AddHandler m_EditControls(row).DeleteEdgeEvent, AddressOf OnDeleteEdge
            AddHandler m_EditControls(row).TextChangedEvent, AddressOf OnTextChangedChild

            ' Standard row events go to the container's private wrappers, which call the base On
            ' methods, so subscribers to the container see them.
            AddHandler m_EditControls(row).Click, AddressOf OnClick
            AddHandler m_EditControls(row).DoubleClick, AddressOf OnDoubleClick
            AddHandler m_EditControls(row).DragDrop, AddressOf OnDragDrop
            AddHandler m_EditControls(row).DragEnter, AddressOf OnDragEnter
            AddHandler m_EditControls(row).DragLeave, AddressOf OnDragLeave
            AddHandler m_EditControls(row).DragOver, AddressOf OnDragOver
            AddHandler m_EditControls(row).EditStatusChanged, AddressOf OnEditStatusChanged
            AddHandler m_EditControls(row).GotFocus, AddressOf OnGotFocus
            AddHandler m_EditControls(row).HelpRequested, AddressOf OnHelpRequested
            AddHandler m_EditControls(row).InvalidInput, AddressOf OnInvalidInput
            AddHandler m_EditControls(row).KeyDown, AddressOf OnKeyDown
            AddHandler m_EditControls(row).KeyExit, AddressOf OnKeyExit
            AddHandler m_EditControls(row).KeyPress, AddressOf OnKeyPress
            AddHandler m_EditControls(row).KeyUp, AddressOf OnKeyUp
            AddHandler m_EditControls(row).LostFocus, AddressOf OnLostFocus
            AddHandler m_EditControls(row).ModifiedChanged, AddressOf OnModifiedChanged
            AddHandler m_EditControls(row).MouseDown, AddressOf OnMouseDown
            AddHandler m_EditControls(row).MouseEnter, AddressOf OnMouseEnter
            AddHandler m_EditControls(row).MouseHover, AddressOf OnMouseHover
            AddHandler m_EditControls(row).MouseLeave, AddressOf OnMouseLeave
            AddHandler m_EditControls(row).MouseMove, AddressOf OnMouseMove
            AddHandler m_EditControls(row).MouseUp, AddressOf OnMouseUp
            AddHandler m_EditControls(row).MouseWheel, AddressOf OnMouseWheel
            AddHandler m_EditControls(row).QueryContinueDrag, AddressOf OnQueryContinueDrag
            AddHandler m_EditControls(row).TextChanged, AddressOf OnTextChanged

            ' Friend events that make the rows behave as one control: Enter leaving, clicks below
            ' the text, the overwrite item and the row mouse events.
            AddHandler m_EditControls(row).OnKeyDownEvent, AddressOf OnKeyDownChild
            AddHandler m_EditControls(row).ClickEvent, AddressOf OnClickChild
            AddHandler m_EditControls(row).OverWriteMenuClick, AddressOf OnOverWriteMenuClick

            AddHandler m_EditControls(row).OnMouseDownEvent, AddressOf OnMouseDown
            AddHandler m_EditControls(row).OnClickEvent, AddressOf OnClick

            AddHandler m_EditControls(row).ImeModeChangeEvent, AddressOf ChangeImeModeAll

            ' The alignment items of every row go to container handlers that apply the choice to
            ' all rows.
            AddHandler m_EditControls(row).LeftMenu.Click, AddressOf LeftMenu_Click
            AddHandler m_EditControls(row).RightMenu.Click, AddressOf RightMenu_Click
            AddHandler m_EditControls(row).CenterMenu.Click, AddressOf CenterMenu_Click
            AddHandler m_EditControls(row).EqualizeMenu.Click, AddressOf EqualizeMenu_Click


            ' TextChanging is forwarded from row 0 only.
            If row = 0 Then
                AddHandler m_EditControls(row).TextChanging, AddressOf OnTextChanging
            End If

            AddHandler m_EditControls(row).TipClosed, AddressOf OnTipClosed
            CType(m_EditControls(row), System.ComponentModel.ISupportInitialize).BeginInit()
        Next

        ' Removing before adding keeps exactly one subscription to each holder event however often
        ' rows are rebuilt; RemoveHandler with a handler that is not attached does nothing.
        RemoveHandler m_EditPropertyHolder.AcceptsTabChanged, AddressOf OnAcceptsTabChanged
        RemoveHandler m_EditPropertyHolder.AutoSizeChanged, AddressOf OnAutoSizeChanged
        RemoveHandler m_EditPropertyHolder.BackColorChanged, AddressOf OnBackColorChanged
        RemoveHandler m_EditPropertyHolder.FontChanged, AddressOf OnFontChanged
        RemoveHandler m_EditPropertyHolder.ForeColorChanged, AddressOf OnForeColorChanged
        RemoveHandler m_EditPropertyHolder.HideSelectionChanged, AddressOf OnHideSelectionChanged
        RemoveHandler m_EditPropertyHolder.ReadOnlyChanged, AddressOf OnReadOnlyChanged
        RemoveHandler m_EditPropertyHolder.RightToLeftChanged, AddressOf OnRightToLeftChanged

        AddHandler m_EditPropertyHolder.AcceptsTabChanged, AddressOf OnAcceptsTabChanged
        AddHandler m_EditPropertyHolder.AutoSizeChanged, AddressOf OnAutoSizeChanged

        AddHandler m_EditPropertyHolder.BackColorChanged, AddressOf OnBackColorChanged
        AddHandler m_EditPropertyHolder.FontChanged, AddressOf OnFontChanged
        AddHandler m_EditPropertyHolder.ForeColorChanged, AddressOf OnForeColorChanged

        AddHandler m_EditPropertyHolder.HideSelectionChanged, AddressOf OnHideSelectionChanged
        AddHandler m_EditPropertyHolder.ReadOnlyChanged, AddressOf OnReadOnlyChanged
        AddHandler m_EditPropertyHolder.RightToLeftChanged, AddressOf OnRightToLeftChanged


        For row = 0 To Me.m_MaxRow - 1
            Me.m_EditControls(row).Name = "Edit" + (row + 1).ToString
            ' All rows share TabIndex 1, and only row 0 has TabStop, so the container has a single
            ' tab stop.
            m_EditControls(row).TabIndex = 1
            m_EditControls(row).Text = ""
            m_EditControls(row).BorderStyle = System.Windows.Forms.BorderStyle.None
            m_EditControls(row).AutoSize = True
            m_EditControls(row).LengthAsByte = True
            '一行目だけフォーカスを取得できるようにする
            If row = 0 Then
                m_EditControls(row).TabStop = True
            Else
                m_EditControls(row).TabStop = False
            End If
            '最終行にIsLastRowをTrueにする
            If row = m_MaxRow - 1 Then
                ' Only the last row has IsLastRow; its OnKeyUp refuses Ctrl+Enter breaks because
                ' there is no row below to take the rest.
                m_EditControls(row).IsLastRow = True
            Else
                m_EditControls(row).IsLastRow = False
            End If
            ' The fixed settings above (name, border, AutoSize, LengthAsByte, TabStop, IsLastRow)
            ' are not among the copied ones, so every row keeps them.
            CopyEditControlProperty(m_EditControls(row))
            Me.Controls.Add(m_EditControls(row))
            CType(m_EditControls(row), System.ComponentModel.ISupportInitialize).EndInit()
        Next

        ' 以下 レイアウト初期化後のメニュー初期化処理

        If AddOverWriteMenu Then
            ' The overwrite items are added again only if they existed before the rebuild, and
            ' only after the new rows exist.
            AddOverWriteContextMenu()
            If Me.IsOverWriteMenuChecked Then
                OnOverWriteMenuClick(True)
            End If
        End If
        Me.ResumeLayout(False)
        ' ResumeLayout(False) does not lay anything out itself, so the rows get their positions
        ' and widths here.
        LayoutControls()

    End Sub

    ''' <summary>
    ''' Single place where a new row takes its settings from the holder. A new forwarded property
    ''' needs a line here as well as its setter loop, or rows rebuilt by a MaxRow change lose it.
    ''' The IME sentence mode is read and set through m_Ime.
    ''' </summary>
    Private Sub CopyEditControlProperty(ByVal EditControls As SingleLineTextBox)

        EditControls.AcceptsReturn = Me.m_EditPropertyHolder.AcceptsReturn '(Y)
        EditControls.AcceptsTab = Me.m_EditPropertyHolder.AcceptsTab '(Y)
        EditControls.AllowDrop = Me.m_EditPropertyHolder.AllowDrop '(Y)
        EditControls.AllowSpace = Me.m_EditPropertyHolder.AllowSpace '(Y)
        EditControls.Anchor = Me.m_EditPropertyHolder.Anchor '(Y)
        EditControls.AutoConvert = Me.m_EditPropertyHolder.AutoConvert '(Y)
        EditControls.BackColor = Me.m_EditPropertyHolder.BackColor '(Y)
        EditControls.BackgroundImage = Me.m_EditPropertyHolder.BackgroundImage '(Y)
        EditControls.Cursor = Me.m_EditPropertyHolder.Cursor '(Y)
        EditControls.DisabledBackColor = Me.m_EditPropertyHolder.DisabledBackColor '(Y)
        EditControls.DisabledForeColor = Me.m_EditPropertyHolder.DisabledForeColor '(Y)
        EditControls.EditMode = Me.m_EditPropertyHolder.EditMode '(Y)
        EditControls.Ellipsis = Me.m_EditPropertyHolder.Ellipsis '(Y)
        EditControls.Enabled = Me.m_EditPropertyHolder.Enabled '(Y)
        EditControls.Font = Me.m_EditPropertyHolder.Font '(Y)
        EditControls.ForeColor = Me.m_EditPropertyHolder.ForeColor '(Y)
        EditControls.Format = Me.m_EditPropertyHolder.Format '(Y)
        EditControls.HideSelection = Me.m_EditPropertyHolder.HideSelection '(Y)
        EditControls.HighlightText = Me.m_EditPropertyHolder.HighlightText '(Y)
        EditControls.ReadOnly = Me.m_EditPropertyHolder.ReadOnly '(Y)
        EditControls.ImeMode = Me.m_EditPropertyHolder.ImeMode '(Y)
        Me.m_Ime.SetImeSentenceMode(EditControls, Me.m_Ime.GetImeSentenceMode(m_EditPropertyHolder)) '(Y)
        EditControls.IntegralHeight = Me.m_EditPropertyHolder.IntegralHeight '(Y)
        EditControls.IsAccessible = Me.m_EditPropertyHolder.IsAccessible '(Y)
        EditControls.MaxLength = Me.m_EditPropertyHolder.MaxLength '(Y)
        EditControls.Modified = Me.m_EditPropertyHolder.Modified '(Y)
        EditControls.OverflowTip = Me.m_EditPropertyHolder.OverflowTip '(Y)
        EditControls.PasswordChar = Me.m_EditPropertyHolder.PasswordChar '(Y)
        EditControls.RightToLeft = Me.m_EditPropertyHolder.RightToLeft '(Y)
        EditControls.Shortcuts = Me.m_EditPropertyHolder.Shortcuts '(Y)
        EditControls.ShowContextMenu = Me.m_EditPropertyHolder.ShowContextMenu '(Y)
        ' Rows copy the holder's border colour, not the container's SingleBorderColor.
        EditControls.SingleBorderColor = Me.m_EditPropertyHolder.SingleBorderColor
        EditControls.TipInfo = Me.m_EditPropertyHolder.TipInfo
        EditControls.Visible = Me.m_EditPropertyHolder.Visible '(Y)

        EditControls.MenuLeftEnabled = Me.m_EditPropertyHolder.MenuLeftEnabled
        EditControls.MenuRightEnabled = Me.m_EditPropertyHolder.MenuRightEnabled
        EditControls.MenuCenterEnabled = Me.m_EditPropertyHolder.MenuCenterEnabled
        EditControls.MenuEqualizeEnabled = Me.m_EditPropertyHolder.MenuEqualizeEnabled

        EditControls.IsSpaceAlign = Me.m_EditPropertyHolder.IsSpaceAlign

        EditControls.TextHAlign = Me.m_EditPropertyHolder.TextHAlign
        EditControls.IsEqualizeText = Me.m_EditPropertyHolder.IsEqualizeText
    End Sub
#End Region

#Region "MultiLineTextBoxサイズ調節関連処理"
    ''' <summary>
    ''' Works out the size the rows need: the tallest row's height times MaxRow, and the widest
    ''' MaxLength measurement, each plus 7 for either border style. With AutoSize only the height is
    ''' applied; otherwise, with AutoScroll on, the part of the need beyond the current size becomes
    ''' AutoScrollMargin. Example: row height 16, MaxRow 3, FixedSingle gives 16 * 3 + 7 = 55.
    ''' </summary>
    Private Sub AdjustSize()
        Dim totalHeight As Integer = 0
        Dim maxWidth As Integer = 0

        For Each editcontol As SingleLineTextBox In m_EditControls
            If Not editcontol Is Nothing Then
                ' Uses the tallest row, not the sum of the heights, so every row counts as that
                ' tall in the product below.
                totalHeight = System.Math.Max(totalHeight, editcontol.Height)
                maxWidth = System.Math.Max(maxWidth, editcontol.CalculateControlSize().Width)
            End If
        Next editcontol
        totalHeight *= m_MaxRow

        Select Case Me.BorderStyle
            Case Windows.Forms.BorderStyle.Fixed3D
                totalHeight += 7
                maxWidth += 7
            Case Windows.Forms.BorderStyle.FixedSingle
                totalHeight += 7
                maxWidth += 7
        End Select

        If Me.IsAutoSize Then
            Me.Size = New Size(Me.Size.Width, totalHeight)
        Else
            Me.Size = New Size(Me.Size.Width, Me.Size.Height)
            If AutoScroll Then
                ' Example: a need of 55 in a control 40 high gives a vertical margin of 15; a need
                ' smaller than the current size is clamped to 0.
                totalHeight -= Me.Size.Height
                If totalHeight < 0 Then totalHeight = 0
                maxWidth -= Me.Size.Width
                If maxWidth < 0 Then maxWidth = 0
                Me.AutoScrollMargin = New Size(maxWidth, totalHeight)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stacks rows from the top inside the border: offset 2 and total margin 4 for Fixed3D, 1 and 2
    ''' for FixedSingle, and 0 otherwise. Each row is as wide as the container minus the margin and
    ''' keeps its own height. With AutoScroll on and rows taller than the container, all rows are
    ''' narrowed by a further 16, to at least 1. Example: width 200 with FixedSingle gives 198, or
    ''' 182 when the rows overflow.
    ''' </summary>
    Private Sub LayoutControls()
        Me.SuspendLayout()
        Dim loc As Point = New Point(0, 0)
        Dim borderMargin As Size = New Size(0, 0)
        borderMargin.Width = 0
        Select Case Me.BorderStyle
            Case Windows.Forms.BorderStyle.Fixed3D
                loc.X = 2
                loc.Y = 2
                borderMargin.Width = 4
                borderMargin.Height = 4
            Case Windows.Forms.BorderStyle.FixedSingle
                loc.X = 1
                loc.Y = 1
                borderMargin.Width = 2
                borderMargin.Height = 2
        End Select

        Dim sumHeight As Integer

        sumHeight = loc.Y
        For Each editcontol As SingleLineTextBox In m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.Location = New Point(loc.X, sumHeight)
                editcontol.Size = New Size(Me.Width - borderMargin.Width, editcontol.Height)
                sumHeight += editcontol.Height
            End If
        Next editcontol

        If MyBase.AutoScroll Then
            If Me.Height < sumHeight Then

                If 0 < Me.Width - borderMargin.Width - 16 Then
                    borderMargin.Width = Me.Width - borderMargin.Width - 16
                Else
                    borderMargin.Width = 1
                End If

                For Each editcontol As SingleLineTextBox In m_EditControls
                    If Not editcontol Is Nothing Then
                        editcontol.Size = New Size(borderMargin.Width, editcontol.Height)
                    End If
                Next editcontol

            End If
        End If

        ' AdjustSize may change Size, which raises OnSizeChanged and calls this method again; the
        ' repetition ends once the height stops changing.
        If IsAutoSize Then
            AdjustSize()
        End If

        Me.ResumeLayout(False)
    End Sub
#End Region

#Region "テキスト反映処理"
    ''' <summary>
    ''' m_Textの内容を、内部で使用しているV1.Editコントロール一式へ反映する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReflectView()
        ' Lays m_Text out into the rows. It clears every row, splits the text at line breaks, and
        ' feeds the pieces to row 0 from last to first with SetText Dispatch. Each piece with a
        ' break splits row 0 at its start, which pushes the earlier content down a row. Example:
        ' 'a' CrLf 'b' gives pieces a and b; b goes in first, then a arrives with a break, b moves
        ' to row 1, and row 0 becomes 'a' with HasCrLf.
        Me.SuspendLayout()
        Dim EditControl As SingleLineTextBox
        For Each EditControl In Me.m_EditControls
            If Not EditControl Is Nothing Then
                EditControl.Clear()
            End If
        Next

        ' Cr is the only separator; CrLf is first collapsed to Cr so that each break counts once.
        Dim dLiter() As Char = {CChar(vbCr)}

        Dim result() As String
        result = m_Text.Replace(ControlChars.CrLf, ControlChars.Cr).Split(dLiter)

        Dim crlf As Boolean = False

        Dim delimiter As Char

        'デバッグで動作不備発見。テキストの末尾が特定文字である場合、改行フラグを立てる。
        For Each delimiter In dLiter
            ' The check runs on m_Text as given, before CrLf is collapsed, so it is True only when
            ' the text ends in a bare Cr.
            If m_Text.EndsWith(delimiter.ToString()) Then
                crlf = True
            End If
        Next

        For I As Integer = result.Length - 1 To 0 Step -1
            ' 一番上の行に設定。SetTextを行う度に行をずらす．
            If I = result.Length - 1 Then
                ' Only the last piece can lack a break; every earlier piece ended at a separator,
                ' so it always gets one.
                m_EditControls(0).SetText(Direction.Dispatch, result(I), crlf)
            Else
                m_EditControls(0).SetText(Direction.Dispatch, result(I), True)
            End If
        Next
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' 内部で使用しているV1.Editコントロール一式の内容を、m_Textへ反映する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReflectText()
        ' Concatenates the row texts in order and adds CrLf after each row with HasCrLf. A row
        ' without a break joins the next one directly, which is how text split by overflow reads
        ' back as one line.
        Dim allText As String = ""
        Dim editcontol As SingleLineTextBox
        For Each editcontol In m_EditControls
            If Not editcontol Is Nothing Then
                allText += editcontol.Text
                If editcontol.HasCrLf Then
                    allText += ControlChars.CrLf
                End If
            End If
        Next
        m_Text = allText
    End Sub
#End Region

#Region "メソッドステートメント"
    '----------------------------------------------------------------------
#Region "拡張パブリックメソッド宣言"
    '----------------------------------------------------------------------
    ''' <summary>
    ''' アバウトボックスを開く
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AboutBox()
        ' Delegates to row 0; nothing happens before the rows exist.
        If Not Me.m_EditControls(0) Is Nothing Then
            Me.m_EditControls(0).AboutBox()
        End If

    End Sub
    Public Sub AppendText(ByVal text As String)

        ' Goes through Text, so the whole text is laid out into the rows again.
        Me.Text = Me.Text + text

    End Sub
    Public Sub Clear()

        ' Does nothing on a read-only control. Otherwise it empties m_Text, lays out the empty
        ' text (which clears every row and its break) and clears the holder.
        If Not Me.ReadOnly Then
            Me.m_Text = ""
            If Not Me.m_EditControls Is Nothing Then
                Me.ReflectView()
            End If
            Me.m_EditPropertyHolder.Clear()
        End If

    End Sub
    ''' <summary>
    ''' バルーンチップが表示されていない状態にする。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseTip()

        ' Only row 0's tip is closed; ShowTip below likewise uses only row 0.
        If Not Me.m_EditControls(0) Is Nothing Then
            Me.m_EditControls(0).CloseTip()
        End If

    End Sub
    Public Sub Copy()

        ' Copies the whole joined text, including CrLf breaks, not a selection; the rows' own Copy
        ' item works on a row's selection.
        Clipboard.SetDataObject(Me.Text)

    End Sub
    Public Sub Cut()

        ' Copy runs before Clear, so on a read-only control Cut copies the text but keeps it.
        Me.Copy()
        Me.Clear()

    End Sub
    Public Sub Paste()

        Dim iData As IDataObject
        iData = Clipboard.GetDataObject()
        ' Replaces the whole text with the clipboard text instead of inserting it at the caret;
        ' nothing changes when no text format is present.
        If Not iData Is Nothing AndAlso iData.GetDataPresent(DataFormats.Text) Then
            Me.Text = CType(iData.GetData(DataFormats.Text), String)
        End If

    End Sub
    Public Overrides Sub ResetBackColor()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetBackColor()
            End If
        Next
        Me.m_EditPropertyHolder.ResetBackColor()

    End Sub
    Public Overrides Sub ResetCursor()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetCursor()
            End If
        Next
        Me.m_EditPropertyHolder.ResetCursor()
        MyBase.ResetCursor()

    End Sub
    Public Sub ResetDisabledBackColor()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetDisabledBackColor()
            End If
        Next
        Me.m_EditPropertyHolder.ResetDisabledBackColor()

    End Sub
    Public Sub ResetDisabledForeColor()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetDisabledForeColor()
            End If
        Next
        Me.m_EditPropertyHolder.ResetDisabledForeColor()

    End Sub
    Public Overrides Sub ResetFont()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetFont()
            End If
        Next
        Me.m_EditPropertyHolder.ResetFont()
        MyBase.ResetFont()

    End Sub
    Public Overrides Sub ResetForeColor()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetForeColor()
            End If
        Next
        Me.m_EditPropertyHolder.ResetForeColor()
        MyBase.ResetForeColor()

    End Sub
    Public Sub ResetImeMode()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetImeMode()
            End If
        Next
        Me.m_EditPropertyHolder.ResetImeMode()

    End Sub
    Public Overrides Sub ResetRightToLeft()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetRightToLeft()
            End If
        Next
        Me.m_EditPropertyHolder.ResetRightToLeft()
        MyBase.ResetRightToLeft()

    End Sub
    Public Overrides Sub ResetText()

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.ResetText()
            End If
        Next
        Me.m_EditPropertyHolder.ResetText()
        MyBase.ResetText()
        ' After every row and the base are reset, ReflectText rebuilds m_Text from the rows.
        If Not Me.m_EditControls Is Nothing Then
            Me.ReflectText()
        End If

    End Sub
    Public Overloads Sub Scale(ByVal ratio As Single)

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                ' Each row is scaled along with the holder and the container; OnSizeChanged
                ' re-lays the rows out during this unless IsScaleChanging is True.
                editcontol.Scale(ratio)
            End If
        Next
        Me.m_EditPropertyHolder.Scale(ratio)
        MyBase.Scale(ratio)

    End Sub

    Public Overloads Sub Scale(ByVal dx As Single, ByVal dy As Single)

        Dim editcontol As SingleLineTextBox
        For Each editcontol In Me.m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.Scale(dx, dy)
            End If
        Next
        Me.m_EditPropertyHolder.Scale(dx, dy)
        MyBase.Scale(dx, dy)

    End Sub
    Public Sub ShowTip()

        If Not Me.m_EditControls(0) Is Nothing Then
            Me.m_EditControls(0).ShowTip()
        End If

    End Sub
    ''' <summary>
    ''' Returns the joined text of all rows.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return Me.Text

    End Function
#End Region
#End Region

#Region "公開イベントラッパー"
    ''' <summary>
    ''' Wrappers that re-raise row and holder events as this control's. Those with a public event of
    ''' their own keep the original sender, so handlers see a row or the holder as sender; the rest
    ''' call the base On methods, so the standard event is raised with the container as sender.
    ''' </summary>
    Private Sub OnAcceptsTabChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent AcceptsTabChanged(sender, e)
    End Sub
    Private Sub OnAutoSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent AutoSizeChanged(sender, e)
    End Sub
    ''' <summary>
    ''' Calls the base OnClick directly, so clicks on rows reach Click subscribers without passing
    ''' through the help-mode check in this control's OnClick override.
    ''' </summary>
    Private Overloads Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnClick(e)
    End Sub
    Private Overloads Sub OnDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
    End Sub
    Private Overloads Sub OnDragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
    End Sub
    Private Overloads Sub OnDragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
    End Sub
    Private Overloads Sub OnDragLeave(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
    End Sub
    Private Overloads Sub OnDragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
    End Sub
    Private Sub OnEditStatusChanged(ByVal sender As Object, ByVal e As EditStatusChangedEventArgs)
        RaiseEvent EditStatusChanged(sender, e)
    End Sub
    Private Overloads Sub OnGotFocus(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
    End Sub
    Private Overloads Sub OnHelpRequested(ByVal sender As Object, ByVal hlpevent As HelpEventArgs)
        MyBase.OnHelpRequested(hlpevent)
    End Sub
    Private Sub OnHideSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent HideSelectionChanged(sender, e)
    End Sub
    Private Sub OnInvalidInput(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent InvalidInput(sender, e)
    End Sub
    Private Overloads Sub OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub
    Private Sub OnKeyExit(ByVal sender As Object, ByVal e As KeyExitEventArgs)
        RaiseEvent KeyExit(sender, e)
    End Sub
    Private Overloads Sub OnKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
    End Sub
    Private Overloads Sub OnKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
    End Sub
    Private Overloads Sub OnLostFocus(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
    End Sub
    Private Overloads Sub OnModifiedChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ModifiedChanged(sender, e)
    End Sub
    ''' <summary>
    ''' Row mouse-downs arrive here and go to the base handler directly, not through the help-mode
    ''' OnMouseDown override further down.
    ''' </summary>
    Private Overloads Sub OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
    End Sub
    Private Overloads Sub OnMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
    End Sub
    Private Overloads Sub OnMouseHover(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMouseHover(e)
    End Sub
    Private Overloads Sub OnMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
    End Sub
    Private Overloads Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
    End Sub
    Private Overloads Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
    End Sub
    Private Overloads Sub OnMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
    End Sub
    Private Overloads Sub OnQueryContinueDrag(ByVal sender As Object, ByVal e As QueryContinueDragEventArgs)
        MyBase.OnQueryContinueDrag(e)
    End Sub
    Private Sub OnReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ReadOnlyChanged(sender, e)
    End Sub
    Private Overloads Sub OnRightToLeftChanged(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnRightToLeftChanged(e)
    End Sub
    Private Overloads Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
    End Sub
    Private Sub OnTextChanging(ByVal sender As Object, ByVal e As TextChangingEventArgs)
        RaiseEvent TextChanging(sender, e)
    End Sub
    Private Sub OnTipClosed(ByVal sender As Object, ByVal e As TipClosedEventArgs)
        RaiseEvent TipClosed(sender, e)
    End Sub
#End Region

#Region "オーバーライドステートメント"
    ''' <summary>
    ''' 基本の右クリックメニューから内部処理用のメニューを削除します。
    ''' </summary>
    ''' <param name="e">未使用</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnContextMenuChanged(ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' 右クリックメニューに上書き関連処理を追加します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AddOverWriteContextMenu()


        ' Puts an overwrite item and a separator at positions 0 and 1 of every row's own menu,
        ' then sets AddOverWriteMenu so rows rebuilt later get the same items.
        If Not m_EditControls Is Nothing Then
            Dim editcontol As SingleLineTextBox
            For Each editcontol In Me.m_EditControls
                If Not editcontol Is Nothing Then
                    editcontol.OverWriteMenu = New MenuItem("上書きする(&W)")
                    editcontol.Hyphen = New MenuItem("-")

                    editcontol.ContextMenu.MenuItems.Add(0, editcontol.OverWriteMenu)
                    editcontol.ContextMenu.MenuItems.Add(1, editcontol.Hyphen)
                End If
            Next
            '右クリックメニューの追加変更後にフラグ設定
            AddOverWriteMenu = True
        End If
    End Sub
    ''' <summary>
    ''' ヘルプモード時にアイテムヘルプ用のタスクを実行します。
    ''' </summary>
    ''' <param name="e">未使用</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' In item-help mode a click on the container returns early, so Click handlers do not run
        ' while a help item is being picked.
        If HelpController.Instance.IsItemHelp Then
            Return
        End If

        MyBase.OnClick(e)
    End Sub
    ''' <summary>
    ''' ヘルプモード時にアイテムヘルプ用のタスクを実行します。
    ''' </summary>
    ''' <param name="e">マウスイベントパラメータ</param>
    ''' <remarks>ヘルプの取得を行います。ヘルプの実行動作は、ここでは行いません。</remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' ヘルプモード時
        If HelpController.Instance.IsItemHelp Then
            ' 自分のHelpControlが指定されて無い時、自身のItemHelpを表示する
            If Me.m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
                ' HelpControlが設定されている時はそれのItemHelpを表示する
            Else
                HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
            End If
            ' Returning here skips the base call, so MouseDown subscribers do not see the click
            ' that selected help.
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub
    ''' <summary>
    ''' Insertキーの押下を上書き切り替えに定義
    ''' </summary>
    ''' <param name="sender">イベント発行元オブジェクト</param>
    ''' <param name="e">キーイベントパラメータ</param>
    ''' <remarks></remarks>
    Private Sub JalnorexMultiLineTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Row key events reach this handler through the OnKeyDown wrapper with the same
        ' KeyEventArgs, so Handled set here is seen by the row that is processing the key. Insert
        ' toggles EditMode on every row through the EditMode property.
        If e.KeyCode = System.Windows.Forms.Keys.Insert Then
            If Me.EditMode = EditMode.Insert Then
                Me.EditMode = EditMode.Overwrite
                e.Handled = True
            ElseIf Me.EditMode = EditMode.Overwrite Then
                Me.EditMode = EditMode.Insert
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Target of a row's ImeModeChangeEvent: an IME mode change in one row is applied to all rows
    ''' through ImeMode.
    ''' </summary>
    Private Sub ChangeImeModeAll(ByVal changedStatus As System.Windows.Forms.ImeMode)
        Me.ImeMode = changedStatus
    End Sub

    ''' <summary>
    ''' An alignment picked from any row's menu goes to every row, so all lines keep the same
    ''' alignment; the clicked row also runs its own Handles clause for the same item.
    ''' </summary>
    Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim editcontol As SingleLineTextBox
        For Each editcontol In m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.LeftMenu_Click(sender, e)
            End If
        Next
    End Sub

    Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim editcontol As SingleLineTextBox
        For Each editcontol In m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.RightMenu_Click(sender, e)
            End If
        Next
    End Sub

    Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim editcontol As SingleLineTextBox
        For Each editcontol In m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.CenterMenu_Click(sender, e)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Equalising is set on every row; a later alignment choice turns it off again through each
    ''' row's TextHAlign setter.
    ''' </summary>
    Private Sub EqualizeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim editcontol As SingleLineTextBox
        For Each editcontol In m_EditControls
            If Not editcontol Is Nothing Then
                editcontol.EqualizeMenu_Click(sender, e)
            End If
        Next
    End Sub

    ''' <summary>
    ''' After validation, rows that use space padding and have IsSpaceAlignCheckClear keep their
    ''' text but lose the stored alignment. The text is saved, TextHAlign is set to its initial
    ''' value (which turns equalising off and runs SetText2), and the saved text is written back, so
    ''' the menu no longer shows a check.
    ''' </summary>
    Protected Overrides Sub OnValidated(ByVal e As System.EventArgs)
        Dim holdText As String
        Dim editcontol As SingleLineTextBox
        For Each editcontol In m_EditControls
            If editcontol.IsSpaceAlign And editcontol.IsSpaceAlignCheckClear Then
                holdText = editcontol.Text
                editcontol.TextHAlign = CType(-1, GrapeCity.Win.Input.AlignHorizontal)
                editcontol.Text = holdText
            End If
        Next
        MyBase.OnValidated(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim WM_SETFOCUS As Integer = 7
        If m.Msg = WM_SETFOCUS Then
            ' The IME mode read before WM_SETFOCUS is processed is set again afterwards, so any
            ' change the base focus handling makes to it is undone; through the ImeMode property
            ' this also reaches every row.
            Dim holdImeMode As System.Windows.Forms.ImeMode = Me.ImeMode
            MyBase.WndProc(m)
            Me.ImeMode = holdImeMode
        Else
            MyBase.WndProc(m)
        End If
    End Sub
#End Region

#Region "内部の１行コントロール関連処理"
    ''' <summary>
    ''' Forward and Backward move the caret to the next or previous row. Dispatch marks text pushed
    ''' downward by overflow or by ReflectView; it moves forward like Forward, but TakeFocus leaves
    ''' the caret where it was.
    ''' </summary>
    Friend Enum Direction
        Forward = 0
        Backward = 1
        Dispatch = 2
    End Enum

    ''' <summary>
    ''' One row of the container: a GrapeCity Edit that knows its row index (FieldId) and whether a
    ''' break follows it (HasCrLf). It tells the container through Friend events when text
    ''' overflows, when the caret reaches an edge and when its text changed. It keeps the text as of
    ''' the last key-up or Text set, so it can tell whether a key changed anything.
    ''' </summary>
    Friend Class SingleLineTextBox
        Inherits GrapeCity.Win.Input.Edit
#Region "内部の１行コントロールの公開イベント"
        ''' <summary>
        ''' The container subscribes to these in InitializeEditControls; every fieldId argument
        ''' raised by this class is the row's own m_FieldId.
        ''' </summary>
        Friend Event CedeFocusEvent(ByVal fieldId As Integer, ByVal cursolPosition As Integer, ByVal dir As Direction)
        Friend Event DispatchStringEvent(ByVal fieldId As Integer, ByVal overflowstring As String, ByVal overflowcrlf As Boolean)
        Friend Event DeleteEdgeEvent(ByVal fieldId As Integer, ByVal dir As Direction)
        Friend Event TextChangedEvent(ByVal fieldId As Integer, ByVal cursolPosition As Integer)
        Friend Event OnKeyDownEvent(ByVal forword As Boolean)
        Friend Event ClickEvent(ByVal fieldId As Integer, ByVal cursolPosition As Integer)
        Protected Friend Event OverWriteMenuClick(ByVal chk As Boolean)
        Friend Event OnMouseDownEvent(ByVal e As MouseEventArgs)
        Friend Event OnClickEvent(ByVal e As EventArgs)
        Friend Event ImeModeChangeEvent(ByVal changedStatus As System.Windows.Forms.ImeMode)
#End Region

#Region "オーバーライドステートメント"
        ''' <summary>
        ''' Builds the row's own menu, removes the F2 shortcut and starts every alignment item and
        ''' the drop-down disabled; the container's Menu*Enabled properties enable the items.
        ''' </summary>
        Public Sub New()
            Me.EditContextMenu()
            Me.Shortcuts.Remove(Keys.F2)
            Me.LeftMenu.Enabled = False
            Me.RightMenu.Enabled = False
            Me.CenterMenu.Enabled = False
            Me.EqualizeMenu.Enabled = False
            Me.DropDown.Enabled = False
        End Sub

        ''' <summary>
        ''' Arrow keys at an edge ask the container to move to a neighbouring row. Left at the very
        ''' start with no selection goes up with caret position m_MaxLength; Right at the very end
        ''' goes down with caret 0; Up and Down always move and keep the caret index. The base
        ''' handling runs afterwards in every case.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Left And _
                Me.SelectionLength = 0 And Me.SelectionStart = 0 Then
                RaiseEvent CedeFocusEvent(m_FieldId, m_MaxLength, Direction.Backward)
            End If
            If e.KeyCode = Keys.Up Then
                RaiseEvent CedeFocusEvent(m_FieldId, Me.SelectionStart, Direction.Backward)
            End If
            If e.KeyCode = Keys.Right And _
                Me.SelectionLength = 0 And Me.SelectionStart = Me.Text.Length Then
                RaiseEvent CedeFocusEvent(m_FieldId, 0, Direction.Forward)
            End If
            If e.KeyCode = Keys.Down Then
                RaiseEvent CedeFocusEvent(m_FieldId, Me.SelectionStart, Direction.Forward)
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>
        ''' Cross-row editing after a key is released, skipped for read-only rows. Delete at the end
        ''' of the text removes this row's break, or else asks the container to delete from the next
        ''' row. Backspace at the start moves focus up and asks the previous row to drop its last
        ''' character or break. m_Text is updated last, so the next key is compared with the result
        ''' of this one.
        ''' </summary>
        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            If Not Me.ReadOnly Then
                If e.KeyCode = Keys.Delete And Me.SelectionStart = Me.Text.Length Then
                    If Me.HasCrLf Then
                        ' DeleteEnd clears the break and raises TextChangedEvent, so the container
                        ' lays the text out again and the next row's text joins this one.
                        Me.DeleteEnd()
                    Else
                        ' Here SelectionStart equals the text length, so this condition means the
                        ' row is not empty; an empty row without a break does not delete from the
                        ' next row.
                        If Not Me.SelectionStart = 0 Then
                            RaiseEvent DeleteEdgeEvent(m_FieldId, Direction.Forward)
                        End If
                    End If
                End If
                If e.KeyCode = Keys.Back And Me.SelectionStart = 0 Then
                    ' Focus moves up first, then the previous row loses its last character or
                    ' break. OnDeleteEdge checks this row's BeforeText, which still holds the text
                    ' from before the key.
                    RaiseEvent CedeFocusEvent(m_FieldId, m_MaxLength, Direction.Backward)
                    RaiseEvent DeleteEdgeEvent(m_FieldId, Direction.Backward)
                End If
                If Me.Text = m_Text Then
                    ' 編集前後の文字列に変化なし

                    If e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.Control _
                    And Not Me.m_IsLastRow _
                    And Not Me.IsEnter Then
                        ' Ctrl+Enter on unchanged text splits the row at the caret: the part after
                        ' it goes to the next row, the row gets a break, and focus moves down.
                        ' This is refused on the last row and while IsEnter is still set.
                        LineFeed(Me.SelectionStart)
                        Me.HasCrLf = True
                        RaiseEvent CedeFocusEvent(m_FieldId, 0, Direction.Forward)
                    End If

                Else
                    ' 編集前後の文字列に変化があった場合
                    RaiseEvent TextChangedEvent(m_FieldId, Me.SelectionStart)

                End If
                m_Text = Me.Text
            End If
            MyBase.OnKeyUp(e)
        End Sub
#End Region

#Region "デフォルトテキスト対応メソッド"
        ''' <summary>
        ''' Backward places the caret at the end, Forward at the start, and Dispatch leaves it
        ''' unchanged.
        ''' </summary>
        Public Sub TakeFocus(ByVal dir As Direction)
            Me.Focus()
            If dir = Direction.Backward Then
                Me.SelectionStart = Me.Text.Length
            ElseIf dir = Direction.Forward Then
                Me.SelectionStart = 0
            End If
        End Sub

        ''' <summary>
        ''' Inserts str into this row, in front of the current text for Forward and Dispatch and
        ''' after it for Backward. With crlf, the row is first split at its start or end and the
        ''' part beyond goes to the next row together with the old break, then the row is marked
        ''' HasCrLf. Assigning Text runs CheckWordwrap, so a result longer than MaxLength bytes
        ''' wraps into the next row at once.
        ''' </summary>
        Public Sub SetText(ByVal dir As Direction, ByVal str As String, ByVal crlf As Boolean)
            If crlf Then
                If dir = Direction.Forward Or dir = Direction.Dispatch Then    '（先行入力も含む）
                    Me.SelectionStart = 0
                Else
                    Me.SelectionStart = Me.Text.Length
                End If
                LineFeed(Me.SelectionStart)
                Me.HasCrLf = crlf
            End If
            If dir = Direction.Forward Or dir = Direction.Dispatch Then    '（先行入力も含む）
                Me.Text = str + Me.Text
                ' The caret ends just after the inserted string.
                Me.SelectionStart = str.Length
            Else
                Me.Text = Me.Text + str
                Me.SelectionStart = Me.Text.Length
            End If

        End Sub

        ''' <summary>
        ''' Applies the row's display format. Equalising passes the text through
        ''' Strings.EqualizeText with MaxLength and centres it. Space padding passes it through
        ''' Strings.SpaceAlign with MaxLength and the stored Left, Right or Center value, and resets
        ''' the Edit's own alignment to the initial value. Otherwise the stored TextHAlign goes to
        ''' the Edit. Called from the IsEqualizeText, IsSpaceAlign and TextHAlign setters and when
        ''' the row loses focus.
        ''' </summary>
        Private Sub SetText2()
            If Me.IsEqualizeText Then
                Me.Text = Jalnorex.Pap05.Framework.Library.Strings.EqualizeText(Me.Text, Me.MaxLength)
                ' MyBase.TextHAlign is the Edit's own alignment; this class's TextHAlign override
                ' only stores the chosen value.
                MyBase.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
            ElseIf Me.IsSpaceAlign Then
                Select Case Me.TextHAlign
                    Case AlignHorizontal.Left
                        ' 左寄せ
                        Me.Text = Jalnorex.Pap05.Framework.Library.Strings.SpaceAlign(Me.Text, Me.MaxLength, Jalnorex.Pap05.Framework.Data.FwkConst.TextHAlign.Left)
                    Case AlignHorizontal.Right
                        ' 右寄せ
                        Me.Text = Jalnorex.Pap05.Framework.Library.Strings.SpaceAlign(Me.Text, Me.MaxLength, Jalnorex.Pap05.Framework.Data.FwkConst.TextHAlign.Right)
                    Case AlignHorizontal.Center
                        ' 中央寄せ 奇数の場合左に空白ができる
                        Me.Text = Jalnorex.Pap05.Framework.Library.Strings.SpaceAlign(Me.Text, Me.MaxLength, Jalnorex.Pap05.Framework.Data.FwkConst.TextHAlign.Center)
                End Select
                '初期値に戻す
                MyBase.TextHAlign = CType(-1, GrapeCity.Win.Input.AlignHorizontal)
                ' すべてスペースの場合は空にする。
                If Me.Text.Trim(" "c) = "" Or Me.Text.Trim("　"c) = "" Then
                    Me.Text = ""
                End If
            Else
                MyBase.TextHAlign = Me.TextHAlign
            End If
        End Sub
        ''' <summary>
        ''' Removes this row's first character through MyBase.Text, bypassing the wrap check in
        ''' Text, or clears its break when the row is empty. It then reports the change, so the
        ''' container lays the text out again and later text moves up.
        ''' </summary>
        Public Sub DeleteTip()
            If Me.Text.Length() > 0 Then
                MyBase.Text = Mid(MyBase.Text, 2)
            ElseIf Me.HasCrLf Then
                Me.HasCrLf = False
            End If
            RaiseEvent TextChangedEvent(m_FieldId, Me.SelectionStart)

        End Sub

        ''' <summary>
        ''' Removes the row's break when it has one, otherwise its last character, also through
        ''' MyBase.Text, and then reports the change to the container.
        ''' </summary>
        Public Sub DeleteEnd()
            If Me.HasCrLf Then
                ' 一行内の最後の文字
                Me.HasCrLf = False
            Else
                If Me.Text.Length() > 0 Then
                    MyBase.Text = Mid(MyBase.Text, 1, Me.Text.Length() - 1)
                End If
            End If
            Me.SelectionStart = Me.Text.Length
            ' コントロールが移動してしまうため、カーソル移動が有効でない．．

            RaiseEvent TextChangedEvent(m_FieldId, Me.SelectionStart)
        End Sub

        ''' <summary>
        ''' Resets the break, the remembered text and the Edit text. It is declared Shadows, so it
        ''' runs only through a SingleLineTextBox reference, as in ReflectView.
        ''' </summary>
        Public Shadows Sub Clear()
            Me.HasCrLf = False
            Me.m_Text = ""
            MyBase.Text = ""
            MyBase.Clear()
        End Sub
#End Region


        ''' <summary>
        ''' Measures MaxLength zeros in the row's font with Utility.CalculateStringSize; AdjustSize
        ''' uses the width. Reading Handle creates the window handle if it does not exist yet.
        ''' </summary>
        Public Function CalculateControlSize() As System.Drawing.Size

            Dim sampleText As String = New String("0"c, Me.m_MaxLength)
            Return Utility.CalculateStringSize(Me.Handle, Me.Font, sampleText)

        End Function

        ''' <summary>
        ''' Runs after each Text change and returns True once the Shift_JIS byte count reaches
        ''' MaxLength. When the count goes past MaxLength, everything beyond MaxLength bytes goes to
        ''' the next row through LineFeedByByte. If the caret was past MaxLength bytes, focus
        ''' follows the text down. Example: MaxLength 24 with 25 single-byte characters and the
        ''' caret at the end leaves 24 here, pushes 1 down and puts the caret at position 1 of the
        ''' next row.
        ''' </summary>
        Private Function CheckWordwrap() As Boolean

            If Me.m_MaxLength <= Me.TextLengthAsByte Then
                ' 入力文字列がコントロールの幅を超えている場合
                Dim cursorPosition As Integer = Me.SelectionStartAsByte
                Dim len As Integer
                If Me.m_MaxLength < Me.TextLengthAsByte Then
                    len = Me.LineFeedByByte(Me.m_MaxLength)
                End If
                ' len is 0 when the count equals MaxLength exactly, because nothing was pushed
                ' down.
                If Me.m_MaxLength < cursorPosition Then
                    RaiseEvent CedeFocusEvent(m_FieldId, len, Direction.Dispatch)
                End If
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Splits at a character index and sends the tail to the next row together with this row's
        ''' current break flag. The break moves with the tail, so this row has none until the caller
        ''' sets it.
        ''' </summary>
        Private Sub LineFeed(ByVal index As Integer)
            RaiseEvent DispatchStringEvent(m_FieldId, SeparateTextString(index), Me.HasCrLf)
            Me.HasCrLf = False
        End Sub

        ''' <summary>
        ''' Byte-offset version of LineFeed; returns the character count of the text pushed down,
        ''' which CheckWordwrap uses as the new caret position.
        ''' </summary>
        Private Overloads Function LineFeedByByte(ByVal index As Integer) As Integer
            Dim overflowstring As String
            overflowstring = SeparateTextStringAsByte(index)
            RaiseEvent DispatchStringEvent(m_FieldId, overflowstring, Me.HasCrLf)
            Me.HasCrLf = False
            Return overflowstring.Length
        End Function

        ''' <summary>
        ''' Cuts Text at a character index when the index is below MaxLength and returns the removed
        ''' tail, or an empty string otherwise. The caret stays where it was unless it was past
        ''' MaxLength, in which case it moves to the new end. Example: 'abcdef' at index 2 leaves
        ''' 'ab' and returns 'cdef'.
        ''' </summary>
        Private Function SeparateTextString(ByVal index As Integer) As String
            Dim cursorPosition As Integer
            Dim overflowstring As String = ""
            cursorPosition = Me.SelectionStart
            If index < Me.m_MaxLength Then
                overflowstring = Mid(Me.Text, index + 1)
                MyBase.Text = Mid(Me.Text, 1, index)
            End If
            If Me.m_MaxLength < cursorPosition Then
                Me.SelectionStart = Me.Text.Length
            Else
                Me.SelectionStart = cursorPosition
            End If
            Return overflowstring
        End Function

        ''' <summary>
        ''' Cuts Text at a Shift_JIS byte offset without splitting a character. The walk steps over
        ''' the byte after any byte IsAsciiChar rejects, treating the pair as one character; when a
        ''' step jumps past the offset, the cut is made one byte earlier. Example: offset 5 over
        ''' 'ab' followed by two characters of two bytes each (6 bytes): the walk goes 0, 1, 2 to 3,
        ''' 4 to 5, then 6 is past 5, so the cut falls at byte 4 and the row keeps 'ab' plus the
        ''' first two-byte character.
        ''' </summary>
        Private Function SeparateTextStringAsByte(ByVal index As Integer) As String
            Dim cursorPosition As Integer
            Dim overflowstring As String = ""
            cursorPosition = Me.SelectionStartAsByte
            Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
            Dim stringByte() As Byte = sjis.GetBytes(Me.Text)
            If index < stringByte.Length Then
                For i As Integer = 0 To stringByte.Length
                    If i = index Then
                        overflowstring = sjis.GetString(stringByte, index, stringByte.Length - index)
                        MyBase.Text = sjis.GetString(stringByte, 0, index) & ""
                        Exit For
                    End If
                    If index < i Then
                        ' 全角文字の途中で分割される場合は、その文字から次の行へ送る
                        overflowstring = sjis.GetString(stringByte, index - 1, stringByte.Length - index + 1)
                        MyBase.Text = sjis.GetString(stringByte, 0, index - 1) & ""
                        Exit For
                    End If
                    If Not Me.IsAsciiChar(stringByte(i)) Then
                        i += 1
                    End If
                Next
            End If
            If Me.m_MaxLength < cursorPosition Then
                Me.SelectionStart = Me.Text.Length
            Else
                Me.SelectionStart = cursorPosition
            End If
            Return overflowstring
        End Function

        ''' <summary>
        ''' Returns False for bytes below 32, from 128 to 159 and above 223; the byte walks in this
        ''' class treat a rejected byte and the byte after it as one character.
        ''' </summary>
        Private Function IsAsciiChar(ByVal byt As Byte) As Boolean
            If byt < 32 Then
                Return False
            End If
            If 127 < byt And byt < 160 Then
                Return False
            End If
            If 223 < byt Then
                Return False
            End If
            Return True
        End Function


        ''' <summary>
        ''' -1 until InitializeEditControls assigns the row index.
        ''' </summary>
        Private m_FieldId As Integer = -1
        Public Property FieldId() As Integer
            Get
                Return Me.m_FieldId
            End Get
            Set(ByVal Value As Integer)
                Me.m_FieldId = Value
            End Set
        End Property
        Private m_Text As String = ""
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                ' The old text is remembered, the new text is set, and CheckWordwrap runs only
                ' when the text actually changed, so setting the same text again never pushes
                ' anything down. Afterwards m_Text holds the final text, which may be shorter
                ' after wrapping; OnKeyUp and BeforeText compare with it.
                Me.m_Text = MyBase.Text
                MyBase.Text = Value
                If MyBase.Text <> Me.m_Text Then
                    ' 文字の増減があった場合
                    Me.CheckWordwrap()
                End If
                Me.m_Text = MyBase.Text
            End Set
        End Property
        Private m_MaxLength As Integer = 24
        ''' <summary>
        ''' Stored only in m_MaxLength; CheckWordwrap, the text-splitting functions and
        ''' CalculateControlSize read it as the row's limit.
        ''' </summary>
        Public Property MaxLength() As Integer
            Set(ByVal Value As Integer)
                Me.m_MaxLength = Value
            End Set
            Get
                Return Me.m_MaxLength
            End Get
        End Property
        ''' <summary>
        ''' Text as it stood after the previous key-up or Text set; OnDeleteEdge compares it with
        ''' Text to see whether the last key already changed this row.
        ''' </summary>
        Public ReadOnly Property BeforeText() As String
            Get
                Return Me.m_Text
            End Get
        End Property
        Private m_HasCrLf As Boolean = False
        ''' <summary>
        ''' True when a break follows this row in the joined text; ReflectText adds CrLf for it, and
        ''' the focus and click checks treat a row with a break as having a next line.
        ''' </summary>
        Public Property HasCrLf() As Boolean
            Set(ByVal Value As Boolean)
                Me.m_HasCrLf = Value
            End Set
            Get
                Return Me.m_HasCrLf
            End Get
        End Property
        Private m_IsLastRow As Boolean = False

        Public Property IsLastRow() As Boolean
            Set(ByVal Value As Boolean)
                Me.m_IsLastRow = Value
            End Set
            Get
                Return Me.m_IsLastRow
            End Get
        End Property
        ''' <summary>
        ''' Converts the character caret position into a Shift_JIS byte offset. It walks the bytes
        ''' and counts one character per accepted byte or per rejected byte plus the byte after it,
        ''' then returns the offset just after the character that brings the count to
        ''' SelectionStart, or 0. Example: caret 2 in 'a' followed by one two-byte character gives
        ''' 3.
        ''' </summary>
        Private ReadOnly Property SelectionStartAsByte() As Integer
            Get
                If Me.SelectionStart = 0 Then
                    Return 0
                End If
                Dim sjis As System.Text.Encoding
                sjis = System.Text.Encoding.GetEncoding("Shift_JIS")
                ' 文字列をバイト型配列に変換し、カーソル位置をバイト単位で求める
                Dim stringByte() As Byte = sjis.GetBytes(Me.Text)
                Dim index As Integer

                Dim row As Integer = 0

                For index = 0 To stringByte.Length - 1
                    If Not Me.IsAsciiChar(stringByte(index)) Then
                        index += 1
                    End If
                    row += 1
                    If row = Me.SelectionStart Then
                        Return index + 1
                    End If
                Next index

                Return 0

            End Get
        End Property

        Private ReadOnly Property TextLengthAsByte() As Integer
            Get

                Dim sjis As System.Text.Encoding
                sjis = System.Text.Encoding.GetEncoding("Shift_JIS")
                ' Byte count of Text in Shift_JIS, the unit CheckWordwrap compares with MaxLength.
                Return sjis.GetByteCount(Me.Text)

            End Get
        End Property

        Private m_ImeModeChangingByMultiLintText As Boolean = False
        ''' <summary>
        ''' The container sets this around its own ImeMode assignments; while it is True the
        ''' ImeModeChanged handler raises nothing.
        ''' </summary>
        Public Property ImeModeChangingByMultiLintText() As Boolean
            Get
                Return Me.m_ImeModeChangingByMultiLintText
            End Get
            Set(ByVal Value As Boolean)
                Me.m_ImeModeChangingByMultiLintText = Value
            End Set
        End Property

        ''' <summary>
        ''' Textを均等割りにする場合はTrue、しない場合はFalse
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("Textを均等割りにする場合はTrue、しない場合はFalse"), _
        Category("Jalnorex"), _
        DefaultValue(False)> _
        Public Property IsEqualizeText() As Boolean
            Get
                Return m_IsEqualizeText
            End Get
            Set(ByVal Value As Boolean)
                m_IsEqualizeText = Value
                ' Turning equalising off passes the text through Strings.RemoveSpace. MyBase.Text
                ' bypasses this class's Text setter, so no wrap check runs and m_Text is not
                ' updated.
                If Not m_IsEqualizeText Then
                    MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.RemoveSpace(MyBase.Text)
                End If
                ' 形式を変更したい場合にサブルーチンを使うために
                ' プロパティ内の処理をサブルーチンに移動
                SetText2()
            End Set
        End Property
        Private m_IsEqualizeText As Boolean = False

        ''' <summary>
        ''' コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse"), _
        Category("Jalnorex"), _
        DefaultValue(False)> _
        Public Property MenuLeftEnabled() As Boolean
            Get
                ' Enables the row's left-alignment item directly; the three properties below do
                ' the same for their own items.
                Return Me.LeftMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                Me.LeftMenu.Enabled = Value
            End Set
        End Property

        ''' <summary>
        ''' コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse"), _
        Category("Jalnorex"), _
        DefaultValue(False)> _
        Public Property MenuRightEnabled() As Boolean
            Get
                Return Me.RightMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                Me.RightMenu.Enabled = Value
            End Set
        End Property

        ''' <summary>
        ''' コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse"), _
        Category("Jalnorex"), _
        DefaultValue(False)> _
        Public Property MenuCenterEnabled() As Boolean
            Get
                Return Me.CenterMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                Me.CenterMenu.Enabled = Value
            End Set
        End Property

        ''' <summary>
        ''' コンテキスト均等割りを使用する場合はTrue、使用しない場合はFalse
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("コンテキスト均等割りを使用する場合はTrue、使用しない場合はFalse"), _
        Category("Jalnorex"), _
        DefaultValue(False)> _
        Public Property MenuEqualizeEnabled() As Boolean
            Get
                Return Me.EqualizeMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                Me.EqualizeMenu.Enabled = Value
            End Set
        End Property

        ''' <summary>
        ''' True...スペース埋めによる、右寄せ・中央揃えを行う。
        ''' False...TextAlignによる、右寄せ・中央揃えを行う。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("True...スペース埋めによる、右寄せ・中央揃えを行う。" & vbCrLf & _
                     "False...TextAlignによる、右寄せ・中央揃えを行う。"), _
        Category("Jalnorex"), _
        DefaultValue(False)> _
        Public Property IsSpaceAlign() As Boolean
            Get
                Return m_IsSpaceAlign
            End Get
            Set(ByVal Value As Boolean)
                m_IsSpaceAlign = Value
                ' Turning padding off trims the padded text with Trim, also through MyBase.Text.
                If Not m_IsSpaceAlign Then
                    MyBase.Text = Trim(MyBase.Text)
                End If
                ' 形式を変更したい場合にサブルーチンを使うために
                ' プロパティ内の処理をサブルーチンに移動
                SetText2()
            End Set
        End Property
        Private m_IsSpaceAlign As Boolean


        ''' <summary>
        ''' スペース埋めによる右寄せ・中央揃えのメニューチェック状態制御
        '''  コントロールがフォーカスを失った段階でクリアする場合True。
        '''  チェックをクリアしない場合False。。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Description("スペース埋めによる右寄せ・中央揃えのメニューチェック状態制御" & vbCrLf & _
                      "コントロールがフォーカスを失った段階でクリアする場合True。" & vbCrLf & _
                      "チェックをクリアしない場合False。。"), _
        Category("Jalnorex"), _
        DefaultValue(True)> _
        Public Property IsSpaceAlignCheckClear() As Boolean
            Get
                Return m_IsSpaceAlignCheckClear
            End Get
            Set(ByVal Value As Boolean)
                m_IsSpaceAlignCheckClear = Value
            End Set
        End Property
        Private m_IsSpaceAlignCheckClear As Boolean = True

        Public Overrides Property TextHAlign() As GrapeCity.Win.Input.AlignHorizontal
            Get
                Return m_TextHAlign
            End Get
            Set(ByVal Value As GrapeCity.Win.Input.AlignHorizontal)
                ' Only the chosen value is stored here; SetText2 decides what goes to
                ' MyBase.TextHAlign, so under space padding this getter can report Left while the
                ' Edit itself shows its initial alignment.
                m_TextHAlign = Value
                ' 通常の書式設定(左寄せ、右寄せ、中央寄せ)を使用する場合は
                ' 均等割りをFalseにする。
                Me.IsEqualizeText = False
                SetText2()
            End Set
        End Property
        ''' <summary>
        ''' Same initial value that SetText2 and the container's OnValidated reset to; the menu
        ''' Popup checks no alignment item for it.
        ''' </summary>
        Private m_TextHAlign As GrapeCity.Win.Input.AlignHorizontal = CType(-1, GrapeCity.Win.Input.AlignHorizontal)

        Private WithEvents MyContext As ContextMenu
        Friend WithEvents UndoMenu As MenuItem
        Friend WithEvents CutMenu As MenuItem
        Friend WithEvents CopyMenu As MenuItem
        Friend WithEvents PasteMenu As MenuItem
        Friend WithEvents SelectAllMenu As MenuItem
        Friend WithEvents LeftMenu As MenuItem
        Friend WithEvents RightMenu As MenuItem
        Friend WithEvents CenterMenu As MenuItem
        Friend WithEvents EqualizeMenu As MenuItem
        Friend WithEvents HelpMenu As MenuItem
        Protected Friend WithEvents OverWriteMenu As System.Windows.Forms.MenuItem
        Friend Hyphen As MenuItem
        ''' <summary>
        ''' Set when the row is entered and cleared by the first key press that is not Cr; OnKeyUp
        ''' ignores Ctrl+Enter while it is set.
        ''' </summary>
        Private IsEnter As Boolean = False

        ''' <summary>
        ''' Row-level menu with alignment items, undo, cut, copy, paste, select-all and item help,
        ''' separated by '-' entries; AddOverWriteContextMenu later inserts its items at positions 0
        ''' and 1, above all of these.
        ''' </summary>
        Private Sub EditContextMenu()
            Me.MyContext = New ContextMenu
            Me.UndoMenu = New MenuItem("元に戻す(&U)")
            Me.CutMenu = New MenuItem("切り取り(&T)")
            Me.CopyMenu = New MenuItem("コピー(&C)")
            Me.PasteMenu = New MenuItem("貼り付け(&P)")
            Me.SelectAllMenu = New MenuItem("一行選択(&A)")
            Me.LeftMenu = New MenuItem("左寄せ")
            Me.RightMenu = New MenuItem("右寄せ")
            Me.CenterMenu = New MenuItem("中央寄せ")
            Me.EqualizeMenu = New MenuItem("均等割り")
            Me.HelpMenu = New MenuItem("項目ヘルプ")
            Me.MyContext.MenuItems.Add(Me.LeftMenu)
            Me.MyContext.MenuItems.Add(Me.RightMenu)
            Me.MyContext.MenuItems.Add(Me.CenterMenu)
            Me.MyContext.MenuItems.Add("-")
            Me.MyContext.MenuItems.Add(Me.EqualizeMenu)
            Me.MyContext.MenuItems.Add("-")
            Me.MyContext.MenuItems.Add(Me.UndoMenu)
            Me.MyContext.MenuItems.Add("-")
            Me.MyContext.MenuItems.Add(Me.CutMenu)
            Me.MyContext.MenuItems.Add(Me.CopyMenu)
            Me.MyContext.MenuItems.Add(Me.PasteMenu)
            Me.MyContext.MenuItems.Add("-")
            Me.MyContext.MenuItems.Add(Me.SelectAllMenu)
            Me.MyContext.MenuItems.Add("-")
            Me.MyContext.MenuItems.Add(Me.HelpMenu)
            Me.ContextMenu = Me.MyContext
        End Sub

        ''' <summary>
        ''' Refreshes the menu each time it opens. It focuses this row so the commands act on it,
        ''' checks the item that matches IsEqualizeText or the stored TextHAlign, and enables undo,
        ''' cut, copy, paste, select-all and help from the current state.
        ''' </summary>
        Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles MyContext.Popup
            Me.Focus()
            Me.EqualizeMenu.Checked = False
            Me.LeftMenu.Checked = False
            Me.CenterMenu.Checked = False
            Me.RightMenu.Checked = False
            If Me.IsEqualizeText Then
                Me.EqualizeMenu.Checked = True
            Else
                Select Case Me.TextHAlign
                    Case GrapeCity.Win.Input.AlignHorizontal.Left
                        Me.LeftMenu.Checked = True
                    Case GrapeCity.Win.Input.AlignHorizontal.Right
                        Me.RightMenu.Checked = True
                    Case GrapeCity.Win.Input.AlignHorizontal.Center
                        Me.CenterMenu.Checked = True
                End Select
            End If

            Me.UndoMenu.Enabled = Me.CanUndo

            If Me.SelectedText.Length = 0 Then
                Me.CutMenu.Enabled = False
                Me.CopyMenu.Enabled = False
            Else
                Me.CutMenu.Enabled = True
                Me.CopyMenu.Enabled = True
            End If

            ' Paste is enabled whenever the clipboard returns any data object, whatever its
            ' format.
            If Clipboard.GetDataObject Is Nothing Then
                Me.PasteMenu.Enabled = False
            Else
                Me.PasteMenu.Enabled = True
            End If

            If Me.Text.Length = 0 Then
                Me.SelectAllMenu.Enabled = False
            Else
                Me.SelectAllMenu.Enabled = True
            End If

            ' Item help needs the form to be a FormBase, because HelpMenu_Click casts the form to
            ' that type.
            If TypeOf Me.FindForm Is FormBase Then
                Me.HelpMenu.Enabled = True
            Else
                Me.HelpMenu.Enabled = False
            End If
        End Sub

        Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CutMenu.Click
            Me.Cut()
        End Sub

        Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyMenu.Click
            Me.Copy()
        End Sub

        Private Sub PasteMenu_Click(ByVal sender As Object, _
                                    ByVal e As EventArgs) _
        Handles PasteMenu.Click
            ' Pasting does not pass through the key handling, so TextChangedEvent is raised here
            ' so that the container lays the text out again.
            Me.Paste()
            RaiseEvent TextChangedEvent(m_FieldId, Me.SelectionStart)
        End Sub

        Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllMenu.Click
            Me.SelectAll()
        End Sub

        Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UndoMenu.Click
            Me.Undo()
        End Sub

        Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OverWriteMenu.Click
            Dim chk As Boolean
            ' Reports the opposite of the current check; the container then sets that check on
            ' every row, this one included, through OnOverWriteMenuClick.
            If Me.OverWriteMenu.Checked = True Then
                chk = False
            Else
                chk = True
            End If
            RaiseEvent OverWriteMenuClick(chk)
        End Sub

        '** 1-(3-B-7)起動中の画面のヘルプを表示する
        Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenu.Click

            ' The form is switched into item-help mode before help is shown; the cast matches the
            ' Popup rule that enables this item only on a FormBase.
            HelpController.Instance.SetItemHelpMode(CType(Me.FindForm(), FormBase))
            ' Parent is cast to JalnorexMultiLineTextBox, so a row must sit directly inside
            ' that control.
            If CType((Me.Parent), JalnorexMultiLineTextBox).GetHelpControl Is Nothing Then
                ' 自分の親のHelpControlが指定されて無い時、親のItemHelpを表示する
                HelpController.Instance.ShowItemHelp(Me.Parent)
            Else
                ' 自分の親のHelpControlのItemHelpを表示する
                HelpController.Instance.ShowItemHelp(CType((Me.Parent), JalnorexMultiLineTextBox).GetHelpControl)
            End If

        End Sub

        Private Sub SingleLineTextBox_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            ' Plain Enter, with any modifier except Ctrl, leaves the whole control: Shift goes
            ' backward and anything else forward. TextChangedEvent is raised first, so the
            ' container has synced and re-wrapped the text before focus moves away.
            If e.KeyCode = Keys.Enter AndAlso _
              e.Modifiers <> Windows.Forms.Keys.Control Then

                Dim forword As Boolean
                forword = e.Modifiers <> Keys.Shift

                ' イベントがコードにより変更されることの抑止
                e.Handled = True

                RaiseEvent TextChangedEvent(m_FieldId, Me.SelectionStart)

                RaiseEvent OnKeyDownEvent(forword)
            End If

        End Sub


        Private Sub SingleLineTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
            '入力でEnterが扱われていることの抑止
            IsEnter = True
        End Sub

        ''' <summary>
        ''' SetText2 applies the alignment format again to the text as it stands when focus leaves
        ''' the row.
        ''' </summary>
        Private Sub SingleLineTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
            ' フォーカスを失った場合にスペース埋めによる右寄せ・中央揃えのメニューチェック状態を制御する
            SetText2()
        End Sub
        Private Sub SingleLineTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
            ' Only a Cr key press keeps IsEnter set; the empty branch leaves the flag as it is.
            If IsEnter And e.KeyChar = ControlChars.Cr Then
                '入力でEnterが扱われていることに起因する文字列の除去
            Else
                IsEnter = False
            End If

        End Sub

        Private Sub SingleLineTextBox_Click(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles Me.Click
            Dim me2 As SingleLineTextBox
            me2 = CType(sender, SingleLineTextBox)
            RaiseEvent ClickEvent(me2.m_FieldId, me2.SelectionStart)

        End Sub

        ''' <summary>
        ''' Does not call the base OnClick. ClickEvent lets the container move the caret to the
        ''' nearest suitable row (OnClickChild), and OnClickEvent passes the click to the
        ''' container's OnClick wrapper.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)

            RaiseEvent ClickEvent(m_FieldId, Me.SelectionStart)
            RaiseEvent OnClickEvent(e)

        End Sub

        ''' <summary>
        ''' Passes the event to the container instead of the base handler; the container's wrapper
        ''' raises MouseDown on the container.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

            RaiseEvent OnMouseDownEvent(e)

        End Sub

        Private Sub SingleLineTextBox_ImeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ImeModeChanged
            ' Reports the row's new IME mode to the container unless the container itself is
            ' changing it.
            If Not Me.m_ImeModeChangingByMultiLintText Then
                RaiseEvent ImeModeChangeEvent(CType(sender, Edit).ImeMode)
            End If
        End Sub

        ''' <summary>
        ''' Friend, so the container can apply the same choice to every row; each row also handles
        ''' its own item through the Handles clause.
        ''' </summary>
        Friend Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
            Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
        End Sub

        Friend Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click
            Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Right

        End Sub
        Friend Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
            Me.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center

        End Sub

        ''' <summary>
        ''' Turns equalising on; SetText2 then formats the text through the IsEqualizeText setter.
        ''' </summary>
        Friend Sub EqualizeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EqualizeMenu.Click
            Me.IsEqualizeText = True
        End Sub


    End Class
#End Region
    Friend Class Utility
        ''' <summary>
        ''' A private constructor prevents instances; only the shared measuring function is used.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Measures text with GDI+ MeasureCharacterRanges on a Graphics for the given window
        ''' handle, inside a 9999 by 9999 layout box, and returns the bounds of the one range
        ''' covering the whole text. The region, Graphics and StringFormat objects are disposed
        ''' before the return.
        ''' </summary>
        Public Shared Function CalculateStringSize(ByVal handle As IntPtr, _
                                    ByVal font As Font, _
                                    ByVal text As String) As System.Drawing.Size
            Dim Ajust As Single
            Dim stringFmt As StringFormat = New StringFormat()
            Dim ch As CharacterRange() = {New CharacterRange(0, text.Length)}
            Dim regions As Region() = New Region(1) {}
            Dim layout As RectangleF = New RectangleF(0, 0, 9999, 9999)    ' Simulated max size.

            stringFmt.SetMeasurableCharacterRanges(ch)

            Dim g As Graphics = Graphics.FromHwnd(handle)
            regions = g.MeasureCharacterRanges(text, font, layout, stringFmt)
            ' The layout variable is reused to hold the bounds of the first region, which is the
            ' extent of the whole text.
            layout = regions(0).GetBounds(g)
            For Each rgn As Region In regions
                rgn.Dispose()
            Next
            g.Dispose()
            stringFmt.Dispose()

            ' Extra width proportional to the font size. Example: a 9-point font adds 9 / 8.25 *
            ' 3, about 3.27, so a measured width of 120.0 becomes CInt(123.27) = 123.
            Ajust = font.SizeInPoints / 8.25F * 3
            Return New System.Drawing.Size(CInt(layout.Width + Ajust), CInt(layout.Height))
        End Function
    End Class
End Class
