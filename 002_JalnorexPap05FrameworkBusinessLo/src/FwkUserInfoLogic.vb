' Serves as the business-logic facade for user records of the current office. Each public method
' builds a fresh UserInfoDac, LoginUserDac or FwkVersionControlLogic and forwards the office ID
' from the user context, plus either a given user ID or the logged-in user's own ID. Getters and
' setters come in pairs for per-user settings such as the supply-order data, the print item
' setting and the initial menu of two subsystems. The two sub-system maintenance methods first
' fetch the "Nen" version history and hand it to the DAC. They are the only methods here that
' accept a caller's connection and transaction.
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' ユーザー情報のロジック
''' </summary>
''' <remarks>
''' ユーザー情報のロジッククラス
''' </remarks>
<ClassVersionAttribute("11.0.0")> _
Public Class FwkUserInfoLogic
	Inherits BusinessLogicBase

	''' <summary>
	''' ユーザー情報を取得します。
	''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="UserID">ユーザーID</param>
       ''' <returns>ログインしているユーザーの情報</returns>
       ''' <remarks>ログインしているユーザーの情報を返します。</remarks>
	''' <UpdateInfo date="2005/10/03">Generate by Base Programming Support Tool</UpdateInfo>
       Public Function GetUserInfo(ByVal UserContext As UserContextData, ByVal UserID As String) As UserInfoResultData

           '指定された事務所IDでデータアクセス処理を実行します。
           Dim UserInfoDac As New UserInfoDac
           ' Looks up the user named by UserID, which need not be the logged-in user; only the
           ' office comes from UserContext.
           Return UserInfoDac.GetUserInfo(UserContext.JimushoID, UserID, Nothing, Nothing, 0)

	End Function

       ''' <summary>
       ''' ユーザー情報一覧を取得します。
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <returns>ユーザー情報</returns>
       ''' <remarks>ユーザー情報一覧を返します。</remarks>
       ''' <UpdateInfo date="2006/06/08">Generate by Base Programming Support Tool</UpdateInfo>
       Public Function GetUserInfoList(ByVal UserContext As UserContextData) As UserInfoResultData()

           Dim dac As New UserInfoDac
           ' Lists users of the office taken from the context; no user filter is passed.
           Return dac.GetUserInfoList(UserContext.JimushoID, Nothing, Nothing, 0)

       End Function

       ''' <summary>
       ''' 支給出力ボタンの表示可否を返します。
       ''' </summary>
       Public Function GetDisplaySupplyOrderButton(ByVal UserContext As UserContextData) As Boolean

           Dim UserInfoDac As New UserInfoDac
           ' Queries supply-order info for the logged-in user of the context, unlike
           ' GetSupplyOrderInfo below, which takes any UserID.
           Dim ds As System.Data.DataSet = UserInfoDac.GetSupplyOrderInfo _
             (UserContext.JimushoID, UserContext.User.UserID, Nothing, Nothing, 0)

           ' Expects at least one row in the first table; with no rows, Rows(0) raises an
           ' IndexOutOfRangeException instead of giving a default.
           Dim row As DataRow = ds.Tables(0).Rows(0)

           ' A missing flag counts as showing the button, so a user whose SupplyOrderFlg was never
           ' set gets True.
           If IsDBNull(row("SupplyOrderFlg")) = True Then
               Return True
           End If

           ' Otherwise the stored flag decides, converted through NullReplace.NBool.
           Return NullReplace.NBool(row("SupplyOrderFlg"))

       End Function

       ''' <summary>
       ''' 支給情報ID、パスワードを取得します
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="UserID">ユーザーID</param>
       ''' <returns>データセット</returns>
       Public Function GetSupplyOrderInfo(ByVal UserContext As UserContextData, ByVal UserID As String) As System.Data.DataSet

           Dim UserInfoDac As New UserInfoDac
           ' Returns the raw DataSet for any UserID in the office; GetDisplaySupplyOrderButton
           ' reads the SupplyOrderFlg column of this same query.
           Return UserInfoDac.GetSupplyOrderInfo _
             (UserContext.JimushoID, UserID, Nothing, Nothing, 0)

       End Function

       ''' <summary>
       ''' 支給情報ID、パスワード情報を登録します
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="UserID">ユーザーID</param>
       ''' <param name="SupplyOrderFlg">支給出力フラグ</param>
       ''' <param name="SupplyOrderID">支給情報ID</param>
       ''' <param name="SupplyOrderPassword">支給情報パスワード</param>
       ''' <returns>変更されたレコード数</returns>
       Public Function SetSupplyOrderInfo(ByVal UserContext As UserContextData, ByVal UserID As String, _
                                          ByVal SupplyOrderFlg As Boolean, _
                                          ByVal SupplyOrderID As String, ByVal SupplyOrderPassword As String) As Integer

           Dim UserInfoDac As New UserInfoDac
           ' Writes flag, ID and password in one DAC call and returns the count of changed records
           ' the DAC reports.
           Return UserInfoDac.SetSupplyOrderInfo _
             (UserContext.JimushoID, UserID, SupplyOrderFlg, SupplyOrderID, SupplyOrderPassword, Nothing, Nothing, 0)

       End Function

       ''' <summary>
       ''' ログインユーザー情報を取得します
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="TerminalGuid">TermianlGUID</param>
       ''' <returns>データセット</returns>
       Public Function GetLoginUserByTerminalGuid(ByVal UserContext As UserContextData, ByVal TerminalGuid As String) As System.Data.DataSet

           Dim UserInfoDac As New LoginUserDac()
           ' Uses LoginUserDac rather than UserInfoDac, matching on the office ID and the terminal
           ' GUID only.
           Return UserInfoDac.SelectLoginTerminalGuid(UserContext.JimushoID, TerminalGuid)

       End Function

       ''' <summary>
       ''' 印刷項目設定区分を取得します
       ''' </summary>
       ''' <param name="userContext">ユーザーコンテキスト</param>
       Public Function GetPrintItemSettingKbn(ByVal userContext As UserContextData) As String
           Dim UserInfoDac As New UserInfoDac
           ' Reads the value for the logged-in user of the context; SetPrintItemSettingKbn writes
           ' the same setting under the same key.
           Return UserInfoDac.GetPrintItemSettingKbn(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing)
       End Function

       ''' <summary>
       ''' 印刷項目設定区分を設定します
       ''' </summary>
       ''' <param name="userContext">ユーザーコンテキスト</param>
       ''' <param name="PrintItemSettingKbn">値</param>
       Public Function SetPrintItemSettingKbn(ByVal userContext As UserContextData, ByVal PrintItemSettingKbn As String) As Integer
           Dim UserInfoDac As New UserInfoDac
           ' Stores the given value against the office and the logged-in user and returns the
           ' DAC's Integer result unchanged.
           Return UserInfoDac.SetPrintItemSettingKbn(userContext.JimushoID, userContext.User.UserID, PrintItemSettingKbn, Nothing, Nothing)
       End Function

       ''' <summary>
       ''' 資産管理初期表示画面区分を取得します
       ''' </summary>
       ''' <param name="userContext">ユーザーコンテキスト</param>
       Public Function GetZaiUserSetteiMenuKbn(ByVal userContext As UserContextData) As String
           Dim userInfoDac As New UserInfoDac
           ' Follows the same pattern as the print item setting: the key is the office ID plus the
           ' logged-in user ID, and SetZaiUserSetteiMenuKbn writes what this reads.
           Return userInfoDac.GetZaiUserSetteiMenuKbn(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing)
       End Function

       ''' <summary>
       ''' 資産管理初期表示画面区分を設定します
       ''' </summary>
       ''' <param name="userContext">ユーザーコンテキスト</param>
       ''' <param name="ZaiUserSetteiMenuKbn">値</param>
       Public Function SetZaiUserSetteiMenuKbn(ByVal userContext As UserContextData, ByVal ZaiUserSetteiMenuKbn As String) As Integer
           Dim userInfoDac As New UserInfoDac
           Return userInfoDac.SetZaiUserSetteiMenuKbn(userContext.JimushoID, userContext.User.UserID, ZaiUserSetteiMenuKbn, Nothing, Nothing)
       End Function

       ''' <summary>
       ''' 内訳初期表示画面区分を取得します
       ''' </summary>
       ''' <param name="userContext">ユーザーコンテキスト</param>
       Public Function GetNkyUserSetteiMenuKbn(ByVal userContext As UserContextData) As String
           Dim userInfoDac As New UserInfoDac
           ' Counterpart of SetNkyUserSetteiMenuKbn, keyed the same way.
           Return userInfoDac.GetNkyUserSetteiMenuKbn(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing)
       End Function

       ''' <summary>
       ''' 内訳初期表示画面区分を設定します
       ''' </summary>
       ''' <param name="userContext">ユーザーコンテキスト</param>
       ''' <param name="NkyUserSetteiMenuKbn">値</param>
       Public Function SetNkyUserSetteiMenuKbn(ByVal userContext As UserContextData, ByVal NkyUserSetteiMenuKbn As String) As Integer
           Dim userInfoDac As New UserInfoDac
           Return userInfoDac.SetNkyUserSetteiMenuKbn(userContext.JimushoID, userContext.User.UserID, NkyUserSetteiMenuKbn, Nothing, Nothing)
       End Function

       ''' <summary>
       ''' ユーザーサブシステムを解除します
       ''' </summary>
       Public Function DeleteUserSubSystem(ByVal userContext As UserContextData, ByVal deleteUserID As String, _
                                           Optional ByVal con As SqlConnection = Nothing, _
                                           Optional ByVal trans As SqlTransaction = Nothing) As Integer

           ' The version lookup takes no connection or transaction, so it runs apart from the
           ' caller's con and trans.
           Dim LogicObj As New FwkVersionControlLogic
           Dim wVer As New Jalnorex.Pap05.Framework.Data.VersionControlDataCollection
           ' The collection created just above is replaced by this result, which is Nothing when
           ' the office has no "Nen" history rows; that Nothing is what the DAC then receives.
           wVer = LogicObj.GetSubSystemVersionHistory(userContext, "Nen")
           Dim dac As New UserInfoDac
           ' con and trans are forwarded as given, so a caller can run this delete inside its own
           ' transaction; when omitted they stay Nothing.
           Return dac.DeleteUserSubSystem(userContext.JimushoID, deleteUserID, wVer, con, trans)

       End Function

       ''' <summary>
       ''' ユーザーサブシステムを更新します
       ''' </summary>
       Public Function updateUserSubSystem(ByVal userContext As UserContextData, ByVal beforeUserID As String, _
                                                ByVal afterUserID As String, Optional ByVal con As SqlConnection = Nothing, _
                                                Optional ByVal trans As SqlTransaction = Nothing) As Integer

           Dim LogicObj As New FwkVersionControlLogic
           Dim wVer As New Jalnorex.Pap05.Framework.Data.VersionControlDataCollection
           ' Fetches the same "Nen" history as DeleteUserSubSystem, which may likewise be Nothing.
           wVer = LogicObj.GetSubSystemVersionHistory(userContext, "Nen")
           Dim dac As New UserInfoDac
           ' Passes the old and new user IDs together with the version history and the caller's
           ' con and trans, returning the DAC's Integer result.
           Return dac.updateUserSubSystem(userContext.JimushoID, beforeUserID, afterUserID, wVer, con, trans)

       End Function

       ''' <summary>指定された顧問先・サブシステムに対して権限が割り当てられているユーザー一覧を返します。</summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="KomonsakiID">対象顧問先</param>
       ''' <param name="SubSystemID">対象サブシステム</param>
       ''' <param name="isKomosankiuserOnly">取得対象を担当ユーザーに限定する場合 true</param>
       ''' <returns>対象ユーザーの一覧</returns>
       ''' <remarks>担当ユーザ限定指定がある場合、他顧問先との兼務ユーザーも担当になっている
       ''' 顧問先に対して担当になっている場合 担当ユーザーとして取得対象となります。</remarks>
       ''' <UpdateInfo date="2010/07/13">Generate by Base Programming Support Tool</UpdateInfo>
       Public Function GetUserInfoListByKomonsakiPermission(UserContext As UserContextData, KomonsakiID As String, _
           SubSystemID As String, isKomosankiuserOnly As Boolean) As UserInfoResultData()
           Dim dac As New UserInfoDac
           ' This method adds no filtering of its own; KomonsakiID, SubSystemID and the flag go
           ' straight to the DAC along with the office ID.
           Return dac.GetUserInfoListByKomonsakiPermission(UserContext.JimushoID, KomonsakiID, SubSystemID, isKomosankiuserOnly, Nothing, Nothing, 0)
       End Function
   End Class
