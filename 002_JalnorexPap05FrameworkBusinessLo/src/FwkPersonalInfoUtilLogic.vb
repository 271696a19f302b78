' Records personal-information operations as log rows in one database transaction. The user name
' is looked up first, and the subsystem ID picks a label prefix. A block of history numbers is
' then reserved using the server date's year. One row is built per collection entry, with
' consecutive numbers, and the whole table is inserted through the DAC. The work is committed only
' after every row is built and inserted; any exception rolls it back and rethrows.
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

Public Class FwkPersonalInfoUtilLogic
	Inherits BusinessLogicBase

       ''' <summary>
       ''' 個人情報の操作を登録する
       ''' </summary>
       ''' <param name="userContext">ユーザーコンテキスト情報</param>
       ''' <param name="personalInfoLogInfoCollection">操作した個人情報の情報</param>
       Public Sub LogRegist(ByVal userContext As UserContextData, ByVal personalInfoLogInfoCollection As CmmPersonalInfoLogInfoCollection)
           ' An empty collection returns before any connection is opened or any numbers are
           ' reserved.
           If personalInfoLogInfoCollection.Count = 0 Then
               Return
           End If

           Dim retValue As String
           Dim cn As System.Data.SqlClient.SqlConnection = Nothing
           Dim dac As New PersonalInfoUtilDac()
           Dim saibanDac As New PersonalInfoSaibanDac()
           Dim cmmPersonalInfoLogInfoData As New CmmPersonalInfoLogInfoData()
           Dim cmmPersonalInfoLogInfoRow As CmmPersonalInfoLogInfoData.M_CmmPersonalInfoLogInfoRow = Nothing
           Dim dateUtil As New DateUtil()
           retValue = String.Empty
           Dim trans As System.Data.SqlClient.SqlTransaction = Nothing
           Dim date1 As New UserInfoDac
           Dim data1 As UserInfoResultData
           Dim userdate1 As String = String.Empty
           Try

               'ユーザー情報を参照する
               data1 = date1.GetUserInfo(userContext.JimushoID, userContext.User.UserID, Nothing, Nothing, 0)
               If data1 IsNot Nothing Then
                   userdate1 = data1.UserName
               End If
               ' Only NEN, HCS and NKY get a label, compared after upper-casing. For any other
               ' subsystem retValue stays empty and NShori holds the input Shori unchanged.
               Select Case UCase(userContext.SubSystemID)
                   Case "NEN"
                       retValue = "年末調整："
                   Case "HCS"
                       retValue = "支払調書："
                   Case "NKY"
                       retValue = "給与計算："
               End Select

               cn = Connection.Create("Pap05DB")
               cn.Open()

               trans = cn.BeginTransaction
               ' The server date is read inside the transaction. It supplies both the year for
               ' number reservation and the NLastUpdateTime shared by every row.
               Dim dt As Date = dac.GetServerDate(cn, trans)
               ' L is the first number of the block reserved for this batch. Rows take L, L+1, and
               ' so on, so three entries starting at 100 get RirekiID 100, 101 and 102.
               Dim L As Integer = saibanDac.GetBatchLogNumber(userContext, dt.Year, personalInfoLogInfoCollection.Count - 1, cn, trans)

               For i As Integer = 0 To personalInfoLogInfoCollection.Count - 1
                   Dim personalInfoLogInfoInputData As CmmPersonalInfoLogInfoInputData = personalInfoLogInfoCollection.GetKomonsakiGroupListData(i)
                   cmmPersonalInfoLogInfoRow = cmmPersonalInfoLogInfoData.M_CmmPersonalInfoLogInfo.NewM_CmmPersonalInfoLogInfoRow()
                   With cmmPersonalInfoLogInfoRow
                       .JimushoID = userContext.JimushoID
                       ' A Shoribi left at Nothing (the Date default) gives Nendo 0 and, below, a
                       ' DBNull NShoribi.
                       .Nendo = IIf(personalInfoLogInfoInputData.Shoribi = Nothing, 0, personalInfoLogInfoInputData.Shoribi.Year)
                       .RirekiID = L
                       L = L + 1
                       If personalInfoLogInfoInputData.Shoribi = Nothing Then
                           .NShoribi = DBNull.Value
                       Else
                           .NShoribi = personalInfoLogInfoInputData.Shoribi
                       End If
                       .UserName = userdate1
                       ' With no user name, the search column is DBNull rather than an empty
                       ' string.
                       If userdate1.Equals(String.Empty) Then
                           .NSearchUserName = DBNull.Value
                       Else
                           .NSearchUserName = Strings.RemoveSpace(userdate1)
                       End If
                       If personalInfoLogInfoInputData.KomonsakiName.Equals(String.Empty) Then
                           .NKomonsakiName = DBNull.Value
                       Else
                           ' The ID and name are joined with a full-width colon only when the ID
                           ' is non-empty. For example, ID "123" and name "ABC" give "123：ABC",
                           ' and an empty ID gives just "ABC".
                           .NKomonsakiName = String.Format("{0}{1}{2}", personalInfoLogInfoInputData.KomonsakiID, IIf(personalInfoLogInfoInputData.KomonsakiID.Equals(String.Empty), String.Empty, "："), personalInfoLogInfoInputData.KomonsakiName)
                       End If
                       If personalInfoLogInfoInputData.ShoriNendo = Nothing Then
                           .NShoriNendo = DBNull.Value
                       Else
                           Dim era As JapaneseEra = dateUtil.ToJapaneseEra(personalInfoLogInfoInputData.ShoriNendo)
                           ' The processing year is stored as the era symbol followed by the era
                           ' year, not as a Gregorian year.
                           .NShoriNendo = String.Concat(era.Symbol, era.Year.ToString)
                       End If
                       .NShori = String.Concat(retValue, personalInfoLogInfoInputData.Shori)
                       .NNaiyo = personalInfoLogInfoInputData.Naiyo
                       .NUserID = userContext.User.UserID
                       .NAccountName = personalInfoLogInfoInputData.AccountName
                       .NLastUpdateUserID = userContext.User.UserID
                       .NLastUpdateTime = dt
                   End With
                   personalInfoLogInfoInputData = Nothing
                   cmmPersonalInfoLogInfoData.M_CmmPersonalInfoLogInfo.Rows.Add(cmmPersonalInfoLogInfoRow)
               Next

               'マスタ系テーブル　追加処理
               dac.LogRegist(userContext, cmmPersonalInfoLogInfoData, cn, trans)
               ' The connection is closed here on success, and Finally closes and disposes it
               ' again on every path.
               trans.Commit()
               cn.Close()
           Catch ex As Exception
               If trans IsNot Nothing Then
                   trans.Rollback()
               End If
               Throw ex
           Finally
               date1 = Nothing
               If cn IsNot Nothing Then
                   cn.Close()
                   cn.Dispose()
               End If
           End Try
       End Sub
End Class
