' Decides whether the update-download notice applies. It returns True only when the stored
' execution type is neither Mobile nor Local, the user passes HasUpdateNoticeKbn, and the first
' row of the system information has UpdateNoticeKbn set.
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

Public Class ModuleDownLoadUtil

    Public Function GetUpdateInfo(ByVal usercontext As UserContextData) As Boolean
        'アップデートダウンロードの確認をリモートDBから取得する。
        'で、ローカルDBに設定 
        'ただし、その他の条件を考慮し戻り値とする。その他の条件は以下
        '実行形態：サーバかクライアント
        '権限：更新ダウンロード実行権限持ってるか
        '回線：閲覧回線である

        Dim fwkModule As New FwkModuleDownLoadLogicGW
        Dim dsSystemInfo As DataSet
        Dim localType As FwkConst.LocalType
        Dim bolBuf As Boolean = False

        '実行形態情報を取得
        localType = CInt(RegUtil.GetSettingString("LocalType", "SystemInfo"))

        ' Mobile and Local return False before any gateway call is made.
        If localType = FwkConst.LocalType.Mobile _
            Or localType = FwkConst.LocalType.Local Then
            Return bolBuf
        End If

        '権限チェック
        If Not fwkModule.HasUpdateNoticeKbn(usercontext) Then Return bolBuf

        'アップデートダウンロード通知フラグを参照する
        'ローカルDBに設定
        dsSystemInfo = fwkModule.GetSystemInfo(usercontext)

        ' Only row 0 of table 0 is read, so an empty result set would throw here instead of
        ' returning False.
        If NullReplace.NBool(dsSystemInfo.Tables(0).Rows(0).Item("UpdateNoticeKbn")) Then
            bolBuf = True
        End If

        Return bolBuf

    End Function

End Class
