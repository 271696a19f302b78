' Looks up, decodes, matches and logs personal-number records and reports their lock status. It
' also fans out "reset the number link" requests to subsystem assemblies that are loaded by name.
' Single-query helpers each open their own "NMDB" connection and transaction, read through
' MyNumberUtilDac, and close in Finally. Log entries are built as CmmNumberLogInfoInputData items
' (see CreateIkkatsuDeleteLogInfo and InyoZeirishiMyNumber), and LogRegist turns them into rows in
' one "NMLogDB" transaction. ResetMyNumberID groups internal IDs per subsystem and data version,
' then calls ExecSubSystemMethod once per version. ResetMyNumberIDWithRecalc sets the shared
' IsResetMyNumberRecalcFlgCall field around that call so ExecSubSystemMethod picks the *RecalcFlg
' method names instead of *ResetFlg.
Imports Jalnorex.Pap05.Framework.DataAccess
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data.FwkConst
Imports Jalnorex.Pap05.Framework.BusinessLogic.FwkKomonsakiUtilLogic
Imports System.Collections.Generic

''' <summary>
''' マイナンバーユーティリティーロジッククラス
''' </summary>
''' <remarks></remarks>
Public Class FwkMyNumberUtilLogic
    Inherits BusinessLogicBase

#Region " 構造体定義 "

    ''' <summary>顧問先別事業年度ごとの内部ID</summary>
    ''' <remarks></remarks>
    Private Structure ReplaceMyNumberIDStruct
        '** 内部ID
        Public NaibuID As Integer
        '** データバージョン
        Public DataVersion As Integer
    End Structure

#End Region

#Region " メンバー変数 "
    ''' <summary>再計算フラグ呼び出し判別用</summary>
    ''' <remarks>省略すると、標準のMyNumberの引数なし紐付き解除処理呼び出し</remarks>
    Private IsResetMyNumberRecalcFlgCall As Boolean = False
#End Region

#Region " 共有メソッド "

#End Region

#Region "パブリックメソッド"

    ''' <summary>
    ''' マイナンバーが存在するかをチェックする(唯一のマイナンバーか)
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="userContext">情報(事務所ID)格納データクラス</param>
    ''' <param name="komonsakiID">確認対象の顧問先ID</param>
    ''' <param name="numberID">確認対象のNumberID</param>
    ''' <param name="number">確認対象のマイナンバー</param>
    ''' <returns>Boolean</returns>
    ''' <history>
    '''    2015/08/29　新規作成
    ''' </history>
    Public Function IsMyNumberExist(
        ByVal userContext As UserContextData,
        ByVal komonsakiID As String,
        ByVal numberID As Integer,
        ByVal number As String
        ) As Boolean

        'Conを使用せず、自己Con生成
        Dim dac As New MyNumberUtilDac
        ' The New SqlConnection here is replaced by Connection.Create inside the Try, so the
        ' Finally always closes whichever connection was created last.
        Dim con As New SqlConnection
        Dim tran As SqlTransaction = Nothing
        Dim ret As Boolean = False

        Try
            ' Uses its own "NMDB" connection rather than a caller's one, so the existence check
            ' runs in an isolated transaction of its own.
            con = Connection.Create("NMDB")
            con.Open()
            tran = con.BeginTransaction()
            ret = dac.IsMyNumberExist(con, tran, userContext, komonsakiID, numberID, number)
            ' The check is read-only from this method's side; committing only ends the transaction
            ' before the Boolean result is returned.
            tran.Commit()
            Return ret
        Catch ex As Exception
            If tran IsNot Nothing Then
                tran.Rollback()
            End If
            Throw ex
        Finally
            ' Runs on success and on failure, so the connection is closed even when the DAC call
            ' or the commit throws after a rollback.
            If con IsNot Nothing Then
                con.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' マイナンバーが存在するかをチェックする(唯一のマイナンバーか)(通信処理区分付き)
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="userContext">情報(事務所ID)格納データクラス</param>
    ''' <param name="komonsakiID">確認対象の顧問先ID</param>
    ''' <param name="shoriKbn">確認対象の通信処理区分</param>
    ''' <returns>Boolean</returns>
    ''' <history>
    '''    2015/09/07　新規作成
    ''' </history>
    Public Function IsMyNumberExistWithTsushin(ByVal userContext As UserContextData,
                                               ByVal komonsakiID As String,
                                               ByVal shoriKbn As String
        ) As Boolean

        Dim dac As New MyNumberUtilDac
        ' Same connection and transaction pattern as IsMyNumberExist, but the question is narrowed
        ' by the communication processing category (shoriKbn) instead of a NumberID and number.
        Dim con As New SqlConnection
        Dim tran As SqlTransaction = Nothing
        Dim ret As Boolean = False

        Try
            con = Connection.Create("NMDB")
            con.Open()
            tran = con.BeginTransaction()
            ret = dac.IsMyNumberExistWithTsushin(con, tran, userContext, komonsakiID, shoriKbn)
            ' The transaction is rolled back rather than committed after the read, so nothing the
            ' DAC call did under it is kept; only the Boolean result leaves the method.
            tran.Rollback()
            Return ret
        Catch ex As Exception
            If tran IsNot Nothing Then
                tran.Rollback()
            End If
            Throw ex
        Finally
            If con IsNot Nothing Then
                con.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' マイナンバーが存在する場合、取得出来る
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="userContext">情報(事務所ID)格納データクラス</param>
    ''' <param name="komonsakiID">確認対象の顧問先ID</param>
    ''' <returns></returns>
    ''' <history>
    '''     2015/09/15　新規作成
    ''' </history>
    Public Function IsMyNumberRecordExist(
        ByVal userContext As UserContextData,
        ByVal komonsakiID As String
        ) As Boolean

        'Conを使用せず、自己Con生成
        Dim dac As New MyNumberUtilDac
        ' Opens a private "NMDB" connection and transaction just to ask whether any number record
        ' exists for the given komonsakiID in the user's office.
        Dim con As New SqlConnection
        Dim tran As SqlTransaction = Nothing
        Dim ret As Boolean = False

        Try
            con = Connection.Create("NMDB")
            con.Open()
            tran = con.BeginTransaction()
            ' The DAC receives the open connection and transaction explicitly; the result is
            ' captured before the commit so it can be returned from inside the Try.
            ret = dac.IsMyNumberRecordExist(con, tran, userContext, komonsakiID)
            tran.Commit()
            Return ret
        Catch ex As Exception
            If tran IsNot Nothing Then
                tran.Rollback()
            End If
            Throw ex
        Finally
            If con IsNot Nothing Then
                con.Close()
            End If
        End Try

    End Function

    ''' <summary> 
    ''' マイナンバーのログを登録する
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキスト</param>
    ''' <param name="numberLogInfoCollection">マイナンバーログ情報コレクション</param>
    ''' <history> 
    ''' 　 2015/09/15　新規作成
    ''' </history>
    Public Sub LogRegist(ByVal userContext As Jalnorex.Pap05.Framework.Data.UserContextData,
                         ByVal numberLogInfoCollection As Jalnorex.Pap05.Framework.Data.CmmNumberLogInfoCollection)

        ' An empty collection returns before any user lookup or connection is made, so no log
        ' number is requested and nothing is written.
        If (numberLogInfoCollection.Count = 0) Then
            Return
        Else
            '処理なし
        End If

        Dim con As SqlConnection = Nothing
        Dim dac As MyNumberUtilDac = New MyNumberUtilDac
        '2016年1月追加
        Dim dacMyNumberSaiban As MyNumberSaibanDac = New MyNumberSaibanDac
        Dim logData As CmmNumberLogInfoData = New CmmNumberLogInfoData
        Dim dr As DataRow = Nothing
        Dim user As String = ""
        Dim dUtil As New Jalnorex.Pap05.Framework.Library.DateUtil
        Dim jpE As JapaneseEra
        Dim jpElast As JapaneseEra

        Dim tran As SqlTransaction = Nothing
        ' The user-name lookup uses its own DAC call before the log connection is opened, so it is
        ' not part of the log transaction.
        Dim dacUserInfo As New Jalnorex.Pap05.Framework.DataAccess.UserInfoDac
        'ここで取得
        Try
            Dim userinfoResult As Jalnorex.Pap05.Framework.Data.UserInfoResultData
            ' The display name of the acting user is resolved once and copied into every row; if
            ' the lookup returns Nothing, user stays "" and SearchUserName becomes DBNull below.
            userinfoResult = dacUserInfo.GetUserInfo(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing, 0)
            If userinfoResult IsNot Nothing Then
                user = Jalnorex.Pap05.Framework.Library.NullReplace.NStr(userinfoResult.UserName)
            End If

            ' Log rows go to the "NMLogDB" database, not the "NMDB" database used by the lookup
            ' methods.
            con = Connection.Create("NMLogDB")
            'Connection を開く
            con.Open()

            'トランザクション開始
            tran = con.BeginTransaction()
            Dim logList As Integer

            ' The database server's date is read once and stamped on every row as LastUpdateTime
            ' and used for the log-number year, so all rows in one batch share the same timestamp.
            Dim serverDate As Date = dac.GetServerDate(con, tran)

            ' The returned value is the first RirekiID for this batch; rows take consecutive
            ' values from it, e.g. a start of 100 with 3 entries gives 100, 101, 102. The count
            ' argument is the collection size minus one (2 for 3 entries).
            logList = dacMyNumberSaiban.GetBatchLogNumber(userContext, serverDate.Year, numberLogInfoCollection.Count() - 1, con, tran)

            ' Each input entry becomes exactly one DataRow in logData, in collection order, so
            ' RirekiID order matches input order.
            For i As Integer = 0 To (numberLogInfoCollection.Count() - 1)
                Dim param As CmmNumberLogInfoInputData = numberLogInfoCollection.GetKomonsakiGroupListData(i)

                dr = logData.M_CmmNumberLogInfo.NewRow()
                dr("JimushoID") = userContext.JimushoID
                ' DateTime.MinValue is treated as "no processing date": Nendo becomes 0 and
                ' Shoribi becomes DBNull, otherwise Nendo is the date's year.
                If param.Shoribi = DateTime.MinValue Then
                    dr("Nendo") = 0
                Else
                    dr("Nendo") = param.Shoribi.Year
                End If
                ' Assign then increment, so the first row gets the value returned by
                ' GetBatchLogNumber itself.
                dr("RirekiID") = logList
                logList += 1
                dr("KakuninFlg") = False
                If param.Shoribi = DateTime.MinValue Then
                    dr("Shoribi") = DBNull.Value
                Else
                    dr("Shoribi") = param.Shoribi
                End If
                dr("UserName") = user
                If user <> "" Then
                    dr("SearchUserName") = Replace(user, "　", "").Replace(" ", "")
                Else
                    dr("SearchUserName") = DBNull.Value
                End If
                ' KomonsakiName is stored as "ID：Name" with a full-width colon when both parts
                ' exist, as the name alone when the ID is empty, and as DBNull when the name is
                ' empty even if an ID is present.
                If param.KomonsakiName <> "" Then
                    If param.KomonsakiID <> "" Then
                        dr("KomonsakiName") = param.KomonsakiID & "：" & param.KomonsakiName
                    Else
                        dr("KomonsakiName") = param.KomonsakiName
                    End If
                Else
                    dr("KomonsakiName") = DBNull.Value
                End If
                ' Fiscal-year text depends on which dates are MinValue: neither date gives DBNull;
                ' only From gives era symbol plus year; both give full era dates joined by "～". If
                ' only To is set, no branch matches and JigyoNendo is left unassigned.
                If param.FromJigyoNendo = DateTime.MinValue AndAlso param.ToJigyoNendo = DateTime.MinValue Then
                    dr("JigyoNendo") = DBNull.Value
                ElseIf param.ToJigyoNendo = DateTime.MinValue Then
                    ' Only the era symbol and era year of FromJigyoNendo are used here; month and
                    ' day are dropped.
                    jpE = dUtil.ToJapaneseEra(param.FromJigyoNendo)
                    dr("JigyoNendo") = jpE.Symbol & jpE.Year.ToString
                ElseIf param.FromJigyoNendo <> DateTime.MinValue AndAlso param.ToJigyoNendo <> DateTime.MinValue Then
                    jpE = dUtil.ToJapaneseEra(param.FromJigyoNendo)
                    jpElast = dUtil.ToJapaneseEra(param.ToJigyoNendo)
                    ' The range is written as symbol+year/month/day for each end, e.g. From and To
                    ' in the same era year give two such dates separated by "～".
                    dr("JigyoNendo") = jpE.Symbol & jpE.Year.ToString & "/" & jpE.Month.ToString & "/" & jpE.Day.ToString & "～" & jpElast.Symbol & jpElast.Year.ToString & "/" & jpElast.Month.ToString & "/" & jpElast.Day.ToString
                End If
                dr("Shori") = param.Shori
                dr("Naiyo") = param.Naiyo
                ' Biko codes are turned into readable text by cnvBiko; an empty or missing code
                ' array is stored as DBNull.
                dr("Biko") = cnvBiko(param.Biko)
                dr("UserID") = userContext.User.UserID
                dr("AccountName") = param.AccountName
                dr("LastUpdateUserID") = userContext.User.UserID
                ' Uses the server date read above, not the client's clock, so every row of one
                ' call carries the same LastUpdateTime.
                dr("LastUpdateTime") = serverDate


                param = Nothing

                logData.M_CmmNumberLogInfo.Rows.Add(dr)
            Next

            ' All rows are handed to the DAC in one call under the same transaction, so the batch
            ' is committed or rolled back as a whole.
            dac.LogRegist(userContext, logData, con, tran)

            tran.Commit()
            'Connection を閉じる
            con.Close()

        Catch ex As Exception
            If tran IsNot Nothing Then
                tran.Rollback()
            End If
            Throw ex
        Finally
            dacUserInfo = Nothing
            If con IsNot Nothing Then
                con.Close()
                con.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Turns an array of remark codes into one "/"-joined display string in which known two-digit
    ''' codes are replaced by Japanese labels. Other entries, such as the permission notes
    ''' InyoZeirishiMyNumber adds, pass through as text.
    ''' </summary>
    Private Function cnvBiko(ByVal bikoCodeValue As String()) As Object
        Dim bikoString As String = ""
        Dim codeList As List(Of String)
        '処理なし
        If bikoCodeValue Is Nothing OrElse bikoCodeValue.Length = 0 Then
            ' Nothing or an empty array yields DBNull so the Biko column is stored as NULL rather
            ' than "".
            Return DBNull.Value
        End If

        ' IndexOf > 0 means "31" is present but not first; the array is rebuilt with one "31" at
        ' the front followed by every other entry in original order. A "31" already at index 0
        ' leaves the array untouched.
        If Array.IndexOf(bikoCodeValue, "31") > 0 Then
            If bikoCodeValue.Length > 1 Then
                codeList = New List(Of String)
                codeList.Add("31")
                For i As Integer = 0 To bikoCodeValue.Length - 1
                    If bikoCodeValue(i).Equals("31") = False Then
                        codeList.Add(bikoCodeValue(i))
                    End If
                Next i
                bikoCodeValue = codeList.ToArray()
            End If
        End If

        ' Joins with "/" between entries, e.g. {"31","21"} becomes "31/21" before the label
        ' replacement below.
        For i As Integer = 0 To bikoCodeValue.Length - 1
            If i > 0 Then
                bikoString += "/"
            End If
            bikoString += bikoCodeValue(i)
        Next i

        ' Replacement works on the joined string, so each code is replaced wherever it occurs as a
        ' substring. "31/21" becomes "処理環境：モバイル/マイナンバーマスクなし", while an unknown code such as "99"
        ' stays as is.
        bikoString = bikoString.Replace("11", "本人確認方法未指定あり")
        bikoString = bikoString.Replace("21", "マイナンバーマスクなし")
        bikoString = bikoString.Replace("22", "出力先：顧問先BOX")
        bikoString = bikoString.Replace("23", "出力先：ハードディスク")
        bikoString = bikoString.Replace("24", "マイナンバー出力なし")
        bikoString = bikoString.Replace("25", "マイナンバーマスクあり")
        bikoString = bikoString.Replace("31", "処理環境：モバイル")
        bikoString = bikoString.Replace("41", "事務所情報引用を実施")

        ' The result is returned as Object so the caller can store either this string or DBNull in
        ' the DataRow.
        Return bikoString
    End Function

    ''' <summary>
    ''' マイナンバー登録状態を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="settingInfoDs">マイナンバー設定状態データセット(入力)</param>
    ''' <returns>マイナンバー設定状態データセット</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''    2015/08/25　新規作成
    ''' </history>
    Public Function GetMyNumberExistByName(
                    ByVal userContext As UserContextData,
                    ByVal settingInfoDs As CFwkMyNumberSettingInfoData
        ) As CFwkMyNumberSettingInfoData

        Dim numberInfoDs As DataSet
        Dim numberBasicInfoDs As DataSet

        ' Loads both tables for the whole office in one pass each, then does all matching in
        ' memory through GetMyNumberExistByNameDBLess.
        Dim dac As New MyNumberUtilDac
        Try
            '一括取得
            numberBasicInfoDs = dac.GetCmmNumberInfo(userContext, Nothing, Nothing)
            ' The local variable names are crossed relative to the DAC calls, but the argument
            ' order below crosses them back: the DBLess numberInfoDs parameter receives the
            ' GetCmmNumberInfo result, and numberBasicInfoDs receives GetCmmNumberBasicInfo.
            numberInfoDs = dac.GetCmmNumberBasicInfo(userContext, Nothing, Nothing)

            'マイナンバー設定状態を取得する(DBなし)
            settingInfoDs = GetMyNumberExistByNameDBLess(userContext, settingInfoDs, numberBasicInfoDs, numberInfoDs)

            Return settingInfoDs

        Catch ex As Exception
            ' Any failure, including one inside the DBLess matching, is wrapped once in a
            ' Pap05Exception carrying the same message.
            Throw New Pap05Exception("マイナンバー設定状態チェック時にエラーが発生しました。", ex)
        Finally
            ' Both data sets are disposed even on failure; each is checked for Nothing because
            ' either DAC call may have thrown before assignment.
            If Not numberBasicInfoDs Is Nothing Then
                numberBasicInfoDs.Dispose()
            End If
            If Not numberInfoDs Is Nothing Then
                numberInfoDs.Dispose()
            End If
            dac = Nothing
        End Try

    End Function

    ''' <summary>
    ''' マイナンバー登録状態を取得する(DBなし)
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="settingInfoDs">マイナンバー設定状態データセット(入力)</param>
    ''' <param name="numberInfoDs">マイナンバー管理票テーブルデータセット</param>
    ''' <param name="numberBasicInfoDs">マイナンバー基本情報テーブルデータセット</param>
    ''' <returns>マイナンバー設定状態データセット</returns>
    ''' <remarks></remarks>
    Public Function GetMyNumberExistByNameDBLess(
                    ByVal userContext As UserContextData,
                    ByVal settingInfoDs As CFwkMyNumberSettingInfoData,
                    ByVal numberInfoDs As DataSet,
                    ByVal numberBasicInfoDs As DataSet
        ) As CFwkMyNumberSettingInfoData

        ' Matches each requested person in settingInfoDs against the number-info rows and writes
        ' the outcome back into that same row. SettingStatus is 0 for none or no stored number, 1
        ' for exactly one match with a number, and 2 for more than one match.
        Try
            Dim basicInfoRows As DataRow()
            Dim sSelect As String
            Dim matchNumberInfoRows As List(Of DataRow) = New List(Of DataRow)

            'マイナンバー設定状態を取得する
            For Each mnushiKbnRow As CFwkMyNumberSettingInfoData.C_FwkMyNumberSettingInfoRow In settingInfoDs.C_FwkMyNumberSettingInfo.Rows

                ' The match list is shared across input rows, so it must be emptied before each
                ' new row or earlier matches would be counted again.
                matchNumberInfoRows.Clear()

                'パラメータ抽出
                For Each numberInfoRow As DataRow In numberInfoDs.Tables("M_CmmNumberInfo").Select(
                           String.Format("NumberShoriID='{0}' AND DataKubun={1}",
                                         NullReplace.NStr(mnushiKbnRow.Item("NumberShoriID")),
                                         NullReplace.NInt(mnushiKbnRow.Item("DataKubun"))
                                         )
                                        )
                    '名前の検証
                    If (StrConv(Strings.RemoveSpace(NullReplace.NStr(numberInfoRow.Item("Name"))).ToUpper(), VbStrConv.Wide) = StrConv(Strings.RemoveSpace(mnushiKbnRow.Name).ToUpper(), VbStrConv.Wide)) Then

                        'データ区分が給与支払事務所等(0,9)の場合と、被扶養者(個人)(1,10)の場合で確認項目が異なる
                        If (mnushiKbnRow.DataKubun = 0 OrElse mnushiKbnRow.DataKubun = 9) Then

                            '住所の検証
                            If (StrConv(Strings.RemoveSpace(NullReplace.NStr(numberInfoRow.Item("Address"))).ToUpper(), VbStrConv.Wide) <> StrConv(Strings.RemoveSpace(mnushiKbnRow.Address).ToUpper(), VbStrConv.Wide)) Then
                                ' For DataKubun 0 or 9 the normalized address must also match; any
                                ' other DataKubun is decided by name and, when given,
                                ' JugyoinNumberID only.
                                Continue For
                            End If

                        End If

                        '被扶養者(個人)(1,10)の場合は、個人番号関連付けキーをみること
                        If mnushiKbnRow.JugyoinNumberID <> 0 Then
                            ' A non-zero JugyoinNumberID on the input row narrows matches to rows
                            ' with the same key; 0 means the key is not checked.
                            If NullReplace.NInt(numberInfoRow.Item("JugyoinNumberID")) <> mnushiKbnRow.JugyoinNumberID Then
                                Continue For
                            End If
                        End If

                        ' Only rows that passed the name check and every applicable extra check
                        ' count toward the match total that decides the status below.
                        matchNumberInfoRows.Add(numberInfoRow)

                    End If

                Next

                ' Names are compared after removing spaces, upper-casing and widening to
                ' full-width, so "Yamada Taro" and "ＹＡＭＡＤＡＴＡＲＯ" count as the same name.
                Select Case matchNumberInfoRows.Count
                    Case 0
                        '対象者無し
                        mnushiKbnRow.SettingStatus = 0
                        mnushiKbnRow.NumberID = 0
                        mnushiKbnRow.Biko = ""
                    Case 1
                        '対象者１名
                        sSelect = String.Format("NumberID={0} ", matchNumberInfoRows(0).Item("NumberID"))
                        ' Looks up the basic-info row by the single match's NumberID; the stored
                        ' Number is encoded and must be decoded before testing it.
                        basicInfoRows = numberBasicInfoDs.Tables("M_CmmNumberBasicInfo").Select(sSelect)

                        ' A matched person whose decoded number is empty still gets SettingStatus
                        ' 0, but unlike the no-match case NumberID and Biko are filled from the
                        ' match.
                        If (MyNumber.NumberDecoder(basicInfoRows(0).Item("Number")) = "") Then
                            mnushiKbnRow.SettingStatus = 0
                        Else

                            mnushiKbnRow.SettingStatus = 1
                        End If
                        mnushiKbnRow.NumberID = NullReplace.NInt(matchNumberInfoRows(0).Item("NumberID"))
                        mnushiKbnRow.Biko = NullReplace.NStr(matchNumberInfoRows(0).Item("Biko"))
                    Case Else
                        '対象者複数
                        mnushiKbnRow.SettingStatus = 2
                        mnushiKbnRow.NumberID = 0
                        mnushiKbnRow.Biko = ""

                End Select

            Next

            Return settingInfoDs

        Catch ex As Exception
            Throw New Pap05Exception("マイナンバー設定状態チェック時にエラーが発生しました。", ex)
        End Try

    End Function

    ''' <summary>
    ''' マイナンバーデータ取得
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="komonsakiID">顧問先ID</param>
    ''' <param name="numberID">管理票ID</param>
    ''' <returns>マイナンバー(デコード済)</returns>
    ''' <remarks></remarks>
    Public Function GetMyNumber(
                     ByVal userContext As UserContextData,
                     ByVal komonsakiID As String,
                     ByVal numberID As Integer
                     ) As String
        '情報(事務所ID)格納データクラス

        Dim dac As New MyNumberUtilDac
        ' Delegates to the DAC with the office ID and no connection or transaction; the returned
        ' string is the decoded number.
        GetMyNumber = dac.GetMyNumber(userContext.JimushoID, komonsakiID, numberID, Nothing, Nothing)
        dac = Nothing

    End Function

    ''' <summary>
    ''' マイナンバーデータ取得
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="komonsakiID">顧問先ID</param>
    ''' <param name="numberIDList">管理票ID</param>
    ''' <returns>マイナンバー(デコード済)</returns>
    ''' <remarks></remarks>
    Public Function GetMyNumberList(ByVal userContext As UserContextData,
                                    ByVal komonsakiID As String,
                                    ByVal numberIDList As List(Of Integer)) As Dictionary(Of Integer, String)
        'マイナンバーデータセット取得
        Dim ds As DataSet = (New MyNumberUtilDac()).GetMyNumberList(userContext.JimushoID, komonsakiID, Nothing, Nothing)
        ' Reads every number row for the komonsaki once and then looks up each requested NumberID
        ' in memory.
        Dim userDictionary As New Dictionary(Of Integer, String)

        '管理票IDに一致するレコード抽出
        Dim retRows As DataRow()
        ' Each requested ID gets exactly one dictionary entry; a duplicate ID in numberIDList
        ' makes Dictionary.Add throw ArgumentException.
        For Each numberID As Integer In numberIDList
            ' Only the first matching row is used if several rows share a NumberID.
            retRows = ds.Tables(0).Select(String.Format("NumberID = {0}", numberID))

            '該当データが存在しない場合空白を設定
            If retRows.Length = 0 Then
                ' An ID with no row maps to String.Empty, the same value as an ID whose row has an
                ' empty number, so callers cannot tell the two apart.
                userDictionary.Add(numberID, String.Empty)
            Else
                ' Decoding is skipped when the stored value is empty or DBNull, which both become
                ' "" through NStr.
                userDictionary.Add(numberID, If(NullReplace.NStr(retRows(0)("Number")).Equals(String.Empty) = True, String.Empty, MyNumber.NumberDecoder(retRows(0)("Number"))))
            End If
        Next

        Return userDictionary
    End Function

    ''' <summary>
    ''' マイナンバーデータ取得
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="komonsakiID">顧問先ID</param>
    ''' <returns>マイナンバー(デコード済)</returns>
    ''' <remarks></remarks>
    Public Function GetMyNumberAllList(ByVal userContext As UserContextData,
                                    ByVal komonsakiID As String) As Dictionary(Of Integer, String)
        'マイナンバーデータセット取得
        Dim ds As DataSet = (New MyNumberUtilDac()).GetMyNumberList(userContext.JimushoID, komonsakiID, Nothing, Nothing)
        ' Returns every row of the komonsaki's number data keyed by NumberID; no filtering by ID
        ' is done.
        Dim userDictionary As New Dictionary(Of Integer, String)

        '取得したマイナンバーデータセットの分処理を行う
        For Each dr As DataRow In ds.Tables(0).Rows
            ' A repeated NumberID among the rows would make Add throw; empty or DBNull numbers map
            ' to String.Empty without decoding.
            userDictionary.Add(NullReplace.NInt(dr("NumberID")), If(NullReplace.NStr(dr("Number")).Equals(String.Empty) = True, String.Empty, MyNumber.NumberDecoder(dr("Number"))))
        Next

        Return userDictionary
    End Function

    ''' <summary>
    ''' マイナンバー使用モジュールのマイナンバーID置換
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="subsystemID">サブシステムID</param>
    ''' <param name="targetKomonsakiID">置換対象顧問先ID</param>
    ''' <param name="targetNaibuID">置換対象サブシステム内部ID</param>
    ''' <remarks>サブシステムID,一括再計算モードの場合SubSystemVersionは不要</remarks>
    ''' <history>
    '''    2015/11/29　処理詳細整理
    '''    2016/1/29　一括再計算用実行対象サブシステムを切り分け(期首のみ設定)
    ''' </history>
    Public Sub ResetMyNumberID(
                    ByVal userContext As UserContextData,
                    ByVal subsystemID As ArrayList,
                    ByVal targetKomonsakiID As ArrayList,
                    ByVal targetNaibuID As ArrayList
                    )
        '顧問先ユーティリティ
        Dim dacKomonsakiUtil As New FwkKomonsakiUtilLogic()
        '権限コントローラ
        Dim dacAccessController As New FwkAccessControllerLogic()
        'データを処理実行する際に必要となるユーザーコンテキスト
        Dim newUserContext As UserContextData
        Dim dsUpdateKomonsakiSs As DataSet '顧問先・サブシステム更新情報データセット
        Dim agrKomonsakiID As ArrayList 'グルーピングされた顧問先ID

        '更新対象(処理中)顧問先・事業年度内インデックス
        Dim keyCount As Integer
        Dim sContainerIdx As Integer
        '顧問先別事業年度ごとの内部ID設定データ(Rsv)
        Dim replaceData()() As ReplaceMyNumberIDStruct
        Dim dr() As DataRow
        Dim rowIdx As Integer
        Dim naibuID As Object
        Dim maxDataVer As Integer
        Dim minDataVer As Integer
        Dim iDataVer As Integer
        Dim iCntComKmsk As Integer
        Dim iCntDtVer As Integer
        Dim exeNaibuID() As Integer
        Dim iCntExeNaibuId As Integer
        Dim dsUpdateKomonsakiSsGrp As DataSet
        Dim agrNaibuID As ArrayList
        Dim iCitCnt As Integer
        Dim iGrpCnt As Integer
        '一括計算用処理対象内部ID
        Dim ikkatsuNaibuId() As ReplaceMyNumberIDStruct
        Dim iDvcCnt As Integer
        Dim iDvcMaxCnt As Integer
        Dim iDvcMinCnt As Integer
        Dim iDvcSelectCnt As Integer
        Dim iExeCnt As Integer
        Dim iExeId As Integer

        ' With subsystemID Nothing the method does nothing at all. Otherwise exactly one of three
        ' modes runs: by komonsaki IDs, by internal IDs, or for all komonsaki when both lists are
        ' Nothing.
        If (Not (subsystemID Is Nothing)) Then

            ' An empty subsystem list, or an empty non-Nothing target list below, returns without
            ' any work; only Nothing target lists fall through to the next mode.
            If subsystemID.Count = 0 Then
                Return
            End If

            '-処理:顧問先IDが指定されている顧問先・サブシステムに値を反映-----
            If (Not (targetKomonsakiID Is Nothing)) Then

                If targetKomonsakiID.Count = 0 Then
                    Return
                End If

                '顧問先IDが重複している場合そのまま処理を続けると無駄な重複処理が行われるため、重複を排除する
                If targetKomonsakiID.Count > 1 Then
                    ' Duplicates are removed with ArrayList.Contains, keeping the first occurrence
                    ' order, e.g. {A,B,A} becomes {A,B}.
                    agrKomonsakiID = New ArrayList
                    For agrKmsk As Integer = 0 To targetKomonsakiID.Count - 1
                        If agrKomonsakiID.Contains(targetKomonsakiID(agrKmsk)) = False Then
                            agrKomonsakiID.Add(targetKomonsakiID(agrKmsk))
                        End If
                    Next agrKmsk

                    targetKomonsakiID = agrKomonsakiID
                End If

                ' One query fetches rows for all target komonsaki and subsystems; each combination
                ' is filtered out of this set below.
                dsUpdateKomonsakiSs = dacKomonsakiUtil.GetKomonsakiSubSystemInfo(userContext, targetKomonsakiID, subsystemID, Nothing, Nothing)

                If dsUpdateKomonsakiSs Is Nothing Then
                    Return
                End If

                ' Work is done per subsystem; replaceData is re-created for each one, so its
                ' entries stay Nothing for komonsaki without rows in that subsystem.
                For keyCount = 0 To subsystemID.Count - 1

                    'サブシステム単位に処理を行う
                    ReDim replaceData(targetKomonsakiID.Count - 1)

                    For sContainerIdx = 0 To targetKomonsakiID.Count - 1

                        '顧問先・サブシステムから、顧問先内部ID一覧を取得する
                        dr = dsUpdateKomonsakiSs.Tables(0).Select("KomonsakiID = '" & NullReplace.NStr(targetKomonsakiID(sContainerIdx)) & "' and SubSystemID = '" & NullReplace.NStr(subsystemID(keyCount)) & "'", "FromJigyoNendo DESC")

                        ' Rows are sorted by FromJigyoNendo DESC, so dr(0) is the latest fiscal
                        ' year and becomes the start of the chain.
                        If dr.Length > 0 Then

                            '最初の内部IDを取得する
                            ReDim Preserve replaceData(sContainerIdx)(0)
                            ' replaceData(k) holds the chain of internal IDs for komonsaki k,
                            ' newest first, each with its DataVersion.
                            replaceData(sContainerIdx)(0).NaibuID = NullReplace.NInt(dr(0).Item("NaibuID"))
                            replaceData(sContainerIdx)(0).DataVersion = NullReplace.NInt(dr(0).Item("DataVersion"))
                            '前年の内部IDがNULLになるまで回す
                            naibuID = dr(0).Item("ZennenNaibuID")
                            ' rowIdx is the next free slot in this komonsaki's chain; slot 0
                            ' already holds the newest year.
                            rowIdx = 1

                            ' Walks backward through previous-year links until a row's
                            ' ZennenNaibuID is DBNull, e.g. 30 → 20 → 10 gives three entries.
                            Do Until naibuID Is DBNull.Value

                                ' The lookup expects the linked NaibuID to exist for the same
                                ' komonsaki and subsystem, since dr(0) is read without checking
                                ' the result length.
                                dr = dsUpdateKomonsakiSs.Tables(0).Select("KomonsakiID = '" & NullReplace.NStr(targetKomonsakiID(sContainerIdx)) & "' and SubSystemID = '" & NullReplace.NStr(subsystemID(keyCount)) & "'" & "and NaibuID = " & NullReplace.NInt(naibuID).ToString())
                                'データバージョン違いの内部IDを格納する
                                ReDim Preserve replaceData(sContainerIdx)(rowIdx)
                                replaceData(sContainerIdx)(rowIdx).NaibuID = NullReplace.NInt(dr(0).Item("NaibuID"))
                                replaceData(sContainerIdx)(rowIdx).DataVersion = NullReplace.NInt(dr(0).Item("DataVersion"))

                                naibuID = dr(0).Item("ZennenNaibuID")
                                rowIdx += 1

                            Loop
                        Else
                            '顧問先・サブシステム情報が取得できない場合ログを出力して処理を続行する
                            Logger.Instance.WriteLine(LogLevel.ERROR, "指定顧問先、サブシステム情報が取得できませんでした。SubSystemID={0}, KomonsakiID={1}", NullReplace.NStr(subsystemID(keyCount)), targetKomonsakiID(sContainerIdx))

                        End If
                    Next sContainerIdx

                    'データバージョンが設定されていない場合もあるため、顧問先ごとにループ処理を行う
                    If Array.Exists(replaceData, Function(x) x IsNot Nothing) Then
                        ' Starting at the extreme values lets the first DataVersion seen set both
                        ' bounds.
                        maxDataVer = Integer.MinValue
                        minDataVer = Integer.MaxValue
                        '最大データバージョン、最小データバージョンの取得
                        For iCntComKmsk = 0 To targetKomonsakiID.Count - 1
                            If replaceData(iCntComKmsk) Is Nothing Then Continue For
                            For iCntDtVer = 0 To replaceData(iCntComKmsk).Length - 1
                                If maxDataVer < replaceData(iCntComKmsk)(iCntDtVer).DataVersion Then
                                    maxDataVer = replaceData(iCntComKmsk)(iCntDtVer).DataVersion
                                End If
                                If minDataVer > replaceData(iCntComKmsk)(iCntDtVer).DataVersion Then
                                    minDataVer = replaceData(iCntComKmsk)(iCntDtVer).DataVersion
                                End If
                            Next iCntDtVer
                        Next iCntComKmsk

                        ' Non-zero versions below 2015 are raised to 2015, so the loop below
                        ' starts no lower than 2015. An entry whose own DataVersion is, say, 2014
                        ' therefore never matches and is not processed, while version 0 is kept as
                        ' is.
                        If maxDataVer <> 0 AndAlso maxDataVer < 2015 Then
                            maxDataVer = 2015
                        End If

                        If minDataVer <> 0 AndAlso minDataVer < 2015 Then
                            minDataVer = 2015
                        End If
                        '一葉追加時の動的呼び出し対応のため、インスタンス生成し、呼び出し先で後処理を発動する
                        For iDataVer = minDataVer To maxDataVer
                            ' For each version in the range, every chain entry with exactly that
                            ' version is collected into one array, so one subsystem call handles
                            ' all komonsaki at that version. Versions with no entries produce no
                            ' call.
                            exeNaibuID = Nothing
                            iCntExeNaibuId = 0
                            For iCntComKmsk = 0 To targetKomonsakiID.Count - 1
                                If replaceData(iCntComKmsk) Is Nothing Then Continue For
                                For iCntDtVer = 0 To replaceData(iCntComKmsk).Length - 1
                                    If iDataVer = replaceData(iCntComKmsk)(iCntDtVer).DataVersion Then
                                        ReDim Preserve exeNaibuID(iCntExeNaibuId)
                                        exeNaibuID(iCntExeNaibuId) = replaceData(iCntComKmsk)(iCntDtVer).NaibuID
                                        iCntExeNaibuId += 1
                                    End If
                                Next iCntDtVer
                            Next iCntComKmsk
                            ' exeNaibuID stays Nothing when no entry had this version, which skips
                            ' the version entirely.
                            If Not exeNaibuID Is Nothing Then
                                'サブシステムごとの処理を行う
                                If NullReplace.NStr(subsystemID(keyCount)).ToUpper() <> "CMM" AndAlso Not dacAccessController.IsSubSystemInstall(userContext, NullReplace.NStr(subsystemID(keyCount))) Then
                                    Logger.Instance.WriteLine(LogLevel.ERROR, "サブシステムが未インストールです。SubSystemID={0}", NullReplace.NStr(subsystemID(keyCount)))
                                Else
                                    ' A copy of the user context is used so setting SubSystemID
                                    ' and SubSystemVersion does not change the caller's context.
                                    newUserContext = dacKomonsakiUtil.Copy2NewUserContext(userContext)
                                    With newUserContext
                                        .SubSystemID = NullReplace.NStr(subsystemID(keyCount))
                                        .SubSystemVersion = iDataVer
                                    End With
                                    ' isAllKomonsakiKbn is False here because the call is limited
                                    ' to the collected internal IDs.
                                    ExecSubSystemMethod(NullReplace.NStr(subsystemID(keyCount)), iDataVer, newUserContext, False, exeNaibuID)
                                End If
                            End If
                        Next iDataVer
                    End If
                Next keyCount

                '-処理:サブシステム内部IDが指定されている顧問先・サブシステムに値を反映-----
            ElseIf (Not (targetNaibuID Is Nothing)) Then

                If targetNaibuID.Count = 0 Then
                    Return
                End If

                '内部IDの数と重複件数を確認し、重複している場合そのまま処理を続けると無駄な重複処理が行われるため、重複を排除する
                If targetNaibuID.Count > 1 Then
                    ' Duplicate internal IDs are removed in first-seen order so each one is sent
                    ' once per version.
                    agrNaibuID = New ArrayList
                    For agrCnt As Integer = 0 To targetNaibuID.Count - 1
                        If agrNaibuID.Contains(targetNaibuID(agrCnt)) = False Then
                            agrNaibuID.Add(targetNaibuID(agrCnt))
                        End If
                    Next agrCnt

                    targetNaibuID = agrNaibuID
                End If

                ' Unlike the komonsaki mode, this result is not checked for Nothing; only an empty
                ' first table stops the method.
                dsUpdateKomonsakiSsGrp = dacKomonsakiUtil.GetKomonsakiSubSystemInfoByNaibuID2(userContext, targetNaibuID, subsystemID, Nothing, Nothing)

                ' If no row matches any requested internal ID, no subsystem is called.
                If dsUpdateKomonsakiSsGrp.Tables(0).Rows.Count = 0 Then
                    Return

                End If

                ' Each subsystem is handled on its own: its rows are copied into ikkatsuNaibuId
                ' and grouped by DataVersion.
                For iGrpCnt = 0 To subsystemID.Count - 1
                    'サブシステム単位に処理を行う
                    dr = dsUpdateKomonsakiSsGrp.Tables(0).Select("SubSystemID = '" & NullReplace.NStr(subsystemID(iGrpCnt)) & "'")
                    ' Rows for this subsystem are copied into ikkatsuNaibuId. The version scan
                    ' below indexes it by position up to the number of rows for this
                    ' subsystem.
                    For iCitCnt = 0 To dr.Length - 1
                        ReDim Preserve ikkatsuNaibuId(iCitCnt)
                        ikkatsuNaibuId(iCitCnt).NaibuID = NullReplace.NInt(dr(iCitCnt).Item("NaibuID"))
                        ikkatsuNaibuId(iCitCnt).DataVersion = NullReplace.NInt(dr(iCitCnt).Item("DataVersion"))
                    Next iCitCnt
                    '最大データバージョン、最小データバージョンの取得
                    iDvcMaxCnt = Integer.MinValue
                    ' With no rows for a subsystem, the minimum stays Integer.MaxValue while the
                    ' maximum becomes 2015 through the clamp below, so the version loop runs zero
                    ' times.
                    iDvcMinCnt = Integer.MaxValue
                    For iDvcCnt = 0 To dr.Length - 1
                        If iDvcMaxCnt < ikkatsuNaibuId(iDvcCnt).DataVersion Then
                            iDvcMaxCnt = ikkatsuNaibuId(iDvcCnt).DataVersion
                        End If
                        If iDvcMinCnt > ikkatsuNaibuId(iDvcCnt).DataVersion Then
                            iDvcMinCnt = ikkatsuNaibuId(iDvcCnt).DataVersion
                        End If
                    Next iDvcCnt

                    ' Same 2015 floor as the komonsaki mode, so non-zero versions below 2015 are
                    ' never matched in the loop that follows.
                    If iDvcMaxCnt <> 0 AndAlso iDvcMaxCnt < 2015 Then
                        iDvcMaxCnt = 2015
                    End If

                    If iDvcMinCnt <> 0 AndAlso iDvcMinCnt < 2015 Then
                        iDvcMinCnt = 2015
                    End If

                    ' For each version in range, all internal IDs of that version go to the
                    ' subsystem in one call; e.g. rows at 2016, 2016 and 2017 give one call with
                    ' two IDs and one with one.
                    For iDvcSelectCnt = iDvcMinCnt To iDvcMaxCnt
                        '一括計算呼出し用処理対象内部ID取得
                        exeNaibuID = Nothing
                        iExeCnt = 0
                        For iExeId = 0 To dr.Length - 1
                            If iDvcSelectCnt = ikkatsuNaibuId(iExeId).DataVersion Then
                                ReDim Preserve exeNaibuID(iExeCnt)
                                exeNaibuID(iExeCnt) = ikkatsuNaibuId(iExeId).NaibuID
                                iExeCnt += 1
                            End If
                        Next iExeId
                        ' No call is made for a version with no matching rows.
                        If Not exeNaibuID Is Nothing Then
                            If NullReplace.NStr(subsystemID(iGrpCnt)).ToUpper() <> "CMM" AndAlso Not dacAccessController.IsSubSystemInstall(userContext, NullReplace.NStr(subsystemID(iGrpCnt))) Then
                                Logger.Instance.WriteLine(LogLevel.ERROR, "サブシステムが未インストールです。SubSystemID={0}", NullReplace.NStr(subsystemID(iGrpCnt)))
                            Else
                                newUserContext = dacKomonsakiUtil.Copy2NewUserContext(userContext)
                                With newUserContext
                                    .SubSystemID = NullReplace.NStr(subsystemID(iGrpCnt))
                                    .SubSystemVersion = iDvcSelectCnt
                                End With
                                ExecSubSystemMethod(NullReplace.NStr(subsystemID(iGrpCnt)), iDvcSelectCnt, newUserContext, False, exeNaibuID)
                            End If
                        End If
                    Next iDvcSelectCnt

                Next iGrpCnt
            Else
                'パラメータなしの場合、呼び出し元に関わらず期首処理をコールする
                Dim versionLogic As New FwkVersionControlLogic
                ' With no target lists, every installed subsystem is run once per recorded data
                ' version for all komonsaki, with no internal ID list.
                Dim DataversionList As Jalnorex.Pap05.Framework.Data.VersionControlDataCollection

                ' "CMM" is never checked for installation; every other subsystem must be installed
                ' or it is logged and skipped.
                For i As Integer = 0 To subsystemID.Count - 1
                    '未インストールのサブシステムはスキップ
                    If NullReplace.NStr(subsystemID(i)).ToUpper() <> "CMM" AndAlso Not dacAccessController.IsSubSystemInstall(userContext, NullReplace.NStr(subsystemID(i))) Then
                        Logger.Instance.WriteLine(LogLevel.ERROR, "サブシステムが未インストールです。SubSystemID={0}", NullReplace.NStr(subsystemID(i)))
                        Continue For
                    End If
                    '一葉対応用コード
                    DataversionList = versionLogic.GetSubSystemVersionHistory(userContext, NullReplace.NStr(subsystemID(i)))
                    ' A missing version history is logged and that subsystem is skipped, and the
                    ' loop carries on with the next one.
                    If DataversionList Is Nothing Then
                        'テーブルのデータ異常
                        Logger.Instance.WriteLine(LogLevel.ERROR, "バージョンコントロールテーブルが不正です。SubSystemID={0}", NullReplace.NStr(subsystemID(i)))
                        Continue For
                    End If
                    ' Versions are visited from the last history entry to the first.
                    For iCntDtVer = DataversionList.Count - 1 To 0 Step -1
                        Dim dvItem As Jalnorex.Pap05.Framework.Data.VersionControlData = DataversionList.Item(iCntDtVer)
                        ' Only version 0 or versions from 2015 on are run; e.g. history {2014,
                        ' 2015, 2016} runs 2016 and 2015.
                        If dvItem.DataVersion = 0 OrElse dvItem.DataVersion >= 2015 Then
                            '一括変換ロジックで呼び出してる関数を実行のみ
                            newUserContext = dacKomonsakiUtil.Copy2NewUserContext(userContext)
                            With newUserContext
                                .SubSystemID = NullReplace.NStr(subsystemID(i))
                                .SubSystemVersion = DataversionList.Item(iCntDtVer).DataVersion
                            End With
                            ' isAllKomonsakiKbn True with Nothing for the ID list tells the
                            ' subsystem method to cover all komonsaki.
                            ExecSubSystemMethod(NullReplace.NStr(subsystemID(i)), dvItem.DataVersion, newUserContext, True, Nothing)
                        End If
                        dvItem = Nothing
                    Next
                Next
                versionLogic = Nothing

            End If

            dacKomonsakiUtil = Nothing
            dacAccessController = Nothing

        End If

    End Sub

    ''' <summary>
    ''' マイナンバー使用モジュールのマイナンバー紐付き解除処理(再計算フラグあり)
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="subsystemID">サブシステムID</param>
    ''' <param name="targetKomonsakiID">置換対象顧問先ID</param>
    ''' <param name="targetNaibuID">置換対象サブシステム内部ID</param>
    ''' <remarks></remarks>
    Public Sub ResetMyNumberIDWithRecalc(
                    ByVal userContext As UserContextData,
                    ByVal subsystemID As ArrayList,
                    ByVal targetKomonsakiID As ArrayList,
                    ByVal targetNaibuID As ArrayList
                    )

        '再計算実行フラグ
        IsResetMyNumberRecalcFlgCall = True

        '再計算実行フラグで呼ぶようにする
        ResetMyNumberID(userContext, subsystemID, targetKomonsakiID, targetNaibuID)

        '再計算実行フラグオフ
        IsResetMyNumberRecalcFlgCall = False

    End Sub

    ''' <summary>
    ''' 事務所マスタのマイナンバーロック状態を返却する
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <returns>ロック状態を返却する</returns>
    ''' <remarks></remarks>
    Public Function GetMyNumberLockStatus(ByVal userContext As UserContextData) As MyNumberLockStatus

        ' Maps the office's stored lock value to the enum: "0","1","2","3" to NotLocked,
        ' AllLocked, BatchLogLocked and LogLocked, and Nothing or "" to UnInstalled.
        Dim lockStatus As String = New MyNumberUtilDac().GetLockStatus(userContext.JimushoID)

        If "0".Equals(lockStatus) Then
            GetMyNumberLockStatus = MyNumberLockStatus.NotLocked
        ElseIf "1".Equals(lockStatus) Then
            GetMyNumberLockStatus = MyNumberLockStatus.AllLocked
        ElseIf "2".Equals(lockStatus) Then
            GetMyNumberLockStatus = MyNumberLockStatus.BatchLogLocked
        ElseIf "3".Equals(lockStatus) Then
            GetMyNumberLockStatus = MyNumberLockStatus.LogLocked
        ElseIf String.IsNullOrEmpty(lockStatus) Then
            ' Tested after the four known codes, so an empty or missing value means the feature is
            ' treated as not installed.
            GetMyNumberLockStatus = MyNumberLockStatus.UnInstalled
        Else
            ' Any other stored value, e.g. "4", throws instead of guessing a status.
            Throw New System.NotImplementedException("既定値以外の値がテーブルに格納されています。")
        End If

    End Function

    ''' <summary>
    ''' 事務所マスタのマイナンバーロック状態を更新する
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="newStatus">新しく設定するロック状態</param>
    ''' <remarks></remarks>
    Public Sub UpdateMyNumberLockStatus(ByVal userContext As UserContextData, ByVal newStatus As MyNumberLockStatus)

        ' Inverse of GetMyNumberLockStatus: each enum value maps back to the code that method
        ' reads, and UnInstalled maps to Nothing.
        Dim lockStatus As String = String.Empty
        If newStatus = MyNumberLockStatus.NotLocked Then
            lockStatus = "0"
        ElseIf newStatus = MyNumberLockStatus.AllLocked Then
            lockStatus = "1"
        ElseIf newStatus = MyNumberLockStatus.BatchLogLocked Then
            lockStatus = "2"
        ElseIf newStatus = MyNumberLockStatus.LogLocked Then
            lockStatus = "3"
        ElseIf newStatus = MyNumberLockStatus.UnInstalled Then
            ' Nothing is passed for UnInstalled, matching the null-or-empty case in
            ' GetMyNumberLockStatus.
            lockStatus = Nothing
        Else
            Throw New System.ArgumentException("パラメータの DB 値の変換が出来ません。", "newStatus")
        End If

        Dim dac As New MyNumberUtilDac
        ' Using closes and disposes the connection even if the update throws.
        Using con As SqlConnection = Connection.Create("NMDB")
            con.Open()
            ' The update runs on the open connection with no transaction object; the returned row
            ' count is not checked.
            Dim result As Integer = New MyNumberUtilDac().UpdateLockStatus(userContext, lockStatus, con, Nothing)
        End Using

    End Sub

    ''' <summary>
    ''' 入力者入力権限がが存在するか？
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <returns>存在するかどうか</returns>
    ''' <remarks></remarks>
    Public Function IsInputAuthiID(ByVal userContext As UserContextData) As Boolean
        ' Passes only the office ID, so the answer is per office, not per user.
        Return New MyNumberUtilDac().IsInputAuthiID(userContext.JimushoID)
    End Function

#End Region

    ''' <summary>
    ''' 一括マイナンバー削除ログの作成
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストデータクラス</param>
    ''' <param name="numberIDList">一括削除するマイナンバーIDリスト</param>
    ''' <param name="isKomonsakiDelete">顧問先削除画面からの呼び出しか返すフラグ</param>
    Public Function CreateIkkatsuDeleteLogInfo(ByVal userContext As UserContextData,
                                               ByVal shoriText As String,
                                               ByVal numberIDList As List(Of Integer),
                                               ByVal komonsakiNameList As Dictionary(Of String, String),
                                               ByVal isKomonsakiDelete As Boolean,
                                               Optional ByVal con As SqlClient.SqlConnection = Nothing,
                                               Optional ByVal trans As SqlClient.SqlTransaction = Nothing
                                               ) As CmmNumberLogInfoCollection
        ' Builds one deletion log entry per number record to be bulk-deleted; the result is meant
        ' for LogRegist, which writes it.
        Dim mnbDac As New MyNumberUtilDac()
        Dim bikoCodeList As New List(Of String) 'ログの備考用コードリスト
        Dim numberLogInfoVal As CmmNumberLogInfoInputData  'マイナンバーログ情報

        ' When the local registry setting marks this machine as Guest, every entry gets code "31",
        ' which cnvBiko renders as the mobile processing environment.
        If CInt(RegUtil.GetSettingString("LocalType", "SystemInfo")) = LocalType.Guest Then
            bikoCodeList.Add("31")
        End If
        'マイナンバー情報を取得
        Dim dsNumberInfos As DataSet = mnbDac.GetIkkatsuDeleteNumberInfo(userContext, numberIDList, komonsakiNameList, isKomonsakiDelete, con, trans)

        ' Each DataRow of the first table gives one log entry, in table order; with no rows an
        ' empty collection is returned and LogRegist writes nothing.
        Dim numberLogInfoValList As New CmmNumberLogInfoCollection
        For Each numberRecord As DataRow In dsNumberInfos.Tables(0).Rows
            numberLogInfoVal = New CmmNumberLogInfoInputData

            With numberLogInfoVal
                .Shoribi = Now
                .Shori = shoriText
                .AccountName = Environment.UserName
                .Naiyo = String.Format("[削除]{0}", NullReplace.NStr(numberRecord("Name")))
                .KomonsakiID = NullReplace.NStr(numberRecord("KomonsakiID"))
                ' In komonsaki-delete mode the name comes from komonsakiNameList keyed by the
                ' row's KomonsakiID, and a missing key makes the Dictionary indexer throw
                ' KeyNotFoundException. Otherwise every entry uses the current komonsaki's name.
                .KomonsakiName = If(isKomonsakiDelete, komonsakiNameList(NullReplace.NStr(numberRecord("KomonsakiID"))), userContext.Komonsaki.Name)
                ' ToArray runs per entry, so each entry gets its own copy of the same codes.
                .Biko = bikoCodeList.ToArray()
            End With

            numberLogInfoValList.Add(numberLogInfoVal)
        Next
        ' Entries use the client clock (Now) for Shoribi; LogRegist later derives Nendo from it.
        Return numberLogInfoValList

    End Function

#Region " 印鑑証明登録時処理 "

#Region " パブリック関数 "
    '''<summary>マイナンバー取込処理</summary>
    ''' <param name="userContext">情報(事務所ID)格納データクラス</param>
    ''' <param name="numberID">(入出力)マイナンバーID</param>
    ''' <returns>マイナンバーID</returns>
    Public Function InyoZeirishiMyNumber(ByVal userContext As UserContextData,
                                          ByVal numberID As Integer) As Integer
        ' Copies the office's tax-accountant number record (from GetZeirishiNumberInfo) into the
        ' current komonsaki's "Trh" records. It creates a new record or updates an existing one,
        ' then logs an add, change or delete by comparing old and new decoded numbers.
        Dim newMyNumber As String = String.Empty
        Dim myNumberOld As String = String.Empty
        Dim dac As MyNumberUtilDac
        Dim actionStr As String
        Dim biko As Object '** 備考
        Dim nNumber As Object '** Nマイナンバー
        Dim HChk As String
        Dim nameEx As String

        ' The incoming numberID is the default return value for the early exits below, which
        ' return it unchanged when there is no source record.
        InyoZeirishiMyNumber = numberID

        nNumber = Nothing

        dac = New MyNumberUtilDac()

        '台帳があるか確認してからレコードを特定する
        Dim dtCmmNumberInfo As Jalnorex.Pap05.Framework.Data.CmmNumberInfoData = dac.GetZeirishiNumberInfo(userContext, Nothing, Nothing)
        ' Only the first row of the source set is used, so with several rows the others are
        ' ignored.
        If dtCmmNumberInfo.M_CmmNumberInfo.Count = 0 Then
            Return InyoZeirishiMyNumber
        End If

        ' infoRow is the source person whose name and address are matched and whose number is
        ' copied.
        Dim infoRow As Jalnorex.Pap05.Framework.Data.CmmNumberInfoData.M_CmmNumberInfoRow = dtCmmNumberInfo.M_CmmNumberInfo(0)

        ' The encoded number is read from the basic-info table using the source row's own
        ' KomonsakiID and NumberID, not the current komonsaki's.
        Dim dtCmmNumberBasicInfo As Jalnorex.Pap05.Framework.Data.CmmNumberBasicInfoData = dac.GetNumberBasicInfoByKomonsakiIDNumberID(userContext, infoRow.KomonsakiID, infoRow.NumberID, Nothing, Nothing)
        If dtCmmNumberBasicInfo.M_CmmNumberBasicInfo.Count = 0 Then
            Return InyoZeirishiMyNumber
        End If

        ' The name is cut to 36 bytes with MidB before it is used for matching and for the log
        ' text, so matching uses the truncated name.
        infoRow.Name = Strings.MidB(infoRow.Name, 1, 36)
        ' The decoded source number decides the log action below; HChk becomes "顧問先確認" only when
        ' that number is non-empty.
        newMyNumber = MyNumber.NumberDecoder(dtCmmNumberBasicInfo.M_CmmNumberBasicInfo(0).Number)
        nNumber = dtCmmNumberBasicInfo.M_CmmNumberBasicInfo(0).NNumber
        HChk = If(String.IsNullOrEmpty(newMyNumber), String.Empty, "顧問先確認")
        biko = infoRow.NBiko
        nameEx = infoRow.Name

        Dim dsCmmNumberBasic As Jalnorex.Pap05.Framework.Data.CmmNumberBasicInfoData = Nothing
        Dim dsCmmNumber As Jalnorex.Pap05.Framework.Data.CmmNumberInfoData = Nothing

        ' numberID 0 means the caller did not say which record to update, so an existing "Trh"
        ' record is searched for by name and address.
        If numberID = 0 Then


            ' Loads the current komonsaki's number info; only "Trh" rows are searched, and the
            ' same table later supplies the highest HyojiID.
            Dim dtCmmAssetInfo As Jalnorex.Pap05.Framework.Data.CmmNumberInfoData = CType(dac.GetCmmNumberInfo(userContext, Nothing, Nothing), Jalnorex.Pap05.Framework.Data.CmmNumberInfoData)
            ' Name and address are normalized the same way as in GetMyNumberExistByNameDBLess:
            ' spaces removed, upper-cased and widened to full-width.
            Dim strTaishoshaName As String = StrConv(Strings.RemoveSpace(infoRow.Name).ToUpper(), VbStrConv.Wide)
            Dim strTaishoshaAddress As String = StrConv(Strings.RemoveSpace(infoRow.Address).ToUpper(), VbStrConv.Wide)

            ' The first "Trh" row whose normalized name and address both match is taken and the
            ' search stops.
            For Each assetRow As Jalnorex.Pap05.Framework.Data.CmmNumberInfoData.M_CmmNumberInfoRow In dtCmmAssetInfo.M_CmmNumberInfo.Select("NumberShoriID = 'Trh'") '印影管理台帳以外のデータは検索しない
                If strTaishoshaName.Equals(StrConv(Strings.RemoveSpace(assetRow.Name).ToUpper(), VbStrConv.Wide)) Then
                    If strTaishoshaAddress.Equals(StrConv(Strings.RemoveSpace(assetRow.Address).ToUpper(), VbStrConv.Wide)) Then
                        '全部一致した場合そのユーザーでインサート
                        numberID = assetRow.NumberID
                        Exit For
                    End If
                End If
            Next
            ' With no match, new rows are copied from the source records; they get the current
            ' komonsaki's ID and NumberID 0, and the real NumberID is assigned inside the
            ' transaction below.
            If numberID = 0 Then
                '存在しない場合
                dsCmmNumberBasic = New Jalnorex.Pap05.Framework.Data.CmmNumberBasicInfoData
                ' ImportRow copies the source row into the new data set, so the source sets can be
                ' disposed afterwards without affecting these copies.
                dsCmmNumberBasic.M_CmmNumberBasicInfo.ImportRow(dtCmmNumberBasicInfo.M_CmmNumberBasicInfo(0))
                dsCmmNumber = New Jalnorex.Pap05.Framework.Data.CmmNumberInfoData
                dsCmmNumber.M_CmmNumberInfo.ImportRow(dtCmmNumberInfo.M_CmmNumberInfo(0))

                With dsCmmNumberBasic.M_CmmNumberBasicInfo(0)
                    .KomonsakiID = userContext.Komonsaki.KomonsakiID
                    .NumberID = 0
                End With

                With dsCmmNumber.M_CmmNumberInfo(0)
                    .KomonsakiID = userContext.Komonsaki.KomonsakiID
                    .NumberID = 0
                    ' The new record's HyojiID is one more than the largest HyojiID among the
                    ' existing "Trh" rows, e.g. 5 when the largest is 4.
                    .HyojiID = NullReplace.NInt(dtCmmAssetInfo.M_CmmNumberInfo.Compute("MAX(HyojiID)", "NumberShoriID = 'Trh'")) + 1
                    .NumberShoriID = "Trh"
                    .HonninKakunin = HChk
                End With
            End If

            '台帳解放
            dtCmmAssetInfo.Dispose()
            dtCmmAssetInfo = Nothing
        End If

        ' For an existing record the current decoded number is read first, outside the
        ' transaction, so the log can tell add, change and delete apart.
        If numberID <> 0 Then
            '既に存在している場合
            myNumberOld = GetMyNumber(userContext,
                                      userContext.Komonsaki.KomonsakiID,
                                      numberID
                                      )
        End If

        ' The source sets are no longer needed: everything used later was copied into locals or
        ' imported rows.
        dtCmmNumberBasicInfo.Dispose()
        dtCmmNumberBasicInfo = Nothing
        dtCmmNumberInfo.Dispose()
        dtCmmNumberInfo = Nothing

        'データベースコネクションの取得
        Using con As SqlClient.SqlConnection = Connection.Create("NMDB")
            'データベースのオープン
            con.Open()
            'トランザクションの開始
            Using tran As SqlClient.SqlTransaction = con.BeginTransaction()

                '新規なら
                If Not dsCmmNumberBasic Is Nothing Then
                    Dim numberLogic = New FwkMyNumberSaibanLogic
                    ' The new NumberID is obtained on the same connection and transaction as the
                    ' insert, so both rows get it before anything is committed.
                    numberID = numberLogic.GetNumber(userContext, con, tran)
                    dsCmmNumberBasic.M_CmmNumberBasicInfo(0).NumberID = numberID
                    dsCmmNumber.M_CmmNumberInfo(0).NumberID = numberID

                    ' dsCmmNumberBasic is set only in the no-match branch above, so it decides
                    ' between insert and update.
                    dac.InsertInyoZeirishiMyNumber(userContext, dsCmmNumberBasic, dsCmmNumber, con, tran)
                Else
                    ' An existing record is updated with the source's NNumber, check text and
                    ' remarks.
                    dac.UpdateInyoZeirishiMyNumber(userContext, numberID, nNumber, HChk, biko, con, tran)
                End If

                'コミット
                tran.Commit()
            End Using
        End Using
        dac = Nothing

        If Not dsCmmNumberBasic Is Nothing Then
            dsCmmNumberBasic.Dispose()
            dsCmmNumberBasic = Nothing
            dsCmmNumber.Dispose()
            dsCmmNumber = Nothing
        End If

        '変更ログか追加ログを入れる
        actionStr = String.Empty
        ' The action comes from old versus new decoded numbers: old empty and new present gives
        ' "追加", both present but different gives "変更", old present and new empty gives "削除". Equal
        ' numbers, or both empty, log nothing.
        If String.IsNullOrEmpty(myNumberOld) AndAlso Not String.IsNullOrEmpty(newMyNumber) Then
            actionStr = "追加"
        ElseIf Not String.IsNullOrEmpty(myNumberOld) AndAlso
               Not String.IsNullOrEmpty(newMyNumber) AndAlso Not myNumberOld.Equals(newMyNumber) Then
            actionStr = "変更"
        ElseIf Not String.IsNullOrEmpty(myNumberOld) AndAlso
               String.IsNullOrEmpty(newMyNumber) Then
            actionStr = "削除"
        End If

        ' A log entry is written only when one of the three actions applies.
        If Not String.IsNullOrEmpty(actionStr) Then

            Dim numberLogInfoValList As New CmmNumberLogInfoCollection
            Dim numberLogInfoVal As New CmmNumberLogInfoInputData
            numberLogInfoVal.Shoribi = System.DateTime.Now
            numberLogInfoVal.Shori = "マイナンバー管理"
            numberLogInfoVal.Naiyo = String.Format("[{0}]{1}", actionStr, nameEx)

            Dim bikoList As New List(Of String)

            ' Code "11" is added only for an add or change where HChk is empty.
            If actionStr.Equals("追加") OrElse actionStr.Equals("変更") Then
                If String.IsNullOrEmpty(HChk) Then
                    bikoList.Add("11")
                End If
            End If

            Dim fwkAcselogic As FwkAccessControllerLogic
            fwkAcselogic = New FwkAccessControllerLogic
            ' Permission checks add plain-text notes rather than codes; cnvBiko passes them
            ' through unchanged into the Biko text.
            If Not fwkAcselogic.HasKomonsakiPermission(userContext, userContext.User.UserID, userContext.Komonsaki.NaibuID) Then
                bikoList.Add("顧問先使用権限なし")
            End If
            If fwkAcselogic.HasMyNumberLicenceFuncPermission(userContext, userContext.User.UserID) <> LicenceFuncPermissionKbn.Allow Then
                bikoList.Add("マイナンバー使用権限なし")
            End If
            ' As in CreateIkkatsuDeleteLogInfo, a Guest machine adds code "31" for the
            ' mobile-environment remark.
            If CInt(RegUtil.GetSettingString("LocalType", "SystemInfo")) = LocalType.Guest Then
                bikoList.Add("31")
            End If
            ' Code "41" is always added here; cnvBiko renders it as "事務所情報引用を実施".
            bikoList.Add("41")

            numberLogInfoVal.Biko = bikoList.ToArray()
            fwkAcselogic = Nothing

            numberLogInfoVal.AccountName = Environment.UserName
            numberLogInfoVal.KomonsakiName = userContext.Komonsaki.Name

            numberLogInfoVal.KomonsakiID = userContext.Komonsaki.KomonsakiID
            numberLogInfoValList.Add(numberLogInfoVal)

            ' The log is written in a separate "NMLogDB" transaction after the data commit, so a
            ' logging failure throws without undoing the saved record.
            LogRegist(userContext, numberLogInfoValList)
        End If

        ' Returns either the matched or new NumberID, or the caller's numberID when it was
        ' non-zero.
        Return numberID
    End Function
#End Region
#End Region

#Region " 管理票サブシステム連携改修対応 "

    ''' <summary>
    ''' マイナンバー使用モジュールのマイナンバーID置換(再計算処理あり)
    ''' </summary>
    ''' <param name="targetSubSystemID">対象サブシステムID</param>
    ''' <param name="dataVersion">データバージョン</param>
    ''' <param name="userContext">ユーザーコンテキストクラス</param>
    ''' <param name="isAllKomonsakiKbn">全顧問先対象区分</param>
    ''' <param name="naibuIDList">置換対象サブシステム内部ID</param>
    ''' <remarks></remarks>
    Private Sub ExecSubSystemMethod(targetSubSystemID As String, dataVersion As Integer,
                ByVal userContext As UserContextData, ByVal isAllKomonsakiKbn As Boolean, ByVal naibuIDList As Integer())

        ' Loads a subsystem business-logic class by assembly and class name and calls its reset or
        ' recalc method with the given internal IDs. Every failure during the call is logged here
        ' and not rethrown, so ResetMyNumberID goes on to the next version or subsystem.
        Dim assemblyName As String
        Dim className As String
        Dim method As String
        Dim targetNaibuIDList As New ArrayList()
        Dim interfaceImpl As Object

        ' Only these seven subsystem IDs are supported; any other one is logged and skipped.
        Select Case targetSubSystemID.ToUpper()
            Case "CMM", "HCS", "HTT", "NKY", "NEN", "KKT", "SZK"
                '正常処理を行う
            Case Else
                Logger.Instance.WriteLine(LogLevel.ERROR, "サブシステムが未対応です。SubSystemID={0}", targetSubSystemID)
                Return
        End Select

        ' LogicKbn picks the call shape: 1 passes an ArrayList without a connection, 2 passes the
        ' Integer array plus a "Pap05DB" connection and transaction.
        Dim LogicKbn As Integer = 0

        ' The case values are upper-case, and the incoming ID is upper-cased here, so "nen" and
        ' "NEN" select the same branch.
        Select Case targetSubSystemID.ToUpper()
            Case "CMM"
                assemblyName = "Common2.BusinessLogic.dll"
                className = "CmmToMnbBusinessLogic"
                method = "ReplaceMyNumberID"
                LogicKbn = 1

            Case "HCS"
                ' Versioned subsystems load a per-version assembly, e.g. HCS at data version 2016
                ' loads "Hcs.BusinessLogic2016.dll".
                assemblyName = "Hcs.BusinessLogic" & dataVersion.ToString() & ".dll"
                className = "HcsToMnbBusinessLogic"
                '再計算判定(バックアップ解除対応)
                If IsResetMyNumberRecalcFlgCall Then
                    ' The shared field is True only while ResetMyNumberIDWithRecalc is running,
                    ' and only then are the *RecalcFlg methods chosen instead of *ResetFlg.
                    method = "HcsRecalcFlg"
                Else
                    method = "HcsResetFlg"
                End If
                LogicKbn = 2

            Case "HTT"
                assemblyName = "Htt.BusinessLogic.dll"
                className = "HttToMnbBusinessLogic"
                '再計算判定(バックアップ解除対応)
                If IsResetMyNumberRecalcFlgCall Then
                    method = "HttRecalcFlg"
                Else
                    method = "HttResetFlg"
                End If
                LogicKbn = 2

            Case "NKY"
                assemblyName = "Nky.BusinessLogic.dll"
                className = "NkyToMnbBusinessLogic"
                '再計算判定(バックアップ解除対応)
                If IsResetMyNumberRecalcFlgCall Then
                    method = "NkyRecalcFlg"
                Else
                    method = "NkyResetFlg"
                End If
                LogicKbn = 2

            Case "NEN"
                assemblyName = "Nen.BusinessLogic" & dataVersion.ToString() & ".dll"
                className = "NenToMnbBusinessLogic"
                '再計算判定(バックアップ解除対応)
                If IsResetMyNumberRecalcFlgCall Then
                    method = "NenRecalcFlg"
                Else
                    method = "NenResetFlg"
                End If
                LogicKbn = 2

            Case "KKT"
                'データバージョンを採用
                If 2021 > dataVersion Then
                    ' KKT is skipped for any data version below 2021, including version 0, before
                    ' any assembly is loaded.
                    Exit Sub
                End If

                ' KKT and SZK always call their RecalcFlg method, whatever the value of
                ' IsResetMyNumberRecalcFlgCall.
                assemblyName = "Kkt.BusinessLogic" & dataVersion.ToString() & ".dll"
                className = "KktMyNumberLogic"
                method = "KktRecalcFlg"
                LogicKbn = 2

            Case "SZK"
                assemblyName = "Szk.BusinessLogic" & dataVersion.ToString() & ".dll"
                className = "SzkMyNumberLogic"
                method = "SzkRecalcFlg"
                LogicKbn = 2

        End Select

        '対象企業分のマイナンバーID置換処理実行
        Try
            '対象のメソッドを実行(CallByName対応)
            interfaceImpl = InstanceUtil.CreateInstance(assemblyName, className, Nothing)

        Catch ex As Exception
            ' A load failure is logged with its stack trace and turned into Nothing, which leads
            ' to the "class not found" log below instead of an exception.
            Logger.Instance.WriteLine(LogLevel.STACKTRACE, ex.ToString())
            interfaceImpl = Nothing
        End Try
        ' Only a loaded instance is called; the names chosen above are reused in the error log
        ' otherwise.
        If Not interfaceImpl Is Nothing Then
            Dim conMnb As SqlClient.SqlConnection = Nothing
            Dim tranMnb As SqlClient.SqlTransaction = Nothing
            Try

                ' No other LogicKbn value is set above, so one of these two cases always runs for
                ' a loaded instance.
                Select Case LogicKbn
                    Case 1 'CMM用通常マイナンバー差し替え
                        ' A Nothing ID list becomes an empty ArrayList, as in the all-komonsaki
                        ' mode of ResetMyNumberID.
                        If naibuIDList IsNot Nothing Then
                            targetNaibuIDList = New ArrayList(naibuIDList)
                        End If

                        ' The CMM method gets no connection or transaction from this method.
                        InstanceUtil.ExcuteInstanceMethod(interfaceImpl, method, userContext, isAllKomonsakiKbn, targetNaibuIDList)

                    Case 2 'CMM以外＆再計算フラグ（バックアップ解除対応）付マイナンバー再設定処理

                        ' Case 2 uses its own "Pap05DB" connection and transaction, so each
                        ' version call commits on its own.
                        conMnb = Connection.Create("Pap05DB")
                        'データベースのオープン
                        conMnb.Open()

                        'トランザクションの開始
                        tranMnb = conMnb.BeginTransaction()

                        ' naibuIDList is passed as the Integer array unchanged, and may be Nothing
                        ' when isAllKomonsakiKbn is True.
                        InstanceUtil.ExcuteInstanceMethod(interfaceImpl, method, userContext, isAllKomonsakiKbn, naibuIDList, conMnb, tranMnb)

                        ' Commits only if the subsystem method returns normally; an exception
                        ' skips this and rolls back in the Catch.
                        tranMnb.Commit()
                End Select

            Catch ex As Exception
                ' Exceptions are logged and swallowed after a rollback, so a failing subsystem
                ' does not stop the remaining calls in ResetMyNumberID.
                Logger.Instance.WriteLine(LogLevel.STACKTRACE, ex.ToString())
                If Not tranMnb Is Nothing Then
                    tranMnb.Rollback()
                End If
            Finally
                If Not conMnb Is Nothing Then
                    conMnb.Close()
                End If
            End Try

        Else
            ' Reached when CreateInstance failed or returned Nothing.
            Logger.Instance.WriteLine(LogLevel.ERROR, "クラスが見つかりません。AssemblyName={0}, ClassName={1}", assemblyName, className)

        End If

    End Sub

#End Region

End Class
