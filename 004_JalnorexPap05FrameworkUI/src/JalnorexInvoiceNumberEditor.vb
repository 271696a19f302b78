' Edits an invoice number as a checkbox for a "T" prefix plus a digit text box, and validates the
' digits with a check-digit test. The DBValue setter splits an incoming value into the checkbox
' and the digits. The getter rebuilds the number from the prefix box and the digits through
' SetInvoiceNumber, which is also called when the checkbox changes and when focus leaves.
' ErrorCheck runs on leave and on key exit, and KeyExit is raised only after the digits pass it.
' Help-mode clicks and cursors are passed to the shared HelpController.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

Public Class JalnorexInvoiceNumberEditor
    Implements IJalnorexHelpControl

    Private m_HelpControl As System.Windows.Forms.Control
    ''' <summary>
    ''' 右クリックメニュー
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents myContext As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' ヘルプ
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents HelpMenu As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' 請求書番号保持
    ''' </summary>
    ''' <remarks></remarks>
    Private _invoiceNumber As Object

    ''' <summary>
    ''' データベース用の値を返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DBValue() As Object
        Get
            ' Rebuilds from the current texts first, so typing after the setter is reflected; with
            ' the box checked and digits "1234" the result is "T1234".
            SetInvoiceNumber()
            ' Empty digits give DBNull even when the checkbox is ticked, so a lone "T" is never
            ' returned.
            If Me.txtDigit.Text = String.Empty Then Return DBNull.Value
            Return Me._invoiceNumber
        End Get
        Set(ByVal value As Object)
            Dim Work As String = NullReplace.NStr(value)
            If String.IsNullOrEmpty(Work) = False Then
                ' The prefix test ignores case, so "t1234" ticks the checkbox and leaves "1234" in
                ' the digit box.
                If Work.ToUpper().StartsWith("T") = True Then
                    Me.chkInvoiceJigyosha.Checked = True
                    Me.txtDigit.Text = Work.Substring(1)
                Else
                    Me.chkInvoiceJigyosha.Checked = False
                    Me.txtDigit.Text = Work
                End If
            Else
                Me.chkInvoiceJigyosha.Checked = False
                Me.txtDigit.Text = Work
            End If
            Me._invoiceNumber = value
        End Set
    End Property


    ''' <summary>
    ''' KeyExitイベントを発生
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event KeyExit(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs)

    ''' <summary>
    ''' クリック通知
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If HelpController.Instance.IsItemHelp = True Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            '基本処理
            MyBase.OnMouseDown(e)
        End If

    End Sub

    ''' <summary>
    ''' チェック変更時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkInvoiceJigyosha_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInvoiceJigyosha.CheckedChanged
        If Me.chkInvoiceJigyosha.Checked = False Then
            txtInvoiceJigyosha.Text = String.Empty
        Else
            txtInvoiceJigyosha.Text = "T"
        End If
        SetInvoiceNumber()
    End Sub

    ''' <summary>
    ''' チェックキーダウン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkInvoiceJigyosha_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkInvoiceJigyosha.KeyDown
        ' Enter moves on from the checkbox: Shift+Enter goes to the previous control in the form's
        ' order, and plain Enter goes to the digit box. Handled stops the key from being processed
        ' further.
        If e.KeyCode = Keys.Enter Then
            If e.Modifiers = Keys.Shift Then
                Me.FindForm.SelectNextControl(Me, False, True, True, True)
            Else
                Me.txtDigit.Focus()
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' フォーカスが得られたら選択状態とする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtDigit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDigit.Enter
        DirectCast(sender, JalnorexTextEditor).SelectAll()
    End Sub

    ''' <summary>
    ''' キー離脱時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtDigit_KeyExit(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs) Handles txtDigit.KeyExit
        ' On a failed check, ErrorCheck has already put focus back on the digits, so the key exit
        ' is not passed on.
        If ErrorCheck() = False Then Exit Sub
        RaiseEvent KeyExit(sender, e)
    End Sub

    ''' <summary>
    ''' 貼り付け動作時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MyPaste() Handles txtDigit.MyPaste
        ' Work keeps the original clipboard text so it can be restored after the paste.
        Dim Work As String = String.Empty
        If System.Windows.Forms.Clipboard.ContainsText() Then
            'クリップボード内容を退避
            Work = System.Windows.Forms.Clipboard.GetText()
            ' When the text starts with "T", the checkbox is ticked and the clipboard is briefly
            ' replaced by the text without it, so only the digits are pasted. Other text is pasted
            ' as is, and the checkbox is left alone.
            If Work.ToUpper().StartsWith("T") Then
                Me.chkInvoiceJigyosha.Checked = True
                System.Windows.Forms.Clipboard.SetDataObject(Work.Substring(1))
            End If
            Me.txtDigit.Paste()
            ' Puts the original text back on the clipboard, including any "T".
            System.Windows.Forms.Clipboard.SetDataObject(Work)
        End If
    End Sub

    ''' <summary>
    ''' フォーカスが外れる場合にエラーチェック実行
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Refreshes the stored number before checking. The check result is not used here; a
        ' failure only shows the error on the digit box.
        SetInvoiceNumber()
        ErrorCheck()
    End Sub

    ''' <summary>
    ''' ヘルプメニュークリック通知
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' Expects the host form to be a FormBase, because DirectCast throws on any other form
        ' type.
        HelpController.Instance.SetItemHelpMode(DirectCast(Me.FindForm, FormBase))
        HelpController.Instance.ShowItemHelp(Me)
    End Sub

    ''' <summary>
    ''' ヘルプコントロールを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    ''' <summary>
    ''' ヘルプコントロールを設定する
    ''' </summary>
    ''' <param name="HelpControl"></param>
    ''' <remarks></remarks>
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    ''' <summary>
    ''' カーソルを通常カーソルに戻す
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Resets the cursor only while item help mode is active.
        If HelpController.Instance.IsItemHelp = False Then Exit Sub
        Me.ResetCursor()
    End Sub

    ''' <summary>
    ''' カーソルをヘルプカーソルにする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Does nothing while item help is already active.
        If HelpController.Instance.IsItemHelp = True Then Exit Sub
        Me.Cursor = Cursors.Arrow
        Me.Cursor = Cursors.Help
    End Sub

    ''' <summary>
    ''' 請求書番号を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInvoiceNumber()
        Me._invoiceNumber = String.Concat(Me.txtInvoiceJigyosha.Text, Me.txtDigit.Text)
    End Sub

    ''' <summary>
    ''' 妥当性チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ErrorCheck() As Boolean
        ' Clears any earlier error first, so a valid or empty entry leaves no stale error mark.
        Me.txtDigit.ClearError()
        ' An empty entry counts as valid and matches the DBNull result of DBValue.
        If Me.txtDigit.Text.Length = 0 Then Return True
        Dim DigitCalc As FwkConst.CheckDigitKbn = MyNumber.IsCheckDigitCalcErr(Me.txtDigit.Text, True)
        ' Every result other than GoodCheckDigit fails. The error is set, focus returns to the
        ' digits, and the tip is shown.
        If DigitCalc <> FwkConst.CheckDigitKbn.GoodCheckDigit Then
            Me.txtDigit.SetError("入力エラー", "番号が正しくありません。")
            Me.txtDigit.Focus()
            Me.txtDigit.ShowTip()
            Return False
        End If
        Return True
    End Function

End Class
