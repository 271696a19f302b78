' Shows a dialog where the user picks one login group from a list that the caller supplies. The
' caller sets LoginGroupList and DefaultGroupID before showing the form. On load, and whenever the
' search text, option buttons or closing-month combo change, SetData filters that list into
' ViewData and binds it to the grid. OK or a cell double-click copies the grid's active row from
' ViewData into SelectedLoginGroup and closes the dialog with DialogResult.OK, so grid rows and
' ViewData must keep the same order.
Imports System.Globalization
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("11.0.3")>
Public Class frmFwkLoginGroupSelect


    Private Const DEFAULTROWCOUNT As Integer = 10
    ''' <summary>
    ''' Filtered, GroupID-sorted rows currently bound to the grid; grid row i is ViewData(i). Only
    ''' SetData assigns it.
    ''' </summary>
    Dim ViewData As List(Of GroupModel)
    ''' <summary>ログイン可能なグループ一覧</summary>
    Public Property LoginGroupList As List(Of GroupModel)
    ''' <summary>デフォルトグループID</summary>
    Public Property DefaultGroupID As String
    ''' <summary>選択されたログイングループ</summary>
    Public Property SelectedLoginGroup As GroupModel

#Region "Form_Load"
    ''' <summary>
    ''' ロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkLoginGroupSelect_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            'EnterキーによるActiveCell移動を有効
            With shtLoginGroup.Controller
                .IsFocusMoveOnEnter = True
                .IsCellMoveOnTab = True
                .IsMoveOnTab = True
            End With

            ' データセット
            Call SetData()

            ' When LoginGroupList is Nothing, SetData returns early and ViewData stays Nothing, so
            ' Count throws and the catch below shows the load error.
            For index As Integer = 0 To ViewData.Count - 1
                ' The loop does not stop at a match, so if the default ID occurs more than once
                ' the last matching row ends up active.
                If ViewData(index).GroupID = DefaultGroupID Then
                    shtLoginGroup.ActivePosition = New Position(0, index)
                End If
            Next

            ' With focus on OK, pressing Enter confirms the preselected default row straight away.
            Me.btnOK.Select()


        Catch ex As Exception
            ' 例外が発生した場合、エラーメッセージを表示する
            UIUtil.ShowErrorMessage("画面の起動時にエラーが発生しました。",
                                    ex,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error,
                                    False)
        End Try
    End Sub
#End Region

#Region "Eventハンドラー"
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Try
            Call SelectLoginGroup()

        Catch ex As Exception
            ' 例外が発生した場合、エラーメッセージを表示する
            UIUtil.ShowErrorMessage("ボタンの押下時にエラーが発生しました。",
                                    ex,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error,
                                    False)
        End Try
    End Sub
    ''' <summary>
    ''' A double-click uses the same path as OK, taking the grid's active row as the selection.
    ''' </summary>
    Private Sub shtLoginGroup_CellDoubleClick(sender As System.Object, e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles shtLoginGroup.CellDoubleClick
        Try
            Call SelectLoginGroup()
        Catch ex As Exception
            ' 例外が発生した場合、エラーメッセージを表示する
            UIUtil.ShowErrorMessage("セルをダブルクリックした時の処理で、エラー発生しました。",
                                    ex,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error,
                                    False)
        End Try
    End Sub
    Private Sub txtSearch_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSearch.TextChanged
        Try
            Call SetData()

        Catch ex As Exception
            ' 例外が発生した場合、エラーメッセージを表示する
            UIUtil.ShowErrorMessage("文字入力時に例外が発生しました。",
                                    ex,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error,
                                    False)
        End Try
    End Sub
    Private Sub optAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optKojin.CheckedChanged, optHojin.CheckedChanged, optAll.CheckedChanged
        Try
            ' イベントの発生したOptionButton取得
            Dim optControl As RadioButton = CType(sender, RadioButton)
            ' CheckedChanged fires both for the button being cleared and the one being set; acting
            ' only on the checked one filters once per switch.
            If optControl.Checked Then

                SetData()
            End If
        Catch ex As Exception
            ' 例外が発生した場合、エラーメッセージを表示する
            UIUtil.ShowErrorMessage("ラジオボタン切り替え時に例外が発生しました。",
                                    ex,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error,
                                    False)
        End Try
    End Sub

    Private Sub cboKessan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboKessan.SelectedIndexChanged
        Try
            SetData()
        Catch ex As Exception
            ' 例外が発生した場合、エラーメッセージを表示する
            UIUtil.ShowErrorMessage("決算月選択時に例外が発生しました。",
                                    ex,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error,
                                    False)
        End Try
    End Sub
#End Region

#Region "画面表示"
    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetData()
        ' Without a list, nothing is filtered and the grid keeps its previous contents.
        If Me.LoginGroupList Is Nothing Then Return

        Dim cmp As CompareInfo = Globalization.CultureInfo.CurrentCulture.CompareInfo
        ' The search ignores case, diacritics, hiragana/katakana differences and full/half width,
        ' so typing "abc" finds "ＡＢＣ".
        Dim options As CompareOptions = CompareOptions.IgnoreCase Or
                                        CompareOptions.IgnoreNonSpace Or
                                        CompareOptions.IgnoreKanaType Or
                                        CompareOptions.IgnoreWidth

        ' A group is kept when the search text occurs anywhere in its ID, name or reading; an
        ' empty search text matches every group because IndexOf of an empty string returns 0.
        Dim result = LoginGroupList.
            Where(Function(g) cmp.IndexOf(g.GroupID, txtSearch.Text, options) > -1 Or
                              cmp.IndexOf(g.GroupName, txtSearch.Text, options) > -1 Or
                              cmp.IndexOf(g.GroupNameRuby, txtSearch.Text, options) > -1)

        ' optHojin filters EnterpriseKbn to "0" and optKojin to "1"; with neither checked the
        ' value stays empty and no kind filter is applied.
        Dim EnterpriseKbn As String = String.Empty
        If Me.optHojin.Checked Then
            EnterpriseKbn = "0"
        ElseIf Me.optKojin.Checked Then
            EnterpriseKbn = "1"
        End If

        If Not String.IsNullOrEmpty(EnterpriseKbn) Then
            result = result.
                Where(Function(g) CBool(g.EnterpriseKbn = EnterpriseKbn))
        End If

        ' The 月 suffix is stripped so that a combo text such as "3月" is compared as "3" against
        ' ClosingMonth; empty combo text turns the month filter off.
        Dim ClosingMonth As String = Replace(Me.cboKessan.Text, "月", "")
        If Not String.IsNullOrEmpty(ClosingMonth) Then
            result = result.
                Where(Function(g) g.ClosingMonth = ClosingMonth)
        End If

        ' The sort fixes the row order that SelectLoginGroup relies on when it indexes ViewData by
        ' grid row; ToList also freezes the query so later filter changes cannot alter the bound
        ' rows.
        ViewData = result.OrderBy(Function(g) g.GroupID). _
                          ToList()

        ' 描画停止
        shtLoginGroup.Redraw = False
        ' フォーカス文書位置のクリア
        shtLoginGroup.KeyAction(KeyAction.GotoHome)

        ' データセット
        shtLoginGroup.DataShowHeadings = False
        shtLoginGroup.DataSource = Me.ViewData
        shtLoginGroup.Rows.SetAllRowsHeight(20)
        shtLoginGroup.Controller.InitCell()


        ' 描画再開
        shtLoginGroup.Redraw = True

    End Sub
#End Region

#Region "ログイングループ選択"
    ''' <summary>
    ''' ログイン可能なグループでログインする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectLoginGroup()
        ' An empty grid or no active row shows an information dialog and keeps the form open,
        ' leaving SelectedLoginGroup unchanged.
        If Me.shtLoginGroup.MaxRows = 0 OrElse Me.shtLoginGroup.ActivePosition.Row < 0 Then
            Dim frm As frmFwkMessageInfo = New frmFwkMessageInfo("情報", "データを選択してください。", MessageBoxButtons.OK, MessageBoxIcon.Information, False)
            frm.ShowDialog()
            Exit Sub
        End If

        Me.SelectedLoginGroup = ViewData(Me.shtLoginGroup.ActivePosition.Row)
        ' Setting DialogResult on the modally shown form closes it, and the caller then reads
        ' SelectedLoginGroup.
        Me.DialogResult = DialogResult.OK

    End Sub
#End Region

End Class
