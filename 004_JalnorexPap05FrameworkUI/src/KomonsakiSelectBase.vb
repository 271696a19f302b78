' A form that lists the KomonsakiList table of KomonsakiDataset in a grid and lets the user choose
' rows by typed ID, by double-click or with F10. Chosen rows become UserContextData copies in
' KomonsakiSelectCollection, and the form closes with OK. Choosing a row with children instead
' switches the grid to a filtered child list, saving the previous row filter in m_RowFilter so F11
' can restore it. IsChildViewMode, KomonsakiDataview and the grid's DataSource are shared state
' that HasKomonsakiChild, F11 and GetKomonsakiRow all depend on, so KomonsakiDataset must be set
' before any key or click handler runs.
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Infragistics.Win
Imports ServiceGW = Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports GrapeCity.Win.ElTabelle

''' <summary>
''' Callers read the result from KomonsakiSelectCollection after the form closes with OK; F12 closes
''' with Cancel and does not reset the collection.
''' </summary>
Public Class KomonsakiSelectBase

    'イベント

    Public Event ChangeKomonsakiViewMode(ByVal IsChildMode As Boolean)

    '今までメンバー変数で宣言していたプロパティ

    <Category("Jalnorex"), Description("顧問先一覧Dataset。テーブル名はKomonsakiListです。")> _
    Public Property KomonsakiDataset As DataSet

    ''' <summary>
    ''' Replaced by the table's DefaultView when a child list opens; GetKomonsakiRow indexes it
    ''' whenever the grid is not bound to a DataSet.
    ''' </summary>
    <Category("Jalnorex"), Description("顧問先一覧のDataviewです。")> _
    Public Property KomonsakiDataview As DataView

    <Category("Jalnorex"), Description("選択された顧問先の情報を設定、もしくは取得します")> _
    Public Property KomonsakiSelectCollection As KomonsakiSelectCollection

    ''' <summary>
    ''' Read once in Load to choose the grid selection type, and copied into each created context as
    ''' MultiSelect.
    ''' </summary>
    <Category("Jalnorex"), Description("複数顧問先選択モードの場合はTrue。単一顧問先選択モードの場合はFalse")> _
    Public Property IsMultiSelectMode As Boolean

    ''' <summary>
    ''' Set True by HasKomonsakiChild and False by F11; while True, the parent check is skipped, so
    ''' any row is selected directly.
    ''' </summary>
    <Category("Jalnorex"), Description("子顧問先一覧を表示する場合はTrue。表示しない場合はFalse")> _
    Public Property IsChildViewMode As Boolean

    ''' <summary>
    ''' When False, every chosen row is checked with IsCheckOut, and the first checked-out row
    ''' aborts the whole selection.
    ''' </summary>
    <DefaultValue(False), Description("モバイル中の顧問先を選択する場合True。選択しない場合はFalse"), Category("Jalnorex")> _
    Public Property SelectMobileKomonsaki As Boolean = False

    '内部使用メンバー変数
    Private m_RowFilter As String


    ''' <summary>
    ''' Skipped in the designer so grid and function-key settings apply only at run time.
    ''' </summary>
    Private Sub KomonsakiSelectBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Me.DesignMode = True Then Exit Sub


        ' Removing Enter from the shortcuts lets Enter reach txtKomonsakiSelect_KeyDown, where it
        ' starts the ID lookup.
        txtKomonsakiSelect.Shortcuts.Remove(Keys.Enter)


        '行の高さを22に設定
        shtKomonsakiList.Rows.SetAllRowsHeight(22)

        '列見出しを非表示にする
        shtKomonsakiList.DataShowHeadings = False

        'F11キーは無効にしておく
        uclFunction.F11Enabled = False

        '複数選択モードか否かを制御する
        If IsMultiSelectMode Then

            ' Several row blocks can be selected, and F10 walks every block returned by GetBlocks.
            shtKomonsakiList.SelectionType = SelectionType.MultiRange
            btnAllSelect.Visible = True

        Else

            ' Only one cell can be selected, so F10 collects a single row.
            shtKomonsakiList.SelectionType = SelectionType.SingleCell
            btnAllSelect.Visible = False

        End If

    End Sub

    Private Sub btnAllSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAllSelect.Click

        ' An empty list has no cells, so a select-all range would be invalid.
        If shtKomonsakiList.Rows.Count = 0 Then

            Exit Sub

        End If

        ' Spans the first cell to the last column and row. For example, 3 columns and 50 rows give
        ' Range(0, 0, 2, 49).
        shtKomonsakiList.CellRange = New Range(0, 0, shtKomonsakiList.MaxColumns - 1, shtKomonsakiList.MaxRows - 1)
        shtKomonsakiList.UIAction = UIAction.SelectAll

    End Sub

    ''' <summary>
    ''' Focus stays in the text box, so the arrow and page keys are forwarded to move the grid.
    ''' </summary>
    Private Sub txtKomonsakiSelect_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKomonsakiSelect.KeyDown

        Dim InputKomonsakiId As String
        Dim Row As DataRow
        Dim objServiceGW As ServiceGW.FwkMobileControlLogicGW

        With shtKomonsakiList

            Dim pos As Position = .ActivePosition

            Select Case e.KeyCode

                Case Keys.Enter

                    ' Both sides use the same five-digit format, so a row whose KomonsakiID is 42
                    ' compares as "00042".
                    InputKomonsakiId = Format(txtKomonsakiSelect.Value, "00000")

                    ' Scans the table, not the view, so a row hidden by the current filter can
                    ' still be matched by ID.
                    For Each Row In KomonsakiDataset.Tables("KomonsakiList").Rows

                        If InputKomonsakiId = Format(NullReplace.NInt(Row("KomonsakiID")), "00000") Then

                            ' With IsNumberInput True, a parent with children always switches to
                            ' the child list and returns True, so nothing is selected yet.
                            If IsChildViewMode OrElse (Not HasKomonsakiChild(Row, True)) Then

                                ' The new collection replaces any earlier selection and holds only
                                ' the matched row.
                                KomonsakiSelectCollection = New KomonsakiSelectCollection
                                KomonsakiSelectCollection.Add(CreateUserContext(Row))

                                If Not SelectMobileKomonsaki Then

                                    objServiceGW = New ServiceGW.FwkMobileControlLogicGW
                                    ' If checked out, a message is shown and the form stays open.
                                    If (objServiceGW.IsCheckOut(Me.UserContext, Format(NullReplace.NInt(Row("KomonsakiID")), "00000"))) Then
                                        UIUtil.ShowInfomationMessage("選択された顧問先は、現在モバイルで使用されています。", MessageBoxButtons.OK, MessageBoxIcon.Information, False)
                                        Exit Sub
                                    End If

                                End If

                                Me.DialogResult = System.Windows.Forms.DialogResult.OK

                                Me.Close()

                                Exit For

                            End If

                        End If

                    Next


                Case Keys.Up

                    ' The active row is clamped to the range 0 to MaxRows - 1.
                    If pos.Row > 0 Then

                        shtKomonsakiList.ActivePosition = New Position(pos.Column, pos.Row - 1)

                    End If


                Case Keys.Down

                    If pos.Row < shtKomonsakiList.MaxRows - 1 Then

                        shtKomonsakiList.ActivePosition = New Position(pos.Column, pos.Row + 1)

                    End If


                Case Keys.PageUp

                    ' False scrolls a page up and True a page down.
                    shtKomonsakiList.Controller.PageScroll(False)


                Case Keys.PageDown

                    shtKomonsakiList.Controller.PageScroll(True)

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Confirms the selection by collecting every selected row, unless the active row is a parent
    ''' that opens a child list.
    ''' </summary>
    Private Sub uclFunction_F10KeyDown() Handles uclFunction.F10KeyDown

        Dim vRow As Integer
        Dim i_Blocks As Integer
        Dim selRange As Range
        Dim ranges() As Range
        Dim i_NowRow As Integer
        Dim i_Counter As Integer
        Dim mobileGW As ServiceGW.FwkMobileControlLogicGW

        'まず、選択された行を求める

        If (shtKomonsakiList.Rows.Count = 0) Then

            UIUtil.ShowErrorMessage("顧問先が選択されていません。", MessageBoxButtons.OK, MessageBoxIcon.Error, False)
            Exit Sub

        End If

        ' Only the active row decides the parent check, and HasKomonsakiChild switches views only
        ' when exactly one single-row block is selected.
        vRow = shtKomonsakiList.ActivePosition.Row


        '選択された行に所属グループがあれば、親顧問先と子顧問先一覧を表示する。
        If IsChildViewMode OrElse (Not HasKomonsakiChild(GetKomonsakiRow(vRow))) Then

            'まず、KomonsakiSelectCollection初期化
            KomonsakiSelectCollection = New KomonsakiSelectCollection

            ' Each block's grid row indexes are mapped to data rows through GetKomonsakiRow.
            ranges = shtKomonsakiList.GetBlocks(BlocksType.SelectionRange)

            For Each selRange In ranges

                '選択された顧問先の情報をKomonsakiSelectCollectionに格納する
                'まず、sptKomonsakiListに選択された行を求める

                For i_NowRow = selRange.TopRow To selRange.BottomRow

                    '選択行が顧問先一覧と重複されていない場合KomonsakiSelectCollectionに格納する
                    If HasUserContextAdd(NullReplace.NInt(GetKomonsakiRow(i_NowRow)("NaibuID"))) Then

                        KomonsakiSelectCollection.Add(CreateUserContext(GetKomonsakiRow(i_NowRow)))

                    End If

                Next

            Next


            If Not SelectMobileKomonsaki Then

                ' With an empty collection this is -1, so the loop does not run.
                i_Blocks = KomonsakiSelectCollection.Count - 1

                For i_Counter = 0 To i_Blocks

                    mobileGW = New ServiceGW.FwkMobileControlLogicGW()

                    ' The first checked-out row aborts the selection and leaves the form open.
                    If mobileGW.IsCheckOut(Me.UserContext, KomonsakiSelectCollection.GetKomonsakiSelectData(i_Counter).Komonsaki.KomonsakiID) Then

                        UIUtil.ShowInfomationMessage("選択された顧問先は、現在モバイルで使用されています。", MessageBoxButtons.OK, MessageBoxIcon.Information, False)
                        Exit Sub

                    End If

                Next

            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Me.Close()

        End If

    End Sub

    Private Sub uclFunction_F11KeyDown() Handles uclFunction.F11KeyDown

        If IsChildViewMode Then

            'スプレッドシートの再描画を停止
            shtKomonsakiList.SuspendLayout()

            ' Restores the filter saved by HasKomonsakiChild before it switched to the child list.
            KomonsakiDataview.RowFilter = m_RowFilter
            ' Clearing DataMember binds the grid directly to the view, so GetKomonsakiRow takes
            ' its DataView branch.
            shtKomonsakiList.DataMember = ""
            shtKomonsakiList.DataSource = KomonsakiDataview

            'スプレッドシートの再描画を再開
            shtKomonsakiList.ResumeLayout()

            ' Disables F11 and tells listeners the grid has returned to the full list.
            uclFunction.F11Enabled = False
            uclFunction.F11KeyText = ""
            IsChildViewMode = False

            RaiseEvent ChangeKomonsakiViewMode(False)

        End If

    End Sub

    Private Sub uclFunction_F12KeyDown() Handles uclFunction.F12KeyDown

        ' Closes without touching KomonsakiSelectCollection.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub shtKomonsakiList_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles shtKomonsakiList.CellDoubleClick


        'ダブルクリックされた行を求める。
        Dim vRow As Integer
        vRow = shtKomonsakiList.ActivePosition.Row


        ' A parent with children switches to the child list inside HasKomonsakiChild, so F10 is
        ' not called.
        If IsChildViewMode OrElse (Not HasKomonsakiChild(GetKomonsakiRow(vRow))) Then

            uclFunction_F10KeyDown()

        End If

    End Sub

    ''' <summary>
    ''' Returns False when naibuID is already in the collection and True otherwise, including when
    ''' the collection is Nothing. This is a linear scan.
    ''' </summary>
    Public Function HasUserContextAdd(ByVal naibuID As Integer) As Boolean

        Dim i_Counter As Integer
        Dim i_Blocks As Integer

        If KomonsakiSelectCollection Is Nothing Then

            Return True

        End If

        i_Blocks = KomonsakiSelectCollection.Count - 1

        For i_Counter = 0 To i_Blocks

            If KomonsakiSelectCollection.GetKomonsakiSelectData(i_Counter).Komonsaki.NaibuID = naibuID Then

                Return False

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Starts from a copy of the form's UserContext, so non-Komonsaki settings carry over, then
    ''' overwrites the Komonsaki fields from the row.
    ''' </summary>
    Public Function CreateUserContext(ByVal komonsakiInfoRow As DataRow) As UserContextData

        Dim userCtx As UserContextData

        userCtx = FormController.Instance.Copy2NewUserContext(Me.UserContext)

        userCtx.Komonsaki.NaibuID = NullReplace.NInt(komonsakiInfoRow("NaibuID"))
        userCtx.Komonsaki.KomonsakiID = NullReplace.NStr(komonsakiInfoRow("KomonsakiID"))
        userCtx.Komonsaki.Name = NullReplace.NStr(komonsakiInfoRow("KomonsakiName"))
        userCtx.Komonsaki.Kubun = NullReplace.NInt(komonsakiInfoRow("HojinKojinKbn"))
        userCtx.Komonsaki.GroupNumber = NullReplace.NInt(komonsakiInfoRow("GroupID"))
        ' The four fiscal-year columns map DBNull to Nothing instead of passing DBNull on.
        userCtx.Komonsaki.FromBasicJigyoNendo = IIf(IsDBNull(komonsakiInfoRow("FromBasicJigyoNendo")), Nothing, komonsakiInfoRow("FromBasicJigyoNendo"))
        userCtx.Komonsaki.ToBasicJigyoNendo = IIf(IsDBNull(komonsakiInfoRow("ToBasicJigyoNendo")), Nothing, komonsakiInfoRow("ToBasicJigyoNendo"))
        userCtx.Komonsaki.FromJigyoNendo = IIf(IsDBNull(komonsakiInfoRow("FromJigyoNendo")), Nothing, komonsakiInfoRow("FromJigyoNendo"))
        userCtx.Komonsaki.ToJigyoNendo = IIf(IsDBNull(komonsakiInfoRow("ToJigyoNendo")), Nothing, komonsakiInfoRow("ToJigyoNendo"))
        '事業区分に対応するため追加
        userCtx.Komonsaki.BusinessKbn = UserContext.Komonsaki.BusinessKbn
        ' Kept from the current context to preserve the business type across the switch.
        userCtx.Komonsaki.MultiSelect = IsMultiSelectMode
        '顧問先が変更されたかどうかを識別するためのフラグ
        userCtx.Komonsaki.IsKomonsakiChange = False


        '締日
        Dim Shimebi() As Integer
        Dim fkulSvc As New ServiceGW.FwkKomonsakiUtilLogicGW
        ' One service call is made per created context; index 0 is the month and index 1 the day.
        Shimebi = fkulSvc.GetShimebi(Me.UserContext, userCtx.Komonsaki.NaibuID)
        userCtx.Komonsaki.ShimebiMonth = Shimebi(0)
        userCtx.Komonsaki.ShimebiDay = Shimebi(1)

        Return userCtx

    End Function

    ''' <summary>
    ''' Returns True only when it has switched the grid to the child list; callers then stop instead
    ''' of selecting.
    ''' </summary>
    Private Function HasKomonsakiChild(ByVal komonsakiInfoRow As DataRow, Optional ByVal IsNumberInput As Boolean = False) As Boolean

        Dim naibuID As Integer
        naibuID = NullReplace.NInt(komonsakiInfoRow("NaibuID"))

        Dim childRows() As DataRow
        ' Children have FukusuJigyoKbn 1, ParentKbn 0 and the parent's NaibuID as ParentNaibuID.
        ' For naibuID 17, the filter ends with ParentNaibuID = '17'.
        childRows = KomonsakiDataset.Tables("KomonsakiList").Select("FukusuJigyoKbn = 1 and ParentKbn = 0 and ParentNaibuID = '" & naibuID.ToString & "'")

        ' Without children, nothing is changed and the row can be selected directly.
        If childRows.Length = 0 Then

            Return False

        End If

        ' With children but a multi-row selection and no typed ID, no switch happens and False is
        ' returned, so F10 collects the parent row itself.
        Dim selectedRanges() As Range
        selectedRanges = shtKomonsakiList.GetBlocks(BlocksType.SelectionRange)

        '選択されたセルが一つであるか、数値による入力であるかを判定し、親顧問先を選択した場合
        '子顧問先一覧を表示する
        If (selectedRanges.Length = 1 AndAlso selectedRanges(0).RowCount = 1) OrElse IsNumberInput Then

            ' Saves the current filter so F11 can restore it.
            If KomonsakiDataview Is Nothing Then
                m_RowFilter = ""
            Else
                m_RowFilter = KomonsakiDataview.RowFilter
            End If

            'スプレッドシートの再描画を停止
            shtKomonsakiList.SuspendLayout()

            'KomonsakiDataviewはKomonsakiDataset.Tables("KomonsakiList")のDefaultViewそのもの
            KomonsakiDataview = KomonsakiDataset.Tables("KomonsakiList").DefaultView

            '自身の情報もKomonsakiDataview.RowFilterに付加する
            KomonsakiDataview.RowFilter = "(FukusuJigyoKbn = 1 and ParentKbn = 0 and ParentNaibuID = '" & naibuID.ToString & "') or (NaibuID = '" & naibuID.ToString & "')"

            ' The filter also keeps the parent row, so it appears in the child list and can be
            ' chosen.
            shtKomonsakiList.DataMember = ""
            shtKomonsakiList.DataSource = KomonsakiDataview

            'スプレッドシートの再描画を再開
            shtKomonsakiList.ResumeLayout()

            IsChildViewMode = True
            ' F11 becomes the way back, labelled accordingly.
            uclFunction.F11Enabled = True
            uclFunction.F11KeyText = "戻る"
            RaiseEvent ChangeKomonsakiViewMode(True)

            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Maps a grid row index to its data row. When bound to a DataSet, it indexes table rows
    ''' directly; otherwise it indexes the view, whose order follows its filter.
    ''' </summary>
    Private Function GetKomonsakiRow(ByVal index As Integer) As DataRow

        If TypeOf (shtKomonsakiList.DataSource) Is DataSet Then

            Return KomonsakiDataset.Tables("KomonsakiList").Rows(index)

        Else

            Return KomonsakiDataview(index).Row

        End If

    End Function

End Class
