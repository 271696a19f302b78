''' <summary>データダウンロードの制御 (M_FwkDwldControl。DownloadType "9" はお知らせを使わない)</summary>
Public Class DwldControlDac

    Public Function GetDwldControl(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' The result table is named M_FwkDwldControl; an office with no row yields an empty table.
        Return Fill("Pap05DB", "M_FwkDwldControl", "SELECT DownloadType FROM M_FwkDwldControl WHERE JimushoID = @J", con, tran, "@J", jimushoID)
    End Function

End Class

''' <summary>お知らせ (M_FwkDwldNoticeControl) と、ダウンロードサービスへ渡す e-PAP のライセンス・バージョン情報</summary>
Public Class DwldNoticeControlDac

    Private Const Db As String = "Pap05DB"

    ''' <summary>お知らせ (useNoticeFlg "TRUE" なら使う行、isDownloadType2 ならサーバからのお知らせだけ)</summary>
    Public Function GetDwldNoticeControl(ByVal jimushoID As String, ByVal useNoticeFlg As String, ByVal isDownloadType2 As Boolean,
                                         ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' The Boolean @U compares with UseNoticeFlg. When @T is False the ServerNoticeFlg test is
        ' skipped, and rows come newest UpdateTime first.
        Return Fill(Db, "M_FwkDwldNoticeControl", "SELECT NoticeKbn, NoticeID, Contents, UpdateTime, PublicDate FROM M_FwkDwldNoticeControl" &
                    " WHERE UseNoticeFlg = @U AND (@T = 0 OR ServerNoticeFlg = 1) ORDER BY UpdateTime DESC", con, tran,
                    "@U", String.Equals(useNoticeFlg, "TRUE", StringComparison.OrdinalIgnoreCase), "@T", isDownloadType2)
    End Function

    Private Shared Function AddTable(ByVal ds As DataSet, ByVal table As String, ByVal jimushoID As String) As DataSet
        ' The table name is both the query source and the result table name. Because con is
        ' Nothing, each call opens and commits its own connection.
        Return FillTo(ds, Db, table, "SELECT * FROM " & table & " WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID)
    End Function

    Public Function GetePAPInfo(ByVal jimushoID As String) As DataSet
        Dim ds As New DataSet
        ' The three tables are read in separate transactions, so they are not one consistent
        ' snapshot.
        For Each table As String In {"M_FwkSystemInfo", "M_FwkSystemControl", "T_FwkVersionControl"}
            AddTable(ds, table, jimushoID)
        Next
        Return ds
    End Function

    Public Function GetJuyoDispePAPInfo(ByVal jimushoID As String, ByVal ds As DataSet) As DataSet
        ' The tables are added to the caller's ds. A table already in it, such as M_FwkSystemInfo
        ' from GetePAPInfo, gets the rows appended.
        For Each table As String In {"M_FwkDssLicenceInfo", "M_FwkSystemControl", "M_FwkSystemInfo", "T_FwkVersionControl", "M_CmmOptionLicenceInfo"}
            AddTable(ds, table, jimushoID)
        Next
        Return ds
    End Function

    Public Function GetZaiSystemInfo(ByVal jimushoID As String, ByVal ds As DataSet) As DataSet
        ' If ds is Nothing, FillTo returns a new DataSet holding only this table.
        Return AddTable(ds, "M_ZaiSystemInfo", jimushoID)
    End Function

End Class

''' <summary>モジュールの更新履歴 (T_FwkVersionControl の UpdateHistory)</summary>
Public Class ModuleDownLoadDac

    Public Function GetUpdateHistory(ByVal jimushoID As String, ByVal subSystemID As String) As DataSet
        ' The result table is "UpdateHistory", highest DataVersion first.
        Return Fill("Pap05DB", "UpdateHistory", "SELECT SubSystemID, DataVersion, Revision, DisplayVersion, UpdateHistory FROM T_FwkVersionControl WHERE JimushoID = @J AND SubSystemID = @S" &
                    " ORDER BY DataVersion DESC", Nothing, Nothing, "@J", jimushoID, "@S", subSystemID)
    End Function

End Class
