' Builds and saves report print-item settings. The general settings table comes first, then
' tree-node and item rows merged across several output group codes. A per-user setting read
' through UserInfoDac picks the DAC methods: "0" uses the shared tables and any other value the
' per-user ones. This rule is applied the same way when reading and when saving. GetJigyoNendo
' supplies the business year for both, taken from the current subsystem's entry in
' FwkKomonsakiUtilLogic. The remaining public methods pass their arguments straight to
' PrintItemSettingDac.
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library.Attribute


''' <summary>
''' 帳票出力項目設定ロジック
''' </summary>
''' <history>
''' 2011/06/09　スコープ区分「印刷項目種別区分」によるフィルタリングはサブシステムに
'''                         依存しないよう変更
''' </history>
<ClassVersionAttribute("11.0.0")> _
Public Class FwkPrintItemSettingLogic
    Inherits BusinessLogicBase

    ''' <summary>
    ''' 帳票出力項目の一覧を取得する。判定する対象が複数のPrintItemSettingコントロールであるケースのため、
    ''' コントロールの判定基準となる出力区分コードをパラメータとする。
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="groupCode">出力区分コード</param>
    ''' <returns>帳票出力項目のデータセット</returns>
    Public Function GetPrintItemSetting(ByVal userContext As UserContextData, ByVal groupCode As ArrayList) As PrintItemSettingResultData
        Dim dac As New PrintItemSettingDac()
        Dim resultData As New PrintItemSettingResultData
        '全体設定を先にdataに入れておく。全体設定値を設定する際にコピーする先を準備しておかないと、元にするDataSetがないため値をセットできない。
        resultData.PrintItem = New DataSet
        ' Copy is needed because a DataTable that already belongs to another DataSet cannot be
        ' added, and Tables.Add would throw ArgumentException.
        resultData.PrintItem.Tables.Add(dac.GetPrintItemGeneral(userContext).Copy)

        ' The two result tables are defined here so that rows from every group merge into one
        ' table each. Columns not listed here are not carried over from the DAC results.
        resultData.PrintItem.Tables.Add("TreeNodeInfo")
        resultData.PrintItem.Tables("TreeNodeInfo").Columns.Add("ClassName", GetType(String))
        resultData.PrintItem.Tables("TreeNodeInfo").Columns.Add("FormName", GetType(String))
        resultData.PrintItem.Tables.Add("PrintItem")
        resultData.PrintItem.Tables("PrintItem").Columns.Add("ClassName", GetType(String))
        resultData.PrintItem.Tables("PrintItem").Columns.Add("ItemID", GetType(String))
        resultData.PrintItem.Tables("PrintItem").Columns.Add("ItemName", GetType(String))
        resultData.PrintItem.Tables("PrintItem").Columns.Add("TeishutsuPrintUmu", GetType(Boolean))
        resultData.PrintItem.Tables("PrintItem").Columns.Add("HikaePrintUmu", GetType(Boolean))

        'F025[帳票起動時 ユーザー別設定取得（印刷項目設定）]
        Dim userInfoDac As New UserInfoDac
        ' The setting is read once, so every group code in the loop uses the same source tables.
        Dim detailKbn As String = userInfoDac.GetPrintItemSettingKbn(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing)

        'PMで用いる出力区分コードのArrayListを引数に与えるためforで回す
        Dim resultPrintItem As DataSet
        For Each nowGroupCode As String In groupCode

            'F025[帳票起動時 ユーザー別設定取得（印刷項目設定）]
            If detailKbn = "0" Then
                ' GetJigyoNendo is called once per group, and each call builds a new
                ' FwkKomonsakiUtilLogic and reads its data again.
                resultPrintItem = dac.GetPrintItem(userContext, nowGroupCode, GetJigyoNendo(userContext))
            Else
                resultPrintItem = dac.GetPrintItemUser(userContext, nowGroupCode, GetJigyoNendo(userContext))
            End If

            ' Rows are copied field by field because a DataRow cannot be added to a table other
            ' than its own. Nothing is de-duplicated: two groups returning 3 rows each leave 6
            ' rows, in group order.
            For Each resultPrintItemTeeNodeInfoRow As DataRow In resultPrintItem.Tables("TreeNodeInfo").Copy.Rows
                Dim printItemRow As DataRow
                printItemRow = resultData.PrintItem.Tables("TreeNodeInfo").NewRow()
                printItemRow("ClassName") = resultPrintItemTeeNodeInfoRow("ClassName")
                printItemRow("FormName") = resultPrintItemTeeNodeInfoRow("FormName")
                resultData.PrintItem.Tables("TreeNodeInfo").Rows.Add(printItemRow)
            Next

            For Each resultPrintItemRow As DataRow In resultPrintItem.Tables("PrintItem").Copy.Rows
                Dim printItemRow As DataRow = resultData.PrintItem.Tables("PrintItem").NewRow()
                printItemRow("ClassName") = resultPrintItemRow("ClassName")
                printItemRow("ItemID") = resultPrintItemRow("ItemID")
                printItemRow("ItemName") = resultPrintItemRow("ItemName")
                printItemRow("TeishutsuPrintUmu") = resultPrintItemRow("TeishutsuPrintUmu")
                printItemRow("HikaePrintUmu") = resultPrintItemRow("HikaePrintUmu")
                resultData.PrintItem.Tables("PrintItem").Rows.Add(printItemRow)
            Next

        Next

        ' An empty groupCode list still returns the general table plus the two empty tables.
        Return resultData
    End Function

    ''' <summary>
    ''' 帳票出力項目の初期設定を取得
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="reportClassName">帳票クラス名</param>
    ''' <returns>帳票出力項目の初期設定データセット</returns>
    Public Function GetPrintItemDefault(ByVal userContext As UserContextData, ByVal reportClassName As String) As PrintItemSettingResultData
        Dim ___printItemSettingDac As New PrintItemSettingDac
        Dim resultData As New PrintItemSettingResultData
        resultData.PrintItemDefault = New DataSet
        ' Only PrintItemDefault is filled, and PrintItem stays unset on this result.
        resultData.PrintItemDefault.Tables.Add(___printItemSettingDac.GetPrintItemDefault(userContext, reportClassName))

        Return resultData
    End Function

    ''' <summary>
    ''' 帳票出力項目の設定を行う
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="data">PrintItemTableAdpterのデータ</param>
    ''' <returns>True:成功　False:失敗</returns>
    Public Function SetPrintItemSetting(ByVal userContext As UserContextData, ByVal data As DataSet) As Boolean
        Dim ___printItemSettingDac As New PrintItemSettingDac

        ' The general settings are written before the item rows, and the two writes are not
        ' wrapped in a transaction here.
        ___printItemSettingDac.SetPrintItemGeneral(userContext, data.Tables("PrintItemGeneral"))
        'F025[帳票起動時 ユーザー別設定取得（印刷項目設定）]
        Dim uia As New UserInfoDac
        Dim shubetsu As String = uia.GetPrintItemSettingKbn(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing)

        ' This is the same "0"/other rule as GetPrintItemSetting, so data read from one source is
        ' written back to that source.
        If shubetsu = "0" Then
            ___printItemSettingDac.SetPrintItem(userContext, data.Tables("PrintItem"), GetJigyoNendo(userContext))
        Else
            ___printItemSettingDac.SetPrintItemUser(userContext, data.Tables("PrintItem"), GetJigyoNendo(userContext))
        End If

        ' The method reports True whenever both DAC calls return, and failures surface only as
        ' exceptions.
        Return True

    End Function
    ''' <summary>
    ''' 所管先→初期表示事業年度の取得（事業年度区分等）
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <return>整数</return>
    Private Function GetJigyoNendo(ByVal userContext As UserContextData) As Integer

        Dim logic As New FwkKomonsakiUtilLogic
        Dim shoriKbnData As ShoriKbnCollection = logic.ShoriKbnInfo(userContext)
        ' The method returns just the Year of FromJigyoNendo from the entry matching the current
        ' SubSystemID.
        Return shoriKbnData.GetShoriKbnData(userContext.SubSystemID).FromJigyoNendo.Year

    End Function

    ''' <summary>
    ''' 出力初期区分を取得
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    Public Function GetOutputInitSetting(ByVal UserContext As UserContextData) As Integer
        Dim ___printItemSettingDac As New PrintItemSettingDac
        Return (___printItemSettingDac.GetOutputInitSetting(UserContext))
    End Function

    ''' <summary>
    ''' IDを指定してM_FwkPrintItemSettingUserから行を削除する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="deleteUserID">ユーザID</param>
    Public Function DeletePrintItemSettingUser(ByVal UserContext As UserContextData, ByVal deleteUserID As String, Optional ByVal con As System.Data.SqlClient.SqlConnection = Nothing, Optional ByVal trans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Dim ___printItemSettingDac As New PrintItemSettingDac
        ' con and trans are passed on unchanged, and are Nothing when the caller supplies none.
        Return (___printItemSettingDac.DeletePrintItemSettingUser(UserContext, deleteUserID, con, trans))
    End Function

    ''' <summary>
    ''' 引数の変更前ユーザIDに所属するIDを、変更後ユーザIDに変更する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="beforeUserID">変更前ユーザID</param>
    ''' <param name="afterUserID">変更後ユーザID</param>
    ''' <returns>処理件数</returns>
    ''' <history>
    '''  2016/05/26 個人の情報でユーザID/ユーザ名を変更しても、何も表示されない
    ''' </history>
    Public Function UpdatePrintItemSettingUser(ByVal userContext As UserContextData, ByVal beforeUserID As String, ByVal afterUserID As String, Optional ByVal con As System.Data.SqlClient.SqlConnection = Nothing, Optional ByVal trans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Dim dac As New PrintItemSettingDac
        ' The connection and transaction arguments are forwarded as given, and the DAC's count is
        ' returned as the number of rows processed.
        Return (dac.UpdatePrintItemSettingUser(userContext, beforeUserID, afterUserID, con, trans))
    End Function


End Class
