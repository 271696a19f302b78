' Dialog that searches corporate numbers by company name and address through CloudUtil and lists
' the hits in a sheet. It hands the chosen row back to the caller through a shared data holder. On
' load it reads the holder's key values, restores the saved window position and runs a search at
' once when a company name is already set. The search handler fills the sheet, and its Finally
' block decides whether OK is enabled and where focus goes. OK, Enter on the sheet and
' double-click all copy the active row into the holder, and Cancel clears it. Closing turns the
' holder's IsNeedUpdate flag into the DialogResult.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.EpapCloud.CommonWebapi.Model
Imports GrapeCity.Win.ElTabelle

<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersion("12.5.0")> _
Public Class frmFwkHojinNumberSelect

    ' 参照される画面項目
    Private Enum HojinNumberSheetColumnIndex
        ''' <summary>
        ''' Zero-based sheet column indexes (Number 0, Name 1, KokunaiAddress 2, KokugaiAddress 3).
        ''' The search fills all four, but UpdateDataHolder copies back only the first three.
        ''' </summary>
        Number = 0
        Name
        KokunaiAddress
        KokugaiAddress
    End Enum

    ''' <summary>
    ''' Typed view of the base DataHolder, cast once in MyLoad and set to Nothing in MyFormClosed.
    ''' Every handler that reads or writes the selection assumes it is set between those two points.
    ''' </summary>
    Private m_MyDataHolder As FwkHojinNumberDataHolder

    ' ************************************************************
    '  遷移元から引数値を取得する
    ' ************************************************************
    Public Property TargetControl() As System.Windows.Forms.Control
    ' ************************************************************
    ' フォームロード時
    ' ************************************************************
    Private Sub MyLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every failure in the load steps ends in ShowException, which logs it and shows a message
        ' instead of letting the form fail to open.
        Try
            ' デザインモード中はリターンする
            If Me.DesignMode = True Then
                ' Returning here skips every runtime-only step below, including the data holder
                ' cast, which would fail with no real DataHolder.
                Return
            End If

            ' =================================================
            ' ガイド表示用のキーを設定
            ' =================================================
            If String.IsNullOrEmpty(Me.FormID.Trim) Then Me.FormID = Me.Owner.Name
            ' Each fallback reads Owner.Name, so a form opened with an empty FormID or HelpID
            ' needs an Owner. These two values form part of the key that LoadGuideInfo and
            ' SaveGuideInfo use.
            If String.IsNullOrEmpty(Me.HelpID.Trim) Then Me.HelpID = Me.Owner.Name

            ' 項目ヘルプメニュー非表示(自明であるため)
            Me.HideHelpMenu(txtCompanyName.ContextMenu)
            ' HideHelpMenu walks each control's ContextMenu, so all five controls are expected to
            ' carry one.
            Me.HideHelpMenu(txtAddress.ContextMenu)
            Me.HideHelpMenu(btnSearch.ContextMenu)
            Me.HideHelpMenu(btnOk.ContextMenu)
            Me.HideHelpMenu(btnCancel.ContextMenu)

            ' =================================================
            ' フォームの画面の大きさ設定
            ' =================================================
            ' 最小サイズは設計時のサイズ、最大サイズは画面のサイズとする
            Me.MinimumSize = New Size(Me.Width, Me.Height)
            ' The bounds come from the screen that holds the form, so the form can grow up to that
            ' monitor's full size but never shrink below its designed size.
            Me.MaximumSize = New Size(Screen.GetBounds(Me).Width, Screen.GetBounds(Me).Height)

            ' =================================================
            ' タイトル設定
            ' =================================================
            Me.Text = "法人番号選択"
            ' If the caller supplied a holder of another type, CType throws InvalidCastException
            ' here, and the Catch below reports it.
            m_MyDataHolder = CType(Me.DataHolder, FwkHojinNumberDataHolder)

            ' ================================================================
            ' ガイド読込
            ' ================================================================
            LoadGuideInfo()

            ' ================================================================
            ' ガイド保存
            ' ================================================================
            AddHandler LocationChanged, AddressOf MyLocationChanged

            ' ================================================================
            ' 初期値設定
            ' ================================================================
            Me.txtCompanyName.Text = Me.m_MyDataHolder.KeyCompanyName
            ' The address key passes through the library's RemoveSpace before it is shown, so the
            ' box may not match the holder value character for character.
            Me.txtAddress.Text = Jalnorex.Pap05.Framework.Library.Strings.RemoveSpace(Me.m_MyDataHolder.KeyAddress)

            ' 法人番号シートは、行数 0 にしておく
            Me.shtHojinNumberList.MaxRows = 0
            ' Starting at zero rows means OK has nothing to select until a search fills the sheet.
            Me.shtHojinNumberList.Controller.InitCell()

            ' =================================================
            ' OK ボタンを無効にしておく
            ' =================================================
            Me.btnOk.Enabled = False

            '------------------------------------------------------------------------------
            '変更履歴
            '2023/9/8検索が漏れていた
            '       初期値に値が入っている時検索する
            '------------------------------------------------------------------------------
            ' 初期値に値が入っている時検索する
            If String.IsNullOrEmpty(Me.txtCompanyName.Text) = False Then
                ' The search runs synchronously inside Load, with its progress dialog and its
                ' Finally-block focus handling. When it runs, that focus choice replaces selecting
                ' the company name box.
                Call btnSearch_Click(btnSearch, EventArgs.Empty)
            Else
                ' With no preset name, focus starts in the name box, and the sheet stays empty
                ' until the user searches.
                Me.txtCompanyName.Select()
            End If

        Catch ex As Exception
            Me.ShowException("Load 時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' フォームの位置変更時
    ' ************************************************************
    Private Sub MyLocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' Position, size and column widths are saved each time the form moves, not only when it
        ' closes. That includes the move that LoadGuideInfo makes while restoring the saved
        ' position.
        Try
            ' =================================================
            ' コントロールのガイド情報保存
            ' =================================================
            SaveGuideInfo()

        Catch ex As Exception
            Me.ShowException("LocationChanged 時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' フォームを閉じようとするとき
    ' ************************************************************
    Private Sub MyFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' DialogResult comes only from the holder flag, so closing with the window's close box
        ' gives OK if an earlier update set IsNeedUpdate. Otherwise the result is Cancel.
        Try
            ' 選択の有無で結果を設定する
            If Me.m_MyDataHolder.IsNeedUpdate Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If

        Catch ex As Exception
            Me.ShowException("FormClosing 時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' フォームクローズ時
    ' ************************************************************
    Private Sub MyFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Dropping the reference after close keeps later event code from writing into the caller's
        ' holder. Any handler that runs after this point would see Nothing.
        Try
            ' データホルダーの参照を解放する
            Me.m_MyDataHolder = Nothing

        Catch ex As Exception
            Me.ShowException("FormClosed 時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' OK ボタンクリック時
    ' ************************************************************
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' UpdateDataHolder runs before CloseMe because MyFormClosing reads IsNeedUpdate to choose
        ' the DialogResult.
        Try
            ' 選択値をデータホルダーに設定する
            Me.UpdateDataHolder()

            ' フォームを閉じる
            Me.CloseMe()

        Catch ex As Exception
            Me.ShowException("OK ボタン クリック時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' キャンセルボタンクリック時
    ' ************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Clearing first sets IsNeedUpdate to False, so MyFormClosing reports Cancel.
        Try
            ' データホルダーの選択値をクリアする
            Me.ClearDataHolder()

            ' フォームを閉じる
            Me.CloseMe()

        Catch ex As Exception
            Me.ShowException("キャンセルボタン クリック時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' 検索ボタンクリック時
    ' ************************************************************
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' The outer Finally at the end runs even after the early Returns below. On an empty name
        ' or a missing URL it re-enables Search, finds zero rows, disables OK and moves focus to
        ' Cancel.
        Try
            ' ==============================
            ' シートのクリア
            ' ==============================
            If 0 < shtHojinNumberList.MaxRows Then
                ' Scrolling back to the top-left cell happens before the row count drops to zero.
                shtHojinNumberList.TopLeft = New GrapeCity.Win.ElTabelle.Position(0, 0)
            End If

            '法人番号選択画面再利用時にデザイナで設定した言語がくずれるため
            'シートの初期化
            Me.shtHojinNumberList.MaxRows = 0
            Me.shtHojinNumberList.Controller.InitCell()

            ' ==============================
            ' ラベルのクリア
            ' ==============================
            Me.lblCount.Text = "0件"

            ' OKボタンの制御
            Me.btnOk.Enabled = False

            ' ==============================
            ' 会社名の入力チェック
            ' ==============================
            If String.IsNullOrEmpty(Me.txtCompanyName.Text) Then
                ' Without a company name no request is sent, and the sheet and count stay cleared.
                UIUtil.ShowMessage(UserContext, "Fwk_Err_HojinGuide_Name", "", "", "", "", "", "")
                Return
            End If

            ' ==============================
            ' 呼び出し先の URL か？
            ' ==============================
            Dim yurikago As New YurikagoUtil
            ' A missing URL ends the search quietly, before the Search button is disabled or a
            ' progress dialog is shown.
            If yurikago.GetYurikagoUrl() Is Nothing Then
                ' 法人番号が利用できない場合は処理中ダイアログは出さない
                Return
            End If

            ' 検索ボタンを一旦無効化する
            Me.btnSearch.Enabled = False
            ' Stays 0 unless the reply code is "00", so the count label shows "0件" for code "20".
            Dim totalCount As Integer = 0

            ' ==============================
            ' 検索中の表示
            ' ==============================
            Dim progressDialog As JalnorexProgressDialog = New JalnorexProgressDialog()
            Try
                progressDialog.Maximum = 100
                progressDialog.Value = 0
                progressDialog.Message = "サーバに接続中です。"
                progressDialog.Title = "法人番号検索"
                progressDialog.TextVisible = True
                progressDialog.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Default
                progressDialog.UseTimer = False
                progressDialog.UseWaitMessage = True
                ' The dialog is shown modeless and DoEvents lets it paint before GetCorpList
                ' blocks the UI thread for the request.
                progressDialog.Show(Me)
                Application.DoEvents()

                ' ==============================
                ' 法人番号を検索しシートを更新する
                ' ==============================
                Dim corporateNumberList As CorporateNumberListModel = New CloudUtil().GetCorpList(txtCompanyName.Text, String.Empty, txtAddress.Text)

                ' Reply codes are matched exactly as strings. "20" leaves the sheet empty, "00"
                ' fills it, "99" raises the server's message, and any other code raises an
                ' exception. Both throws reach the outer Catch after the progress dialog closes.
                If ("20").Equals(corporateNumberList.ReturnCode) Then
                    ' 処理なし
                ElseIf ("00").Equals(corporateNumberList.ReturnCode) Then
                    ' AllCount is the server's total, while the rows come from
                    ' CorporateNumbers.Count, so the label and the warning can reflect more hits
                    ' than the sheet shows.
                    totalCount = corporateNumberList.AllCount

                    Try
                        ' Redraw stays off while rows are sized and filled, and the inner Finally
                        ' turns it back on even if a cell assignment throws.
                        shtHojinNumberList.Redraw = False
                        shtHojinNumberList.MaxRows = corporateNumberList.CorporateNumbers.Count

                        'シート短縮項目出現対応として行の高さをセット
                        shtHojinNumberList.Rows.SetAllRowsHeight(24)
                        shtHojinNumberList.Controller.InitCell()

                        ' 法人番号シートの更新
                        Dim corpModel As CorporateNumberListModel.CorporateNumber = Nothing
                        ' Row i of the sheet mirrors item i of CorporateNumbers, one column per
                        ' enum index.
                        For i As Integer = 0 To corporateNumberList.CorporateNumbers.Count - 1
                            corpModel = corporateNumberList.CorporateNumbers(i)
                            shtHojinNumberList(HojinNumberSheetColumnIndex.Number, i).Value = corpModel.CorporateNumber
                            shtHojinNumberList(HojinNumberSheetColumnIndex.Name, i).Value = corpModel.Name
                            shtHojinNumberList(HojinNumberSheetColumnIndex.KokunaiAddress, i).Value = corpModel.Address
                            shtHojinNumberList(HojinNumberSheetColumnIndex.KokugaiAddress, i).Value = corpModel.AddressOutside
                            corpModel = Nothing
                        Next
                    Finally
                        shtHojinNumberList.Redraw = True
                    End Try
                ElseIf ("99").Equals(corporateNumberList.ReturnCode) Then
                    Throw New ApplicationException(corporateNumberList.ReturnMessage)
                Else
                    Throw New NotImplementedException("ColudUtil の ReturnCode が想定外です。")
                End If
            Finally
                ' The dialog is closed on every path, including the throws for codes "99" and
                ' unknown. DoEvents then lets the closed window disappear before any message box
                ' appears.
                If progressDialog IsNot Nothing Then
                    progressDialog.Close()
                    progressDialog = Nothing
                    Application.DoEvents()
                End If
            End Try

            ' 検索件数表示
            Me.lblCount.Text = String.Format("{0:#,0}件", totalCount)

            '100件以上検索された場合、警告を表示する
            If 100 < totalCount Then
                ' The check is strictly greater than 100, so exactly 100 hits shows no warning and
                ' 101 does.
                UIUtil.ShowMessage(UserContext, "Fwk_Err_HojinGuide_100over", "", "", "", "", "", "")
            End If

        Catch ex As Exception
            Me.ShowException("検索ボタン クリック時", ex)
        Finally
            ' 検索ボタンを有効に戻す
            Me.btnSearch.Enabled = True

            ' 見つかった行数によって、次にフォーカスするコントロールや、ハイライトモードを制御する
            If shtHojinNumberList.MaxRows = 1 Then
                ' 1 行しか見つからなかった場合
                shtHojinNumberList.KeepHighlighted = True

                ' 見つかった行を選択しておく
                shtHojinNumberList.Rows(0).Selected = True

                ' With a single hit, the row is pre-selected and highlighted so that OK, and Enter
                ' from the OK button, returns it without a click on the sheet.
                Me.btnOk.Enabled = True
                Me.btnOk.Select()
            ElseIf 2 <= shtHojinNumberList.MaxRows Then
                ' 2 行以上見つかった場合
                shtHojinNumberList.KeepHighlighted = False

                ' With several hits, OK stays off until the sheet gains focus, where
                ' shtHojinNumberList_Enter turns on highlighting and OK.
                Me.btnOk.Enabled = False
                Me.btnSearch.Select()
            Else
                ' 0 行の場合

                Me.btnOk.Enabled = False
                ' Zero rows covers a failed search, an empty result and the early Returns, so
                ' Cancel is the only useful next action.
                Me.btnCancel.Select()
            End If
        End Try
    End Sub

    ' ************************************************************
    ' シートのフォーカスを取得時
    ' ************************************************************
    Private Sub shtHojinNumberList_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles shtHojinNumberList.Enter
        Try
            ' フォーカスを獲得してよいとき
            If 0 < shtHojinNumberList.MaxRows Then
                ' KeepHighlighted doubles as the "row chosen" flag that UpdateDataHolder checks,
                ' so entering a non-empty sheet is what makes a selection count.
                shtHojinNumberList.KeepHighlighted = True
                Me.btnOk.Enabled = True
            Else
                shtHojinNumberList.KeepHighlighted = False
                Me.btnOk.Enabled = False
            End If

        Catch ex As Exception
            Me.ShowException("シートの Enter 時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' シートのセルをダブルクリック時
    ' ************************************************************
    Private Sub shtHojinNumberList_CellDoubleClick(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles shtHojinNumberList.CellDoubleClick
        Try
            ' 選択値をデータホルダーに設定する
            Me.UpdateDataHolder()

            ' フォームを閉じる
            Me.CloseMe()

        Catch ex As Exception
            Me.ShowException("シートの CellDoubleClick 時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' シートのキーダウンプレビュー時
    ' ************************************************************
    Private Sub shtHojinNumberList_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles shtHojinNumberList.PreviewKeyDown
        Try
            ' Enter in the sheet goes through the OK button's click handler, so it follows the
            ' same UpdateDataHolder and CloseMe path as a mouse click.
            If e.KeyCode = Keys.Enter Then Me.btnOk.PerformClick()

        Catch ex As Exception
            Me.ShowException("シートの PreviewKeyDown 時", ex)
        End Try
    End Sub

    ' ************************************************************
    ' 選択値をデータホルダーに設定する
    ' ************************************************************

    Private Sub UpdateDataHolder()
        ' シートが選択されている場合
        If (0 < shtHojinNumberList.MaxRows) AndAlso shtHojinNumberList.KeepHighlighted Then
            ' 行の選択がある場合
            Me.m_MyDataHolder.SelectHojinNumber = shtHojinNumberList(HojinNumberSheetColumnIndex.Number, shtHojinNumberList.ActivePosition.Row).Text
            ' All three values come from the active cell's row, not from the Selected state of a
            ' row. For a single hit, ActivePosition is assumed to be at row 0.
            Me.m_MyDataHolder.SelectCompanyName = shtHojinNumberList(HojinNumberSheetColumnIndex.Name, shtHojinNumberList.ActivePosition.Row).Text
            Me.m_MyDataHolder.SelectAddress = shtHojinNumberList(HojinNumberSheetColumnIndex.KokunaiAddress, shtHojinNumberList.ActivePosition.Row).Text
            ' Setting IsNeedUpdate is what makes MyFormClosing return OK to the caller.
            Me.m_MyDataHolder.IsNeedUpdate = True
        Else
            ' 行の選択がない場合
            Me.ClearDataHolder()
        End If
    End Sub

    ''' <summary>
    ''' Empty strings and a False flag are the holder state that the caller gets for "no selection",
    ''' both after Cancel and after OK with no highlighted row.
    ''' </summary>
    Private Sub ClearDataHolder()
        Me.m_MyDataHolder.SelectHojinNumber = String.Empty
        Me.m_MyDataHolder.SelectCompanyName = String.Empty
        Me.m_MyDataHolder.SelectAddress = String.Empty
        ' MyFormClosing maps this False value to DialogResult.Cancel.
        Me.m_MyDataHolder.IsNeedUpdate = False
    End Sub

    ''' <summary>
    ''' TrycatchしたExceptionを処理する
    ''' </summary>
    ''' <param name="eventName"></param>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Private Sub ShowException(ByVal eventName As String, ByVal ex As Exception)
        ' 1. ログに出力する
        Logger.Instance.WriteLine(LogLevel.Fatal, eventName & "にエラーが発生しました。" & ex.ToString)
        ' 2. 失敗したメッセージを表示する
        UIUtil.ShowErrorMessage(eventName & "にエラーが発生しました。" & vbCrLf & vbCrLf & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
    End Sub

    ''' <summary>
    ''' Only items whose text is exactly "項目ヘルプ" are hidden. Other menu items, and matching items in
    ''' submenus, keep their visibility.
    ''' </summary>
    Private Sub HideHelpMenu(ByVal targetContextMenu As ContextMenu)
        Dim helpMenuItem As MenuItem
        For Each helpMenuItem In targetContextMenu.MenuItems
            If ("項目ヘルプ").Equals(helpMenuItem.Text) Then
                helpMenuItem.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' フォームの開く位置をガイドから読込する
    ''' </summary>
    Private Sub LoadGuideInfo()
        ' Size and point start at zero, but they matter only if a saved entry exists. With no
        ' entry the form keeps its default position.
        Dim formSize As Size = New Size()
        formSize.Width = 0
        formSize.Height = 0

        Dim formPoint As Point = New Point()
        formPoint.X = 0
        formPoint.Y = 0

        Dim screenBounds As Rectangle = Screen.GetBounds(Me)

        Dim guideInfo As GuideInfoData
        If Me.TargetControl IsNot Nothing Then
            ' The lookup key is FormID, HelpID and the name of the target control, or the form's
            ' own name when no target control is set. SaveGuideInfo builds the same key, so saved
            ' and restored entries match.
            guideInfo = GuideController.Instance.GetGuideInfo(Me.FormID, Me.HelpID, Me.TargetControl.Name)
        Else
            guideInfo = GuideController.Instance.GetGuideInfo(Me.FormID, Me.HelpID, Me.Name)
        End If

        If guideInfo Is Nothing Then
            Return
        End If

        ' The saved Width and Height are used only to keep the form on screen. The form's size is
        ' not restored from them.
        formPoint.X = guideInfo.Left
        formPoint.Y = guideInfo.Top
        formSize.Width = guideInfo.Width
        formSize.Height = guideInfo.Height

        ' Left and top are clamped first, then right and bottom. The right and bottom checks win,
        ' so a form larger than the screen can end up left of or above the screen edge.
        If formPoint.X < screenBounds.Left Then
            formPoint.X = screenBounds.Left
        End If

        If formPoint.Y < screenBounds.Top Then
            formPoint.Y = screenBounds.Top
        End If

        If screenBounds.Right < formPoint.X + formSize.Width Then
            ' Example: with screen right at 1920, a saved Left of 1800 and a Width of 400, 1800 +
            ' 400 = 2200 > 1920, so X becomes 1920 - 400 = 1520.
            formPoint.X = screenBounds.Right - formSize.Width
        End If

        If screenBounds.Bottom < formPoint.Y + formSize.Height Then
            formPoint.Y = screenBounds.Bottom - formSize.Height
        End If

        ' Setting Location raises LocationChanged, which saves the guide entry again right away.
        Me.Location = New Point(formPoint.X, formPoint.Y)
    End Sub

    ''' <summary>
    ''' フォームの位置とサイズ、シートの列幅をガイドへ保存する
    ''' </summary>
    Private Sub SaveGuideInfo()
        Dim columnName As String()
        Dim columnWidth As Integer()

        Dim index As Integer
        Dim guideInfo As New GuideInfoData

        ' シートの列名と列幅を設定する
        index = 0
        ' Only visible columns are recorded, so the arrays hold the visible columns in sheet
        ' order. If no column is visible, both arrays remain Nothing.
        For i As Integer = 0 To shtHojinNumberList.Columns.Count - 1
            ' 列が表示されている場合
            If shtHojinNumberList.Columns(i).Hidden = False Then
                ' Both arrays grow together by one slot per visible column, so columnName(k) and
                ' columnWidth(k) always describe the same column.
                ReDim Preserve columnName(index)
                ReDim Preserve columnWidth(index)

                ' The header caption, not the column index, names each width entry.
                columnName(index) = shtHojinNumberList.ColumnHeaders(i).Caption
                columnWidth(index) = shtHojinNumberList.Columns(i).Width

                index += 1
            End If
        Next

        ' ガイドセーブ情報を設定する
        ' 必須項目であるFormID/HelpID/Control/自分の画面位置/自分の画面大きさ
        guideInfo.FormID = Me.FormID
        guideInfo.HelpID = Me.HelpID
        ' This matches the control-name fallback in LoadGuideInfo, so the entry saved here is the
        ' one found on the next load.
        If Me.TargetControl IsNot Nothing Then
            guideInfo.Control = Me.TargetControl.Name
        Else
            guideInfo.Control = Me.Name
        End If
        ' The current location and outer size are stored even though LoadGuideInfo later uses the
        ' size only to clamp the position.
        guideInfo.Left = Me.Location.X
        guideInfo.Top = Me.Location.Y
        guideInfo.Width = Me.Width
        guideInfo.Height = Me.Height

        ' シートの列幅をガイドに保存する
        guideInfo.ColumnName = columnName
        guideInfo.ColumnWidth = columnWidth

        ' The entry is handed to GuideController on every call, and each form move calls this
        ' method again.
        GuideController.Instance.SetGuideInfo(guideInfo)
    End Sub

End Class
