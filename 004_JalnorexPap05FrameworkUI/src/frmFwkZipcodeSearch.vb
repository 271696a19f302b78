' Searches postal codes by prefecture and free text, shows the hits in a sheet, and lets the user
' pick one row. The chosen code, address and furigana come back through public properties,
' together with a SelectKbn that tells how the dialog ended. The caller sets the target, the
' search name and the prefecture options before showing the form. Load fills the prefecture combo,
' copies in the search text and restores the saved window position, and each later move saves it
' again. A search goes from btnSearch_Click into ShowData, which replaces the held DataSet and
' DataView and rebinds the sheet; the row count in MaxRows then sets which buttons are enabled,
' where focus goes and whether the active row counts as a selection.
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library
Imports System.Text
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

''' <summary>
'''  郵便番号検索フォームクラス
''' </summary>
''' <remarks></remarks>
Partial Public Class frmFwkZipcodeSearch
    Inherits FormBase

    ''' <summary>
    ''' 選択ボタン種類列挙
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SelectedType
        ''' <summary>
        ''' 郵便番号と住所
        ''' </summary>
        ZipcodeAddress
        ''' <summary>
        ''' 郵便番号のみ
        ''' </summary>
        ZipcodeOnly
        ''' <summary>
        ''' キャンセルボタン
        ''' </summary>
        Cancel
    End Enum

    ''' <summary>
    ''' The three target fields exclude each other: each property setter clears the other two, so at
    ''' most one is set. LoadGuideInfo and SaveGuideInfo check them in the order control, worksheet,
    ''' multi-row sheet, and fall back to the form's own name for the guide key.
    ''' </summary>
    Private m_TargetControl As Control = Nothing
    Private m_TargetWorkSheet As Sheet = Nothing
    Private m_TargetMRowSheet As MultiRowSheet = Nothing

    ''' <summary>
    ''' Never Nothing, because the SearchName setter turns Nothing into an empty string. Load copies
    ''' it into the text box, and every closing button writes the box text back, so the caller can
    ''' read what was last typed.
    ''' </summary>
    Private m_SearchName As String = ""

    ''' <summary>
    ''' Set only as the last step of Load, so the Location assignment in LoadGuideInfo does not run
    ''' SaveGuideInfo through LocationChanged before the form is ready.
    ''' </summary>
    Private isFormLoaded As Boolean = False
    ''' <summary>
    ''' True only while btnSearch_Click is running; FormClosing refuses any close request during
    ''' that time.
    ''' </summary>
    Private nowSearching As Boolean = False

    ''' <summary>
    ''' View over the M_CmmZipCode table of searchResultData, bound to the sheet; header sorting
    ''' changes its Sort string. It stays Nothing when the last result had no DataSet or no tables.
    ''' </summary>
    Private searchResultDV As DataView = Nothing
    ''' <summary>
    ''' Result of the last search; ShowData and FormClosing clear and dispose its DataSet before
    ''' dropping the reference.
    ''' </summary>
    Private searchResultData As FwkCmmZipCodeData = Nothing

    ''' <summary>
    ''' 見出しのクリックでソートをかけるかどうかを表す値を取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseHeaderSort() As Boolean = True

    ''' <summary>
    ''' ターゲットコントロールを設定します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TargetControl() As Control
        Get
            Return m_TargetControl
        End Get
        Set(ByVal value As Control)
            ' Setting one target clears the other two, so the guide-info key never depends on more
            ' than one target.
            m_TargetControl = value
            m_TargetWorkSheet = Nothing
            m_TargetMRowSheet = Nothing
        End Set
    End Property

    ''' <summary>
    ''' ターゲットシートを設定します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TargetWorkSheet() As Sheet
        Get
            Return m_TargetWorkSheet
        End Get
        Set(ByVal value As Sheet)
            ' Like TargetControl, setting this clears the other two targets.
            m_TargetWorkSheet = value
            m_TargetControl = Nothing
            m_TargetMRowSheet = Nothing
        End Set
    End Property


    ''' <summary>
    ''' ターゲットシートを設定します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TargetMRowSheet() As MultiRowSheet
        Get
            Return m_TargetMRowSheet
        End Get
        Set(ByVal value As MultiRowSheet)
            m_TargetMRowSheet = value
            m_TargetControl = Nothing
            m_TargetWorkSheet = Nothing
        End Set
    End Property

    ''' <summary>
    ''' 検索名を設定します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property SearchName() As String
        Get
            Return m_SearchName
        End Get
        Set(ByVal value As String)
            ' In Visual Basic an empty string also compares equal to Nothing, so both Nothing and
            ' "" end up stored as String.Empty.
            If value = Nothing Then
                m_SearchName = String.Empty
            Else
                m_SearchName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 郵便番号取得します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Zipcode() As String = String.Empty

    ''' <summary>
    ''' 住所を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Address() As String = String.Empty

    ''' <summary>
    ''' 住所フリガナを取得します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property AddressFurigana() As String = String.Empty

    ''' <summary>
    ''' 選択種類を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property SelectKbn As SelectedType = SelectedType.Cancel

    ''' <summary>
    ''' 都道府県名をカスタマイズするための設定を取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseCustomTodofukenName() As Boolean = False

    ''' <summary>
    ''' カスタム都道府県名を設定します。
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property CustomTodofukenName() As String = String.Empty

    ''' <summary>
    ''' フォームが読み込まれるときに発生します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkZipcodeSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An exception in any step below stops the rest of the load, including isFormLoaded, and
        ' is reported and logged in the catch.
        Try

            'デザインモードか判別
            If Me.DesignMode Then Exit Sub

            'フォームID設定
            If Me.FormID.Trim = String.Empty Then

                ' FormID and HelpID default to the owner form's name, so Owner must be set when
                ' they are empty; a missing Owner throws here.
                Me.FormID = Me.Owner.Name

            End If

            'ヘルプID設定
            If Me.HelpID.Trim = String.Empty Then

                Me.HelpID = Me.Owner.Name

            End If

            '◆ショートカットキーの無効
            Me.txtSearchName.Shortcuts.Remove(Keys.Enter)

            ' Hides the item-help entry in each control's context menu; a control without a
            ' ContextMenu makes HideHelpMenu throw.
            HideHelpMenu(btnSearch.ContextMenu)

            HideHelpMenu(txtSearchName.ContextMenu)

            HideHelpMenu(btnZipcodeAddress.ContextMenu)

            HideHelpMenu(btnZipcodeOnly.ContextMenu)

            HideHelpMenu(btnCancel.ContextMenu)

            '見出しクリックでソート
            If Me.UseHeaderSort Then

                ' UseHeaderSort is read only here, so the caller must set it before the form
                ' loads; later changes have no effect.
                AddHandler Me.dgdZipcode.ColumnHeaders.HeaderClick, AddressOf dgdZipcode_HeadersClick

            End If

            'フォームリサイズ用サイズ設定（最大、最小）
            Me.MinimumSize = New Size(Me.Width, Me.Height)

            ' The minimum size is the designed size, and the maximum is the bounds of the screen
            ' the form is on.
            Me.MaximumSize = New Size(Screen.GetBounds(Me).Width, Screen.GetBounds(Me).Height)

            '都道府県を設定
            InitTodofukenSelect()

            '検索文字列があればセット
            Me.txtSearchName.Text = Me.SearchName.Replace("　", String.Empty).Replace(" ", String.Empty)

            '検索結果の行数を0で初期値設定
            dgdZipcode.MaxRows = 0

            '検索結果のセル列の初期化
            dgdZipcode.Controller.InitCell()

            '検索結果から選択するボタンを使用不可にする
            UpdateButtonEnabled()

            'ガイド情報の読み込み
            LoadGuideInfo()

            'フォーム表示済
            isFormLoaded = True


        Catch ex As Exception

            UIUtil.ShowErrorMessage("画面を表示する時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログを出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' フォームが表示されたときに発生します。
    ''' </summary>
    Private Sub frmFwkZipcodeSearch_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try

            '検索文字列を住所としてカーソルを入れる
            txtSearchName.Focus()

        Catch ex As Exception

            UIUtil.ShowErrorMessage("画面表示の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログを出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' フォームを閉じようとするときに発生します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkZipcodeSearch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Try

            ' A close is refused while a search runs, so the result objects are not disposed while
            ' ShowData is working with them.
            If nowSearching Then
                e.Cancel = True
                Exit Sub
            End If

            ' Same release as at the start of ShowData: the view is disposed first, then the
            ' DataSet is cleared and disposed, and both references are dropped.
            If Not IsNothing(searchResultData) Then

                If Not IsNothing(searchResultDV) Then searchResultDV.Dispose()
                searchResultDV = Nothing

                If Not IsNothing(searchResultData.CmmZipCodeDs) Then
                    searchResultData.CmmZipCodeDs.Clear()
                    searchResultData.CmmZipCodeDs.Dispose()
                End If
                searchResultData = Nothing

            End If

        Catch ex As Exception

            UIUtil.ShowErrorMessage("画面を終了する時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログを出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' フォームが移動したときに発生します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkZipcodeSearch_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LocationChanged

        ' After load, every move writes position, size and column layout through SaveGuideInfo.
        ' LoadGuideInfo reads these back the next time the form opens with the same FormID, HelpID
        ' and target name.
        Try

            'ガイド情報を保存
            If Me.isFormLoaded Then Me.SaveGuideInfo()

        Catch ex As Exception

            UIUtil.ShowErrorMessage("画面を移動する時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログを出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)

        End Try

    End Sub

#Region " Private Method "
    ''' <summary>
    ''' 検索文字入力テキストボックスKeyDownイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtSearchName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchName.KeyDown
        ' Enter in the search box runs the search through the search button; setting Handled stops
        ' further default handling of the key.
        If e.KeyCode = Keys.Enter Then

            '検索ボタンクリックと同じ処理を行う
            btnSearch.PerformClick()
            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' 検索ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            ' All four buttons are disabled and redraw is paused for the search. The Finally
            ' re-enables only Search and Cancel, leaving the two selection buttons as ShowData set
            ' them.
            btnSearch.Enabled = False
            btnZipcodeAddress.Enabled = False
            btnZipcodeOnly.Enabled = False
            btnCancel.Enabled = False
            ' While this is True, FormClosing cancels a close; the Finally resets it.
            Me.nowSearching = True
            dgdZipcode.Redraw = False

            'データ表示
            ShowData()

            '検索結果のセル列の初期化
            dgdZipcode.Controller.InitCell()

        Catch ex As Exception
            UIUtil.ShowErrorMessage("検索ボタンを押した時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログ出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
        Finally
            Me.nowSearching = False
            dgdZipcode.Redraw = True
            btnSearch.Enabled = True
            btnCancel.Enabled = True

            ' Focus follows the hit count: zero rows goes to Cancel, exactly one row goes to
            ' Zipcode Only so Enter accepts it, and two or more go back to Search, because the
            ' selection buttons are then disabled.
            If 0 = dgdZipcode.MaxRows Then
                btnCancel.Focus()
            ElseIf 1 = dgdZipcode.MaxRows Then
                btnZipcodeOnly.Focus()
            Else
                btnSearch.Focus()
            End If

        End Try
    End Sub

    ''' <summary>
    '''  検索結果テーブルのヘッダークリックイベント(ソート機能)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgdZipcode_HeadersClick(sender As Object, e As GrapeCity.Win.ElTabelle.ClickEventArgs)

        Dim columnName As String = ""
        Dim tblsort As String = ""

        Dim sort As New StringBuilder()

        Try
            ' With no rows there is nothing to sort. This also covers searchResultDV being
            ' Nothing, since ShowData sets MaxRows to 0 before binding.
            If dgdZipcode.MaxRows <= 0 Then
                Exit Sub
            End If

            ' Redraw is paused so the sheet repaints once after the sort; the Finally turns it
            ' back on, also after the early exit above.
            dgdZipcode.Redraw = False

            'ソート後のセルカラーが変わるための処理
            dgdZipcode.Controller.SetCellBackColor(dgdZipcode.ActivePosition, Color.Empty)

            'ソート条件取得
            tblsort = searchResultDV.Sort
            ' The clicked sheet column index is used directly as a table column index, so the
            ' sheet columns must be in the same order as the table's columns.
            columnName = searchResultDV.Table.Columns(e.Column).ColumnName

            sort.Append(columnName)

            ' For example, with Sort "C1 ASC", clicking C1 gives "C1 DESC"; clicking it again, "C1
            ' DESC" has no " ASC", so it becomes "C1 ASC". Clicking a column not named in Sort
            ' gives that column ASC. Only one sort key is ever kept.
            If tblsort.Contains(columnName) Then

                If tblsort.Contains(" ASC") Then
                    sort.Append(" DESC")

                Else
                    sort.Append(" ASC")

                End If

            Else
                sort.Append(" ASC")

            End If

            'ソート実行
            searchResultDV.Sort = sort.ToString

        Catch ex As Exception
            UIUtil.ShowErrorMessage("ヘッダー列クリック時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
        Finally
            dgdZipcode.Redraw = True
        End Try
    End Sub

    ''' <summary>
    ''' dgdZipcode_Enter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgdZipcode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdZipcode.Enter

        Try

            'シェア取得時、シート行数がゼロでない（シェアが１件の時）は色を残す
            If 0 < dgdZipcode.MaxRows Then

                ' Entering the sheet with rows turns highlighting on, which the selection buttons
                ' test. With two or more hits, this is the point at which the user's active row
                ' becomes selectable and UpdateButtonEnabled enables the buttons.
                dgdZipcode.KeepHighlighted = True

            Else

                ' Without rows highlighting stays off, so a selection button press is treated as a
                ' cancel.
                dgdZipcode.KeepHighlighted = False

            End If

            '検索結果から選択ボタンの更新
            UpdateButtonEnabled()

        Catch ex As Exception

            UIUtil.ShowErrorMessage("セルをダブルクリックした時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)

            'エラーログを出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' 検索結果のシートでセルをダブルクリックしたイベント
    ''' </summary>
    ''' <param name="sender">ソース</param>
    ''' <param name="e">イベント内容</param>
    ''' <remarks></remarks>
    Private Sub dgdZipcode_CellDoubleClick(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles dgdZipcode.CellDoubleClick

        ' A double-click accepts the active row as a zip-code-only selection, the same as pressing
        ' that button.
        Try

            'カーソル位置は何行でも決定される
            btnZipcodeOnly.PerformClick()

        Catch ex As Exception

            UIUtil.ShowErrorMessage("セルをダブルクリックした時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)

            'エラーログを出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' シート上のキー操作
    ''' Enterキーを押すとクリック状態と同じ動作を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgdZipcode_PreviewKeyDown(sender As System.Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles dgdZipcode.PreviewKeyDown

        Try

            ' Enter on the sheet also goes through the Zipcode Only button.
            If e.KeyCode = Keys.Enter Then

                btnZipcodeOnly.PerformClick()

            End If

        Catch ex As Exception

            UIUtil.ShowErrorMessage("シート上でキーボードを押した時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)

            'エラーログ出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' 郵便番号と住所ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnZipcodeAddress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZipcodeAddress.Click
        Try
            ' KeepHighlighted is the test for a valid selection; without it the dialog closes as a
            ' cancel with empty results, even though this button was pressed. Columns 0, 1 and 2
            ' of the active row are read as zip code, address and furigana.
            If dgdZipcode.KeepHighlighted Then

                '検索テキストボックスに入力されていた文字列を取得
                Me.SearchName = Me.txtSearchName.Text

                '選択種類を代入
                Me.SelectKbn = SelectedType.ZipcodeAddress

                '選択された住所のコードと住所を取得
                Zipcode = dgdZipcode.Item(0, dgdZipcode.ActivePosition.Row).Text
                Address = dgdZipcode.Item(1, dgdZipcode.ActivePosition.Row).Text
                AddressFurigana = dgdZipcode.Item(2, dgdZipcode.ActivePosition.Row).Text

            Else

                '検索テキストボックスに入力されていた文字列を取得
                Me.SearchName = Me.txtSearchName.Text

                '選択種類を代入
                Me.SelectKbn = SelectedType.Cancel

                '選択された住所のコードと住所を取得
                Zipcode = String.Empty
                Address = String.Empty
                AddressFurigana = String.Empty

            End If

            ' CloseMe runs on both branches, so this button always ends the dialog unless an
            ' exception occurs first.
            Me.CloseMe()

        Catch ex As Exception
            UIUtil.ShowErrorMessage("郵便番号と住所ボタンを押した時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログ出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    '''  郵便番号のみボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnZipcodeOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZipcodeOnly.Click
        Try
            ' Same steps as btnZipcodeAddress_Click except for the SelectKbn value. Address and
            ' furigana are filled here too, so the caller uses SelectKbn to decide which values to
            ' take.
            If dgdZipcode.KeepHighlighted Then

                '検索テキストボックスに入力されていた文字列を取得
                SearchName = txtSearchName.Text

                '選択種類を代入
                Me.SelectKbn = SelectedType.ZipcodeOnly

                '選択された住所のコードと住所を取得
                Zipcode = dgdZipcode.Item(0, dgdZipcode.ActivePosition.Row).Text
                Address = dgdZipcode.Item(1, dgdZipcode.ActivePosition.Row).Text
                AddressFurigana = dgdZipcode.Item(2, dgdZipcode.ActivePosition.Row).Text

            Else

                '検索テキストボックスに入力されていた文字列を取得
                SearchName = txtSearchName.Text

                '選択種類を代入
                Me.SelectKbn = SelectedType.Cancel

                '選択された住所のコードと住所を取得
                Zipcode = String.Empty
                Address = String.Empty
                AddressFurigana = String.Empty

            End If

            Me.CloseMe()

        Catch ex As Exception
            UIUtil.ShowErrorMessage("郵便番号のみボタンを押した時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログ出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' キャンセルボタンClickイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Cancel still saves the typed search text for the caller, and empties all result
        ' properties.
        Try

            '検索テキストボックスに入力されていた文字列を取得
            SearchName = txtSearchName.Text

            '選択種類を代入
            Me.SelectKbn = SelectedType.Cancel

            '選択された住所のコードと住所を取得
            Zipcode = String.Empty
            Address = String.Empty
            AddressFurigana = String.Empty

            Me.CloseMe()

        Catch ex As Exception
            UIUtil.ShowErrorMessage("キャンセルボタンを押した時の処理で、エラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            'エラーログ出力
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' コントロールのコンテキストメニューから、項目ヘルプを非表示にする
    ''' </summary>
    ''' <param name="targetContextMenu">対象のコントロールが持つコンテキストメニュー</param>
    ''' <remarks></remarks>
    Private Sub HideHelpMenu(ByVal targetContextMenu As System.Windows.Forms.ContextMenu)

        Dim item As MenuItem

        ' Only items whose text is exactly 項目ヘルプ are hidden; other entries stay visible.
        For Each item In targetContextMenu.MenuItems

            If item.Text = "項目ヘルプ" Then
                item.Visible = False
            End If

        Next

    End Sub

    ''' <summary>
    ''' 都道府県プルダウンの内容の入力と初期選択
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitTodofukenSelect()

        '都道府県のマスタデータ
        Dim todofukenCodeData As FwkCmmTodofukenCodeData

        'ロジックゲートウェイ
        Dim fwkCmmTodofukenCodeLogicGw As New FwkCmmTodofukenCodeLogicGW()

        Dim selectedTodofukenName As String

        ' Prefecture names are added in the row order of M_CmmTodofukenCode, after the "all"
        ' entry.
        todofukenCodeData = fwkCmmTodofukenCodeLogicGw.GetData(Me.UserContext)

        '空にしておいたデータを削除
        cboPrefecture.Items.Clear()

        ' Index 0 is the "all" entry. It is also the fallback selection when no prefecture name
        ' matches.
        cboPrefecture.Items.Add("すべて")

        '都道府県名をコンボボックスに入れる
        For Each todofukenCodeRow As DataRow In todofukenCodeData.CmmTodofukenCodeDs.Tables("M_CmmTodofukenCode").Rows

            cboPrefecture.Items.Add(NullReplace.NStr(todofukenCodeRow("TodofukenName")))

        Next


        ' The default selection is the prefecture that GetTodofuken returns for the user's office.
        ' UseCustomTodofukenName replaces it with CustomTodofukenName, even when that is empty.
        Dim jimushoInfoLogicGw As New FwkCmmJimushoInfoLogicGW()
        '初期選択項目の設定
        '事務所コードマスタの住所の都道府県を選択
        selectedTodofukenName = jimushoInfoLogicGw.GetTodofuken(Me.UserContext)

        If Me.UseCustomTodofukenName Then

            '既定の事務所コードマスタの住所の都道府県をカスタム設定に上書き
            selectedTodofukenName = Me.CustomTodofukenName

        End If

        ' Items are matched by exact string on their content, and the first match wins. For
        ' example, if the chosen name is not in the list, the loop ends without a match and index
        ' 0 ("all") is selected.
        For index As Integer = 0 To cboPrefecture.Items.Count - 1

            '選択されたとき
            If NullReplace.NStr(cboPrefecture.Items(index).Content) = selectedTodofukenName Then

                cboPrefecture.SelectedIndex = index

                Exit Sub

            End If

        Next

        '該当がなければ先頭を選択
        cboPrefecture.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' データを表示します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowData()

        Dim zipcodeLogicGw As New FwkCmmZipCodeLogicGW()
        Dim selectedTodofukenName As String
        Dim name As String

        ' The selected combo text is passed as is, so choosing index 0 passes the "all" label
        ' itself to SearchData.
        selectedTodofukenName = NullReplace.NStr(cboPrefecture.SelectedItem.Content)
        ' Both full-width and half-width spaces are removed from the query, as Load does when it
        ' copies SearchName into the box.
        name = txtSearchName.Text.Replace("　", String.Empty).Replace(" ", String.Empty)

        ' The previous results are released before the new search. searchResultDV and
        ' searchResultData are released together, with searchResultData used as the check;
        ' searchResultDV is Nothing when the previous result had no tables.
        If Not IsNothing(searchResultData) Then

            'データが入っていたらデータセット、データビューを削除する。
            If Not IsNothing(searchResultDV) Then searchResultDV.Dispose()
            searchResultDV = Nothing

            If Not IsNothing(searchResultData.CmmZipCodeDs) Then
                searchResultData.CmmZipCodeDs.Clear()
                searchResultData.CmmZipCodeDs.Dispose()
            End If
            searchResultData = Nothing

        End If

        'データソースを空にする
        dgdZipcode.MaxRows = 0

        searchResultData = zipcodeLogicGw.SearchData(Me.UserContext, selectedTodofukenName, name)

        ' When the returned DataSet is Nothing or has no tables, the sheet keeps zero rows and
        ' searchResultDV stays Nothing.
        If Not IsNothing(searchResultData.CmmZipCodeDs) AndAlso 0 < searchResultData.CmmZipCodeDs.Tables.Count Then

            searchResultDV = New DataView(searchResultData.CmmZipCodeDs.Tables("M_CmmZipCode"))

            dgdZipcode.DataSource = searchResultDV

        End If

        ' The branches read MaxRows after binding. With one hit, the row is selected and
        ' highlighted so it can be accepted at once, and the buttons are enabled. With two or
        ' more, highlighting is off and both selection buttons stay disabled until the user enters
        ' the sheet. Zero hits leave them disabled from btnSearch_Click.
        If 1 = dgdZipcode.MaxRows Then

            'シートの行をRowの高さに合わせる
            dgdZipcode.Rows.SetAllRowsHeight(24)

            'シェア取得時、シート行数がゼロでない（シェアが１件の時）は色を残す
            dgdZipcode.KeepHighlighted = True

            dgdZipcode.Rows(0).Selected = True

            '検索結果から選択ボタンの更新
            UpdateButtonEnabled()

        ElseIf 2 <= dgdZipcode.MaxRows Then

            'シートの行をRowの高さに合わせる
            dgdZipcode.Rows.SetAllRowsHeight(24)

            '色は残さない
            dgdZipcode.KeepHighlighted = False

            '検索結果から選択ボタンの更新
            Me.btnZipcodeAddress.Enabled = False
            Me.btnZipcodeOnly.Enabled = False

        End If

    End Sub

    ''' <summary>
    '''   検索結果から選択するボタン使用可能/不可の切り替え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateButtonEnabled()
        '検索結果の行があるか確認
        If 0 < dgdZipcode.MaxRows Then
            '検索結果から選択する「住所のみ」、「郵便番号と住所」の使用可能
            btnZipcodeAddress.Enabled = True
            ' Enablement depends only on the row count; whether a row counts as chosen is decided
            ' later by KeepHighlighted in the button handlers.
            btnZipcodeOnly.Enabled = True
        Else
            '検索結果から選択する「住所のみ」、「郵便番号と住所」の使用不可
            btnZipcodeAddress.Enabled = False
            btnZipcodeOnly.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' ガイド情報の読込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadGuideInfo()
        Dim guideSize As New Size(0, 0)
        Dim guidePos As New Point(0, 0)
        Dim worksize As Rectangle
        Dim GuideInfoData As GuideInfoData

        ' Screen.GetBounds gives the full bounds of the screen the form is on, and the saved
        ' position is clamped into them below.
        worksize = Screen.GetBounds(Me)

        If Not IsNothing(TargetControl) Then

            GuideInfoData = GuideController.Instance.GetGuideInfo(Me.FormID, Me.HelpID, TargetControl.Name)

        ElseIf Not IsNothing(TargetWorkSheet) Then

            GuideInfoData = GuideController.Instance.GetGuideInfo(Me.FormID, Me.HelpID, TargetWorkSheet.Name)

        ElseIf Not IsNothing(TargetMRowSheet) Then

            GuideInfoData = GuideController.Instance.GetGuideInfo(Me.FormID, Me.HelpID, TargetMRowSheet.Name)

        Else

            GuideInfoData = GuideController.Instance.GetGuideInfo(Me.FormID, Me.HelpID, Me.Name)

        End If

        ' With no saved guide info, the form keeps its default position.
        If IsNothing(GuideInfoData) Then Exit Sub

        ' Clamping example on a 1920x1080 screen at origin 0,0: a saved Left of -50 becomes 0. A
        ' saved Left of 1700 with Width 400 reaches 2100, past the right edge, so Left becomes
        ' 1920 - 400 = 1520.
        guidePos.X = GuideInfoData.Left
        guidePos.Y = GuideInfoData.Top
        guideSize.Width = GuideInfoData.Width
        guideSize.Height = GuideInfoData.Height

        'Left値、Top値が0未満の場合（画面範囲外の場合）
        If guidePos.X < worksize.Left Then
            guidePos.X = worksize.Left
        End If

        If guidePos.Y < worksize.Top Then
            guidePos.Y = worksize.Top
        End If

        'Right値、Bottom値がモニタのサイズを超える場合（画面範囲外の場合）
        If worksize.Right < (guidePos.X + guideSize.Width) Then
            guidePos.X = worksize.Right - guideSize.Width
        End If

        If worksize.Bottom < (guidePos.Y + guideSize.Height) Then
            guidePos.Y = worksize.Bottom - guideSize.Height
        End If


        ' Only the position is applied; the saved width and height are used for the clamping but
        ' do not resize the form.
        Me.Location = New Point(guidePos.X, guidePos.Y)

    End Sub

    ''' <summary>
    ''' ガイド情報保存処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveGuideInfo()
        Dim GuideInfoData As GuideInfoData
        Dim columns() As String
        Dim widths() As Integer
        Dim i As Integer
        Dim visibleColIndex As Integer

        GuideInfoData = New GuideInfoData()

        '表示されている列の見出しと幅を取得する
        visibleColIndex = 0

        ' Only visible columns are recorded, packed in order. For example, four columns with
        ' column 2 hidden give arrays of three entries, for columns 0, 1 and 3. With no visible
        ' column, both arrays stay Nothing.
        For i = 0 To dgdZipcode.Columns.Count - 1

            '列の表示、非表示チェック
            If Not dgdZipcode.Columns(i).Hidden Then

                ReDim Preserve columns(visibleColIndex)
                ReDim Preserve widths(visibleColIndex)

                columns(visibleColIndex) = dgdZipcode.ColumnHeaders(i).Caption
                widths(visibleColIndex) = dgdZipcode.Columns(i).Width

                visibleColIndex = visibleColIndex + 1
            End If

        Next

        GuideInfoData.FormID = Me.FormID
        GuideInfoData.HelpID = Me.HelpID

        ' The control key uses the same priority as LoadGuideInfo, so a save and a later load with
        ' the same target agree.
        If Not IsNothing(TargetControl) Then

            GuideInfoData.Control = TargetControl.Name

        ElseIf Not IsNothing(TargetWorkSheet) Then

            GuideInfoData.Control = TargetWorkSheet.Name

        ElseIf Not IsNothing(TargetMRowSheet) Then

            GuideInfoData.Control = TargetMRowSheet.Name

        Else

            GuideInfoData.Control = Me.Name

        End If

        ' The form's position and outer size are saved as they are at the moment of the move.
        GuideInfoData.Left = Me.Location.X
        GuideInfoData.Top = Me.Location.Y
        GuideInfoData.Width = Me.Width
        GuideInfoData.Height = Me.Height

        GuideInfoData.ColumnName = columns
        GuideInfoData.ColumnWidth = widths

        GuideController.Instance.SetGuideInfo(GuideInfoData)

    End Sub
#End Region

#Region " Public Method "
    Public Function IsAllReadyOpened() As Boolean

        ' Checks every open form, including this instance once it has been shown, so calling this
        ' on a displayed instance returns True.
        For Each frm As Form In Application.OpenForms

            If TypeOf (frm) Is frmFwkZipcodeSearch Then

                Return True

            End If

        Next

        Return False

    End Function
#End Region


End Class
