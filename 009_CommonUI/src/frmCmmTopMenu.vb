Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

''' <summary>
''' e-PAPのトップメニュー。ログイン後に最初に開く画面で、各ボタンはフレームワークの画面とダイアログを開きます。
''' 検索やダイアログで選んだ値は txtResult に、銀行検索で選んだ銀行はコードを txtBankCode、名称をその次の txtBankName に表示します。
''' この画面を閉じると e-PAP が終了します。
''' </summary>
Public Class frmCmmTopMenu

    ''' <summary>銀行検索のガイド (ログイン後の UserContext で作るので Load で作ります)</summary>
    Private WithEvents bankSearch As FwkJalnorexBankSearch
    ''' <summary>都道府県の入力ガイド</summary>
    Private WithEvents todofukenGuide As JalnorexGuide2

    ''' <summary>
    ''' Both guide fields stay Nothing until this handler runs, so the click and close handlers
    ''' below depend on Load having run first.
    ''' </summary>
    Private Sub frmCmmTopMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.DesignMode Then Return
        ' どちらのガイドもボタンで開き、データはビューでなくここで渡します。
        bankSearch = New FwkJalnorexBankSearch(Me) With {.IsViewConnect = False, .IsCodeInput = True}
        todofukenGuide = New JalnorexGuide2 With {.ParentForm = Me, .TargetControl = txtResult, .IsViewConnect = False, .GuideTitle = "都道府県",
                                                  .DataIndexTargetCode = 0, .DataIndexTargetName = 1,
                                                  .ColumnFormats = {New JalnorexGuide2.GuideColumnFormat With {.Name = "コード", .ColumnWidth = 60, .Visible = True},
                                                                    New JalnorexGuide2.GuideColumnFormat With {.Name = "都道府県", .ColumnWidth = 120, .Visible = True}}}
    End Sub

    ''' <summary>
    ''' F12 goes through Me.Close, so the form's normal closing path runs, the same as closing the
    ''' window.
    ''' </summary>
    Private Sub frmCmmTopMenu_F12KeyDown() Handles MyBase.F12KeyDown
        Me.Close()
    End Sub

    Private Sub btnMessageBoard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMessageBoard.Click
        ' The form to open comes from the button's FormID, so the target is changed on the button,
        ' not here; btnInvitationList and btnGraph work the same way.
        Me.NextFormOpen(btnMessageBoard.FormID)
    End Sub

    Private Sub btnZipcode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZipcode.Click
        ' The dialog is given txtResult as its target and its current text as the search key, and
        ' is shown modal through FormController with this form as owner.
        Using dialog As New frmFwkZipcodeSearch With {.TargetControl = txtResult, .SearchName = txtResult.Text}
            FormController.Instance.ShowDialog(dialog, Me)
            ' Any SelectKbn other than Cancel counts as a choice and overwrites txtResult with the
            ' zip code and address joined by one space.
            If dialog.SelectKbn <> frmFwkZipcodeSearch.SelectedType.Cancel Then
                txtResult.Text = dialog.Zipcode & " " & dialog.Address
            End If
        End Using
    End Sub

    Private Sub btnBank_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBank.Click
        ' 銀行検索は閉じるたびに対象を外すので、開くたびに指定します。
        bankSearch.TargetControl = txtBankCode
        txtBankCode.Focus()
        bankSearch.ShowGuide()
    End Sub

    Private Sub btnHojinNumber_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHojinNumber.Click
        ' The holder carries the search key in (txtResult's text as company name) and the
        ' selection out, so it outlives the dialog.
        Dim holder As New FwkHojinNumberDataHolder With {.KeyCompanyName = txtResult.Text}
        Using dialog As New frmFwkHojinNumberSelect
            FormController.Instance.ShowDialog(dialog, Me, holder)
        End Using
        ' This is read after the Using has disposed the dialog, which works because the result
        ' lives in the holder; when IsNeedUpdate is False, txtResult keeps its text.
        If holder.IsNeedUpdate Then
            txtResult.Text = holder.SelectHojinNumber & " " & holder.SelectCompanyName
        End If
    End Sub

    Private Sub btnTodofuken_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTodofuken.Click
        txtResult.Focus()
        ' The prefecture table is fetched through the gateway with this form's UserContext on
        ' every click and handed straight to the guide.
        todofukenGuide.DisplayGuide(New FwkCmmTodofukenCodeLogicGW().GetData(Me.UserContext).CmmTodofukenCodeDs)
    End Sub

    Private Sub todofukenGuide_GuideClose(ByVal SelectData As DataSet, ByVal IsOKClose As Boolean) Handles todofukenGuide.GuideClose
        If SelectData IsNot Nothing Then
            txtResult.Text = NullReplace.NStr(SelectData.Tables(0).Rows(0)("TodofukenName"))
        End If
        todofukenGuide.DeleteGuide()
    End Sub

    Private Sub btnLibSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLibSelect.Click
        ' The dialog is preset to save TopMenu.txt with a single text filter, so InLibFilterIndex
        ' 1 selects that filter.
        Using dialog As New frmFwkLibSelect With {.LoadMode = "2", .BunshoName = "トップメニュー", .InLibTitle = "保存先",
                                                  .InLibFileName = "TopMenu.txt", .InLibDefaultExt = "txt", .InLibFilter = "テキスト|*.txt", .InLibFilterIndex = 1}
            If FormController.Instance.ShowDialog(dialog, Me) = DialogResult.OK Then
                ' When ShijiInfo is "1" the box gets OutCorporateID, otherwise OutLibFilePath; any
                ' result other than OK leaves txtResult unchanged.
                txtResult.Text = If(dialog.ShijiInfo = "1", dialog.OutCorporateID, dialog.OutLibFilePath)
            End If
        End Using
    End Sub

    Private Sub btnFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFolder.Click
        ' Unlike the other file dialogs here, this one is built with the UserContext; only OK
        ' writes DirectoryPath to txtResult.
        Using dialog As New JalnorexFolderDialog(Me.UserContext)
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                txtResult.Text = dialog.DirectoryPath
            End If
        End Using
    End Sub

    Private Sub btnOpenFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenFile.Click
        Using dialog As New JalnorexOpenFileDialog With {.Title = "ファイルを開く"}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                txtResult.Text = dialog.FileName
            End If
        End Using
    End Sub

    Private Sub btnSaveFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveFile.Click
        ' Filter and DefaultExt repeat the txt settings given to the library dialog in
        ' btnLibSelect_Click.
        Using dialog As New JalnorexSaveFileDialog With {.Title = "名前を付けて保存", .Filter = "テキスト|*.txt", .DefaultExt = "txt"}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                txtResult.Text = dialog.FileName
            End If
        End Using
    End Sub

    Private Sub btnInvitationList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInvitationList.Click
        Me.NextFormOpen(btnInvitationList.FormID)
    End Sub

    Private Sub btnKomonsakiSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnKomonsakiSelect.Click
        ' ヘッダーの顧問先切替と同じ顧問先選択を開きます。選んだ顧問先はこの画面の UserContext に入り、ヘッダーに表示します。
        Using dialog As New frmCmmKomonsakiSelect(Me)
            FormController.Instance.ShowDialog(dialog, Me)
        End Using
        ' The header is redrawn after every close of the dialog, cancelled or not, so it shows the
        ' context as it now stands.
        uclBaseHeader.RedrawByContextData()
    End Sub

    Private Sub btnGraph_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGraph.Click
        Me.NextFormOpen(btnGraph.FormID)
    End Sub

End Class
