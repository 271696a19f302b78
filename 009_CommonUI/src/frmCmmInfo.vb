''' <summary>
''' お知らせ一覧 (ステータスバーの緊急のお知らせから「お知らせを見る」で開く画面)。ステータスバーの監視 (JuyoInfoWatcher) が
''' 持っている重要なお知らせとダウンロードのお知らせを、公開日と内容で並べます。
''' </summary>
Public Class frmCmmInfo
    Inherits FormBase

    Friend WithEvents lvwInfo As System.Windows.Forms.ListView

    Public Sub New()
        MyBase.New()
        ' Both sources share these two columns: a date on the left and the notice text on the
        ' right.
        Me.lvwInfo = New System.Windows.Forms.ListView
        Me.lvwInfo.Name = "lvwInfo"
        Me.lvwInfo.View = View.Details
        Me.lvwInfo.FullRowSelect = True
        Me.lvwInfo.Dock = DockStyle.Fill
        Me.lvwInfo.Columns.Add("公開日", 100)
        Me.lvwInfo.Columns.Add("お知らせ", 480)
        Me.Controls.Add(Me.lvwInfo)
        Me.Name = "frmCmmInfo"
        Me.Text = "お知らせ"
        Me.ClientSize = New Size(600, 400)
    End Sub

    Private Sub frmCmmInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Each source is checked for Nothing, so the form opens with an empty list rather than
        ' failing when nothing has been fetched yet.
        Dim watcher As JuyoInfoWatcher = JuyoInfoWatcher.Instance
        If watcher.JuyoInfo IsNot Nothing AndAlso watcher.JuyoInfo.JuyoInfoList IsNot Nothing Then
            For Each j As JuyoInfoItem In watcher.JuyoInfo.JuyoInfoList
                ' Important notices show a fixed label chosen by ShogaiKbn, not their contents;
                ' the date is zero-padded year/month/day.
                lvwInfo.Items.Add(New ListViewItem({j.PublicDateFrom.ToString("yyyy/MM/dd"), If(j.ShogaiKbn, "システム障害のお知らせ", "重要なお知らせ")}))
            Next
        End If
        If watcher.DwldNewsInfo IsNot Nothing AndAlso watcher.DwldNewsInfo.DwldInfo IsNot Nothing Then
            For Each row As DataRow In watcher.DwldNewsInfo.DwldInfo.Rows
                ' PublicDate is shown as stored, not reformatted; CRLF becomes a space so
                ' multi-line contents fit in one row. These rows follow the important notices,
                ' with no sorting.
                lvwInfo.Items.Add(New ListViewItem({NullReplace.NStr(row("PublicDate")), NullReplace.NStr(row("Contents")).Replace(vbCrLf, " ")}))
            Next
        End If
    End Sub

End Class
