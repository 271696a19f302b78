' Reads help context through HelpDac by HelpID and ControlID, and lists every subsystem revision
' for the office through VersionControlDac. It also keeps per-user KinoKyokaDispManageInfo records
' through FwkKinoKyokaDispManageInfoDac. These records are keyed by office, user, subsystem, three
' revisions, form node and control name, and saving one deletes the existing record for that key
' before inserting the new one.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

Partial Public Class FwkHelpLogic
    Inherits BusinessLogicBase


#Region "[ 公開メソッド ]"

    ''' <summary>
    ''' ヘルプ文脈を取得します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="HelpID">ヘルプID</param>
    ''' <param name="ControlID">コントロールID</param>
    ''' <returns>取得結果データ</returns>
    Public Function GetHelpContext(ByVal UserContext As UserContextData, ByVal HelpID As String, ByVal ControlID As String) As HelpData

        ' HelpID must not be Nothing. ControlID has no such check and is passed on unchanged.
        Assert(HelpID Is Nothing = False, "HelpID は必須です。")

        ' The new HelpData is replaced by the DAC's result, so the caller gets exactly what
        ' HelpDac returns.
        Dim result As New HelpData
        Dim helpDao As New HelpDac()

        result = helpDao.GetHelpData(UserContext, HelpID, ControlID)

        Return result

    End Function

    ''' <summary>
    ''' データベースバージョン
    ''' </summary>
    ''' <param name="userContext">ユーザキーコンテキスト</param>
    ''' <returns>サブシステムのリビジョン</returns>
    Public Function GetVersion(ByVal userContext As UserContextData) As DataSet

        Dim Dac As New VersionControlDac()
        ' Only the office ID scopes this read, so the revisions of all subsystems come back in one
        ' DataSet.
        Dim data As DataSet = Dac.GetSubSystemRevisionAll(userContext.JimushoID)

        Return data

    End Function

    'Rev10.0
    ''' <summary>
    ''' 機能許諾外表示情報マネージ情報を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザキーコンテキスト</param>
    ''' <returns>機能許諾外表示情報マネージ情報</returns>
    Public Function GetKinoKyokaDispManageInfo(ByVal userContext As UserContextData) As DataSet
        Dim dac As New FwkKinoKyokaDispManageInfoDac
        ' Records are read for the current user within the office, with no subsystem or revision
        ' filter applied here.
        Return dac.GetKinoKyokaDispManageInfo(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' 機能許諾外表示情報マネージ情報を登録する
    ''' </summary>
    ''' <param name="userContext">ユーザキーコンテキスト</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <param name="Revision1">リビジョン1</param>
    ''' <param name="Revision2">リビジョン2</param>
    ''' <param name="Revision3">リビジョン3</param>
    ''' <param name="FormNodeID">機能ノードID</param>
    ''' <param name="ControlName">コントロール名</param>
    ''' <param name="IchijiHihyojiFlg">一時非表示フラグ</param>
    ''' <returns>実行結果</returns>
    Public Function SetKinoKyokaDispManageInfo(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal Revision1 As Integer, ByVal Revision2 As Integer, ByVal Revision3 As Integer, ByVal FormNodeID As String, ByVal ControlName As String, ByVal IchijiHihyojiFlg As Boolean) As Integer

        Dim ValidProc As New FwkKinoKyokaDispManageInfoDac
        ' Deleting first with the same key fields makes a repeated save replace the earlier record
        ' instead of adding a second one.
        ValidProc.DeleteKinoKyokaDispManageInfo(userContext.JimushoID, userContext.User.UserID, SubSystemID, Revision1, Revision2, Revision3, FormNodeID, ControlName, Nothing, Nothing, 0)

        ' The method returns the insert's result, and the count from the delete is discarded.
        Return ValidProc.SetKinoKyokaDispManageInfo(userContext.JimushoID, userContext.User.UserID, SubSystemID, Revision1, Revision2, Revision3, FormNodeID, ControlName, IchijiHihyojiFlg, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' 一時非表示フラグのマネージ情報を削除する
    ''' </summary>
    ''' <param name="userContext">ユーザキーコンテキスト</param>
    ''' <returns>実行結果</returns>
    Public Function DeleteKinoKyokaDispManageInfoByIchiji(ByVal userContext As UserContextData) As Integer
        Dim FwkKinoKyokaDispManageInfo As New FwkKinoKyokaDispManageInfoDac
        ' Only the office and user IDs are passed, so the scope is the current user. The DAC
        ' decides which rows count as temporarily hidden.
        Return FwkKinoKyokaDispManageInfo.DeleteKinoKyokaDispManageInfoByIchiji(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing, 0)
    End Function
#End Region

End Class
