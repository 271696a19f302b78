' Edits a 13-character corporate number as four text boxes of 1, 4, 4 and 4 characters, and keeps
' the joined value in m_Text. The Text setter and DisplayGuide split a value into the boxes.
' SetText joins the boxes back when a box is left or when ErrorCheck passes its length test, so
' Text can lag the boxes until then. Key handlers move focus between boxes as they fill. The
' txtGuide focus handler uses m_GuideSkipFlg and the guide holder's IsNeedUpdate to send focus
' into the boxes, past the control or back out of it.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data


<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersion("11.60.0")> _
Public Class JalnorexHojinNumberEditor : Inherits UserControl : Implements IJalnorexHelpControl

#Region "Private変数"
    'テキストプロパティ
    Private m_Text As String = Nothing
    '読み取り専用プロパティ
    Private m_ReadOnly As Boolean = False
    'ガイド読み込みフラグ
    Private m_IsGuideLoadEnable As Boolean = True
    'ＩＤプロパティ
    Private m_NextControlID As String = Nothing
    '選択データホルダー
    Private m_GuideDataHolder As FwkHojinNumberDataHolder = New FwkHojinNumberDataHolder
    '選択画面インスタンス
    Private m_GuideInstance As frmFwkHojinNumberSelect = Nothing
    'ガイド制御可否フラグ
    Private m_GuideControlFlg As Boolean = False
    'ガイドをスキップするか判定するフラグ
    Private m_GuideSkipFlg As Boolean = False
#End Region

#Region "Privateプロパティ"
    ''' <summary>
    ''' Holds whatever control was passed to SetHelpControl; GetHelpControl returns it unchanged.
    ''' </summary>
    Private m_HelpControl As Control
#End Region

#Region "VB.NETコンポーネントデザイナで使用するコントロール"
    Private WithEvents myContext As ContextMenu
    Private WithEvents HelpMenu As MenuItem
#End Region

#Region "入力項目におけるエラーチェック制御判定フラグ"
    '入力項目におけるエラーチェックの際、フォーカスセットするかしないか
    Private IsFocusSetByErrorCheck As Boolean = True
#End Region

    ''' <summary>
    ''' Set by txtDigit_KeyDown when a digit will fill a box and consumed by txtDigit_KeyUp, so
    ''' focus moves only after the keystroke has landed in the box.
    ''' </summary>
    Private isNextFocus As Boolean = False

#Region "Publicプロパティ"
    ''' <summary>
    ''' 法人番号を取得 または設定します。
    ''' </summary>
    <Description("法人番号を取得 または設定します。"), DefaultValue(""), Category("Jalnorex")> _
    Public Shadows Property Text() As String
        Get
            ' Returns the last assigned or joined value, not a live read of the boxes; only the
            ' setter, DisplayGuide and SetText refresh it.
            Return m_Text
        End Get
        Set(ByVal value As String)
            ' Null and empty both clear the value and every box; a value of any other length than
            ' 13 is ignored, leaving m_Text and the boxes unchanged.
            If String.IsNullOrEmpty(value) Then
                m_Text = String.Empty
                txtCheckDigit.Text = String.Empty
                txt1stDigit.Text = String.Empty
                txt2ndDigit.Text = String.Empty
                txt3rdDigit.Text = String.Empty
            ElseIf value.Length = 13 Then
                m_Text = value
                ' Splits by position: character 0 goes to the check-digit box, and characters 1-4,
                ' 5-8 and 9-12 go to the other three boxes.
                txtCheckDigit.Text = m_Text.Substring(0, 1)
                txt1stDigit.Text = m_Text.Substring(1, 4)
                txt2ndDigit.Text = m_Text.Substring(5, 4)
                txt3rdDigit.Text = m_Text.Substring(9, 4)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 法人番号を入力（または選択）後にフォーカス移動するコントロールIDを設定します。
    ''' </summary>
    <Description("法人番号を入力（または選択）後にフォーカス移動するコントロールIDを設定します。設定しない場合はTabオーダー順の次コントロールとなります。"), Category("Jalnorex"), DefaultValue("")> _
    Public Property NextControlID() As String
        Get
            Return m_NextControlID
        End Get
        Set(ByVal value As String)
            m_NextControlID = value
        End Set
    End Property

    ''' <summary>
    ''' 法人番号全体を読み取り専用にするかどうかを取得または設定します。
    ''' </summary>
    <Category("Jalnorex"), Description("法人番号全体を読み取り専用にするかどうかを取得または設定します。"), DefaultValue(False)> _
    Public Property ReadOnlyAll() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            m_ReadOnly = value
            Me.TabStop = Not value
            ' Only toggled when Load left the guide enabled, so clearing read-only never
            ' re-enables a guide that Load switched off.
            If m_IsGuideLoadEnable Then
                txtGuide.Enabled = Not value
            End If
            For Each ctl As JalnorexTextEditorForUserControl In New JalnorexTextEditorForUserControl() {txtCheckDigit, txt1stDigit, txt2ndDigit, txt3rdDigit}
                ctl.TabStop = Not value
                ctl.ReadOnly = value
                ' Read-only boxes get a fixed tinted background and editable ones white; the
                ' foreground is forced to black either way, overwriting any error colouring.
                ctl.BackColor = If(value, Color.FromArgb(220, 210, 255), Color.White)
                ctl.ForeColor = Color.Black
            Next
        End Set
    End Property
#End Region

#Region "Publicメソッド"
    ''' <summary>
    ''' ガイドを表示する
    ''' </summary>
    ''' <param name="nameKey">会社名キー</param>
    ''' <param name="addressKey">所在地キー</param>
    ''' <remarks></remarks>
    Public Sub DisplayGuide(ByVal nameKey As String, ByVal addressKey As String)
        Try
            'インスタンス作成
            m_GuideInstance = New frmFwkHojinNumberSelect
            m_GuideInstance.TargetControl = Me
            With m_GuideDataHolder
                .KeyCompanyName = nameKey                       '会社名キー
                .KeyAddress = addressKey                        '所在地キー
                ' Stays False unless the dialog sets it; after the dialog closes it keeps its
                ' value, and txtGuide_GotFocus reads it to decide where focus goes.
                .IsNeedUpdate = False                           '更新識別子
                .SelectHojinNumber = ""                         '選択項目-法人番号
                .SelectCompanyName = ""                         '選択項目-会社名
                .SelectAddress = ""                             '選択項目-所在地
            End With
            '編集画面表示
            FormController.Instance.ShowDialog(m_GuideInstance, Me.ParentForm, m_GuideDataHolder)
            If m_GuideDataHolder.IsNeedUpdate Then              '更新判定
                m_Text = m_GuideDataHolder.SelectHojinNumber
                txtCheckDigit.Text = m_Text.Substring(0, 1)
                txt1stDigit.Text = m_Text.Substring(1, 4)
                txt2ndDigit.Text = m_Text.Substring(5, 4)
                txt3rdDigit.Text = m_Text.Substring(9, 4)
            End If
        Catch ex As Exception
            ' Exceptions from the dialog or the split are logged and swallowed, so callers get no
            ' signal that the guide failed.
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
        End Try
    End Sub
#End Region

#Region "Essam標準テキストエディタ"
    Private Sub txtGuide_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGuide.GotFocus
        If m_ReadOnly = True Then
            Exit Sub
        End If

        ' Armed by Escape or Shift+Tab in the check-digit box; it is consumed once, and focus
        ' moves backwards past this control instead of into the boxes.
        If m_GuideSkipFlg Then
            m_GuideSkipFlg = False
            Me.ParentForm.SelectNextControl(Me, False, True, True, True)
            Exit Sub
        End If

        ' m_GuideControlFlg is True only while the base OnGotFocus runs, so a nested call of this
        ' handler during it skips the base call.
        If Not m_GuideControlFlg Then
            m_GuideControlFlg = True
            MyBase.OnGotFocus(e)
            m_GuideControlFlg = False
        End If

        ' Once a guide selection has been applied, focus skips past the control, to NextControlID
        ' if set or else to the next tab-order control; without a selection, typing starts at the
        ' check-digit box.
        If m_GuideDataHolder.IsNeedUpdate Then    '更新判定
            If m_NextControlID <> "" Then
                UIUtil.FindControl(Me.ParentForm, m_NextControlID).Focus()
            Else
                Me.FindForm.SelectNextControl(Me, True, True, True, True)
            End If
        Else
            Me.txtCheckDigit.Focus()
        End If
    End Sub

    Private Sub txtDigit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCheckDigit.KeyDown, txt1stDigit.KeyDown, txt2ndDigit.KeyDown, txt3rdDigit.KeyDown
        '数字・テンキー
        If (e.KeyCode >= 48 And e.KeyCode <= 57) _
         Or (e.KeyCode >= 96 And e.KeyCode <= 105) Then
            '数字入力の時点で最後の文字数でなければフォーカス次へ
            If CType(sender, JalnorexTextEditor).Text.Length = CType(sender, JalnorexTextEditor).MaxLength - 1 Then
                ' KeyDown fires before the digit is inserted, so a length of MaxLength - 1 means
                ' this key fills the box; for example, three characters in a four-character box. A
                ' selection length of 3 suppresses the move.
                If CType(sender, JalnorexTextEditor).SelectionLength <> 3 Then
                    isNextFocus = True
                End If
            End If
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Right Then
            If CType(sender, JalnorexTextEditor).Text.Length = CType(sender, JalnorexTextEditor).SelectionStart Then
                Me.FindForm.SelectNextControl(CType(sender, JalnorexTextEditor), True, True, True, True)
            End If
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Left Then
            ' Left arrow never leaves the check-digit box, the first box; in the other boxes, a
            ' caret at position 0 moves focus to the previous control.
            If CType(sender, JalnorexTextEditor).Name = Me.txtCheckDigit.Name Then
                Exit Sub
            End If

            If CType(sender, JalnorexTextEditor).SelectionStart = 0 Then
                Me.FindForm.SelectNextControl(CType(sender, JalnorexTextEditor), False, True, True, True)
            End If
        End If
    End Sub

    Private Sub txtDigit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCheckDigit.KeyUp, txt1stDigit.KeyUp, txt2ndDigit.KeyUp, txt3rdDigit.KeyUp
        If isNextFocus Then
            isNextFocus = False
            ' Filling the last box leaves the whole control and honours NextControlID; filling any
            ' other box moves to the next control in tab order.
            If CType(sender, JalnorexTextEditor).Name = txt3rdDigit.Name Then
                If m_NextControlID <> "" Then
                    UIUtil.FindControl(Me.ParentForm, m_NextControlID).Focus()
                Else
                    Me.FindForm.SelectNextControl(Me, True, True, True, True)
                End If
            Else
                Me.FindForm.SelectNextControl(CType(sender, JalnorexTextEditor), True, True, True, True)
            End If
        End If
    End Sub

    Private Sub txtCheckDigit_KeyExit(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs) Handles txtCheckDigit.KeyExit                'キャンセルキー
        ' txtGuide_GotFocus consumes this flag; txtDigit_Enter and leaving the control clear it.
        If e.Key = GrapeCity.Win.Input.ExitKeys.Escape Or e.Key = GrapeCity.Win.Input.ExitKeys.ShiftTab Then            '[escキー/shift+tabキー]押下時のフラグ制御
            m_GuideSkipFlg = True
        End If
    End Sub

    Private Sub JalnorexHojinNumberEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        m_GuideSkipFlg = False

        ' Runs the full check with focus setting on, so an invalid number pulls focus back to the
        ' offending box; the result is not otherwise used.
        If Me.ErrorCheck = False Then
            Return
        End If
    End Sub

    Private Sub txtDigit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCheckDigit.Enter, txt1stDigit.Enter, txt2ndDigit.Enter, txt3rdDigit.Enter
        m_GuideSkipFlg = False
        CType(sender, JalnorexTextEditor).SelectAll()
    End Sub

    Private Sub txtCheckDigit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCheckDigit.Leave
        ' Only a fully filled number is checked on leaving a box. ErrorCheck joins the boxes
        ' before its check-digit test, so a passing check can return without SetText.
        If Me.IsFullInput Then
            If Me.ErrorCheckByNoFocusSet = True Then
                Return
            End If
        End If

        ' Partial input is joined as it is, so Text can hold fewer than 13 characters.
        Me.SetText()
    End Sub

    Private Sub txt1stDigit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt1stDigit.Leave
        If Me.IsFullInput Then
            If Me.ErrorCheckByNoFocusSet = True Then
                Return
            End If
        End If

        Me.SetText()
    End Sub

    Private Sub txt2ndDigit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt2ndDigit.Leave
        If Me.IsFullInput Then
            If Me.ErrorCheckByNoFocusSet = True Then
                Return
            End If
        End If

        Me.SetText()
    End Sub

    Private Sub txt3rdDigit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt3rdDigit.Leave
        If Me.IsFullInput Then
            If Me.ErrorCheckByNoFocusSet = True Then
                Return
            End If
        End If

        Me.SetText()
    End Sub

    Private Sub SetText()
        ' Concatenates without validation or padding; four empty boxes give an empty string.
        m_Text = txtCheckDigit.Text & txt1stDigit.Text & txt2ndDigit.Text & txt3rdDigit.Text
    End Sub

    Private Function IsFullInput() As Boolean
        If txtCheckDigit.MaxLength = txtCheckDigit.Text.Length AndAlso _
           txt1stDigit.MaxLength = txt1stDigit.Text.Length AndAlso _
           txt2ndDigit.MaxLength = txt2ndDigit.Text.Length AndAlso _
           txt3rdDigit.MaxLength = txt3rdDigit.Text.Length Then
            Return True
        End If

        Return False
    End Function

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If

        ' Acts only while item help mode is on; SetHelpCursor acts only while it is off.
        Me.ResetCursor()
    End Sub

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp = True Then
            Return
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Cursor = System.Windows.Forms.Cursors.Help
    End Sub

    ''' <summary>
    ''' Checks in stages and stops at the first failure: an all-empty number passes, then every box
    ''' must be full, then the joined number must pass MyNumber.IsCheckDigitCalcErr. A failing box
    ''' is marked and shows its tip, and it gets focus only when IsFocusSetByErrorCheck is True.
    ''' </summary>
    Public Function ErrorCheck() As Boolean
        Dim aryJalnorexTextEditorForUserControl() As JalnorexTextEditor = {txtCheckDigit, txt1stDigit, txt2ndDigit, txt3rdDigit}
        Dim i As Integer

        'エラークリア処理
        Dim CheckLegth As Integer
        CheckLegth = 0

        For i = 0 To aryJalnorexTextEditorForUserControl.Length - 1
            aryJalnorexTextEditorForUserControl(i).ClearError()
            CheckLegth += aryJalnorexTextEditorForUserControl(i).Text.Length
        Next

        ' Box 0's colours, just reset by ClearError, are copied to the others so all four look
        ' alike before a new error is marked.
        For i = 1 To aryJalnorexTextEditorForUserControl.Length - 1
            aryJalnorexTextEditorForUserControl(i).ForeColor = aryJalnorexTextEditorForUserControl(0).ForeColor
            aryJalnorexTextEditorForUserControl(i).BackColor = aryJalnorexTextEditorForUserControl(0).BackColor
        Next

        '全ての項目が未入力の場合は何もエラーチェックをしない
        If CheckLegth = 0 Then
            ' An entirely empty number is valid, and SetText stores an empty string.
            Me.SetText()
            Return True
        End If

        'データがある場合は文字数が足りない場合にチェック
        For i = 0 To aryJalnorexTextEditorForUserControl.Length - 1
            ' Only the first short box is marked; for example, with 3 characters in the second
            ' box, that box gets the error and the boxes after it are not examined.
            If aryJalnorexTextEditorForUserControl(i).Text.Length <> aryJalnorexTextEditorForUserControl(i).MaxLength Then   '文字数比較
                aryJalnorexTextEditorForUserControl(i).SetError("入力エラー", "入力が不足しています。") '桁不足の時
                If Me.IsFocusSetByErrorCheck Then
                    aryJalnorexTextEditorForUserControl(i).Focus()
                End If
                aryJalnorexTextEditorForUserControl(i).ShowTip()
                Return False
            End If
        Next

        ' Joined before the check-digit test because that test reads Text, which returns m_Text.
        Me.SetText()

        '法人番号エラーチェック
        Dim calcResult As FwkConst.CheckDigitKbn = MyNumber.IsCheckDigitCalcErr(Me.Text, True)
        ' Error marks the whole number: the error goes on box 0 and its colours are copied to the
        ' others. Not leads to a digits-only search per box. Any other result passes.
        Select Case calcResult
            Case FwkConst.CheckDigitKbn.Error
                '法人番号エラー処理
                aryJalnorexTextEditorForUserControl(0).SetError("入力エラー", "法人番号エラーが発生しています。")
                For i = 1 To aryJalnorexTextEditorForUserControl.Length - 1
                    aryJalnorexTextEditorForUserControl(i).ForeColor = aryJalnorexTextEditorForUserControl(0).ForeColor
                    aryJalnorexTextEditorForUserControl(i).BackColor = aryJalnorexTextEditorForUserControl(0).BackColor
                Next
                If Me.IsFocusSetByErrorCheck Then
                    aryJalnorexTextEditorForUserControl(0).Focus()
                End If
                Me.txtCheckDigit.ShowTip()
                Return False
            Case FwkConst.CheckDigitKbn.[Not]
                '数値の他に入力されている場合
                For i = 0 To aryJalnorexTextEditorForUserControl.Length - 1
                    ' The first box with a character outside 0-9 is marked; this case returns
                    ' False even when no box matches.
                    If Not System.Text.RegularExpressions.Regex.IsMatch(aryJalnorexTextEditorForUserControl(i).Text, "^[0-9]+$") Then
                        aryJalnorexTextEditorForUserControl(i).SetError("入力エラー", "数値以外が入力されています。")
                        If Me.IsFocusSetByErrorCheck Then
                            aryJalnorexTextEditorForUserControl(i).Focus()
                        End If
                        aryJalnorexTextEditorForUserControl(i).ShowTip()
                        Exit For
                    End If
                Next
                Return False
            Case Else
                Return True
        End Select
    End Function

    Private Function ErrorCheckByNoFocusSet() As Boolean
        'フォーカスを移動させないエラーチェック
        Me.IsFocusSetByErrorCheck = False
        ' Focus setting is off for this one call only, so a check run from a box's Leave does not
        ' pull focus back while it moves elsewhere.
        ErrorCheckByNoFocusSet = Me.ErrorCheck
        Me.IsFocusSetByErrorCheck = True

        Return ErrorCheckByNoFocusSet
    End Function
#End Region

#Region "VB.Net ユーザーコントロール デフォルト動作"
    ''' <summary>
    ''' MouseDownイベントをオーバーライドし、ヘルプモードの判定を行います。
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        'アイテムヘルプモード時(ヘルプグループ表示時)
        'アイテムヘルプを表示(イベントキャンセル)
        If HelpController.Instance.IsItemHelp Then
            ' In item help mode a click shows this control's help and skips the base handler, so
            ' MouseDown is not raised.
            HelpController.Instance.ShowItemHelp(Me)
            Return
        End If
        'デフォルト動作(イベント発行)
        MyBase.OnMouseDown(e)
    End Sub
#End Region

#Region "VB.Net ユーザーコントロール デフォルト動作"
    ''' <summary>
    ''' ヘルプメニュークリック時にヘルプグループを切換え、アイテムヘルプを表示します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        'ヘルプグループクリックイベント
        'アイテムヘルプモードの設定(イベントキャンセル)
        HelpController.Instance.SetItemHelpMode(Me.FindForm)
        'アイテムヘルプを表示(イベントキャンセル)
        HelpController.Instance.ShowItemHelp(Me)
    End Sub
#End Region


    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Private Sub JalnorexHojinNumberEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped in the designer, so the parent form cast and the version lookup run only at run
        ' time.
        If Me.DesignMode = True Then
            Exit Sub
        End If

        '会社名検索ガイドの起動判定
        Dim m_IsGuideEnable As Boolean = True

        'ガイドを使用する場合
        Dim m_SearchVersionData As New Dictionary(Of String, String) From
            {
                {"Hcs", "28.0.0"},
                {"Htt", "27.1.50"}
            }

        Dim m_UserContext As UserContextData = DirectCast(Me.ParentForm, FormBase).UserContext
        With m_UserContext
            'KEYに含まれる場合、バージョンの比較判定を行う
            If m_SearchVersionData.Keys.Contains(.SubSystemID) Then
                ' Only subsystem IDs in the table above are looked up. If CompareRevision of the
                ' latest revision against the listed value returns -1, the guide is disabled; for
                ' any other ID it stays enabled.
                Dim m_VersionControlLogic As New ServiceGateway.FwkVersionControlLogicGW
                Dim m_Revision As String = m_VersionControlLogic.GetSubSystemVersionHistory(m_UserContext, .SubSystemID).MaxVersionData.Revision

                'バージョン高い場合
                If Jalnorex.Pap05.Framework.Library.Strings.CompareRevision(m_Revision, m_SearchVersionData.Item(.SubSystemID)) = -1 Then
                    'コントロールの使用が可能
                    m_IsGuideEnable = False
                End If
            End If
        End With

        ' m_IsGuideLoadEnable records this result so that ReadOnlyAll respects it later.
        txtGuide.Enabled = m_IsGuideEnable
        m_IsGuideLoadEnable = m_IsGuideEnable
    End Sub
End Class
