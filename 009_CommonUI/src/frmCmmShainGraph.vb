Imports System.Data.SqlClient
Imports C1.Win.C1Chart
Imports Jalnorex.Pap05.Framework.DataAccess

''' <summary>
''' 社員数グラフ。トップメニューのグラフで開き、選んだ顧問先の年末調整の社員数を年分ごとの棒グラフで表示します。
''' 保存 (F10)・呼出し (F11)・出力指示 (F9) は frmFwkGraphBase が行います。
''' </summary>
Public Class frmCmmShainGraph
    Inherits frmFwkGraphBase

    ''' <summary>社員数のグラフ (保存ファイルでは chtShain.XML)</summary>
    Friend WithEvents chtShain As JalnorexChart

    Public Sub New()
        MyBase.New()
        Me.Name = "frmCmmShainGraph"
        Me.Text = "社員数グラフ"
        Me.FormVersion = "1"
        ' Built in code and placed in pnlChartArea, which the base form supplies.
        chtShain = New JalnorexChart With {.Name = "chtShain", .Dock = DockStyle.Fill}
        pnlChartArea.Controls.Add(chtShain)
    End Sub

    Private Sub frmCmmShainGraph_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Returning early in the designer keeps the database from being opened there.
        If Me.DesignMode Then Return
        LoadProcessing(Nothing)
    End Sub

    ''' <summary>顧問先の年分ごとに、訂正退避でない社員の行を数えて棒にします。</summary>
    Public Overrides Sub LoadUsually()
        Dim years As New DataTable
        Dim points As New List(Of PointF)
        With chtShain.chtControl
            .Header.Text = UserContext.Komonsaki.Name & " 社員数"
            .ChartGroups.Group0.ChartType = Chart2DTypeEnum.Bar
            Using con As SqlConnection = Connection.Create("Pap05DB")
                con.Open()
                Using cmd As New SqlCommand("SELECT S.NaibuID, S.DataVersion FROM M_CmmKomonsakiInfo K INNER JOIN M_CmmKomonsakiShoriKbn S" &
                                            " ON K.JimushoID = S.JimushoID AND K.NaibuID = S.NaibuID" &
                                            " WHERE K.JimushoID = @JimushoID AND K.KomonsakiID = @KomonsakiID AND S.SubSystemID = @SubSystemID ORDER BY S.DataVersion", con),
                      adapter As New SqlDataAdapter(cmd)
                    cmd.Parameters.AddWithValue("@JimushoID", UserContext.JimushoID)
                    cmd.Parameters.AddWithValue("@KomonsakiID", UserContext.Komonsaki.KomonsakiID)
                    cmd.Parameters.AddWithValue("@SubSystemID", "Nen")
                    adapter.Fill(years)
                End Using
                For Each row As DataRow In years.Rows
                    ' A table name cannot be a parameter, so the year is concatenated; CInt makes
                    ' it a plain integer, so DataVersion 5 reads M_NenShainInfo5.
                    Dim year As Integer = CInt(row("DataVersion"))
                    Using cmd As New SqlCommand("SELECT COUNT(*) FROM M_NenShainInfo" & year &
                                                " WHERE JimushoID = @JimushoID AND NaibuID = @NaibuID AND TeiseiTaihiKbn = @TeiseiTaihiKbn", con)
                        cmd.Parameters.AddWithValue("@JimushoID", UserContext.JimushoID)
                        cmd.Parameters.AddWithValue("@NaibuID", row("NaibuID"))
                        cmd.Parameters.AddWithValue("@TeiseiTaihiKbn", "0")
                        ' X is the running position, not the year: points.Count + 1 is taken
                        ' before Add, so the third year gets X 3. COUNT(*) always returns a
                        ' number, so CInt does not see DBNull.
                        points.Add(New PointF(points.Count + 1, CInt(cmd.ExecuteScalar())))
                    End Using
                    ' points.Count now includes the new point, so the label sits at the same X,
                    ' for example 3 for the third year.
                    .ChartArea.AxisX.ValueLabels.Add(New ValueLabel With {.NumericValue = points.Count, .Text = year & "年分"})
                Next
            End Using
            ' A single series receives all points; when the client has no years it stays empty and
            ' the chart shows no bars.
            With .ChartGroups.Group0.ChartData.SeriesList.AddNewSeries()
                .Label = "社員数"
                .PointData = points.ToArray()
            End With
        End With
    End Sub

End Class
