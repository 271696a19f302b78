' Manages checking client records out to a mobile setup and back in, and builds the lists of
' tables that transfers and version upgrades work on. On check-out a per-client row is written to
' the mobile control data and, when IsClientTable is False, the user's mobile flag is switched on
' if it is off. On check-in the row is deleted and the flag is cleared once a count shows the user
' has none left. Methods that receive a connection and transaction pass them to the data-access
' calls, while many reads are issued with Nothing for both. The table-list methods walk a list of
' table rows, filter them by subsystem, install state and year division, keep only tables that
' exist, and collect them into a KomonsakiTableListCollection.
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' 共通部：モバイル管理に関するロジック
''' </summary>
<ClassVersion("11.1.1")> _
Public Class FwkMobileControlLogic
    Inherits BusinessLogicBase

#Region "Method"

    ''' <summary>
    ''' チェックアウト中か否か<BR/>
    ''' チェックアウトしている場合にTrue<BR/>
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="KomonsakiID">対象宛先ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCheckOut(ByVal UserContext As UserContextData, _
                               ByVal KomonsakiID As String) As Boolean
        ' Returns False at once when the LocalType setting in the SystemInfo section, read through
        ' RegUtil, equals Mobile or Local, so the check-out lookup runs only for other install
        ' types. CInt throws if the setting does not hold a number.
        If CInt(RegUtil.GetSettingString("LocalType", _
                            "SystemInfo")) = FwkConst.LocalType.Mobile Or CInt(RegUtil.GetSettingString("LocalType", _
                            "SystemInfo")) = FwkConst.LocalType.Local Then Return False
        Dim MobileDac As New MobileControlDac
        ' Any MobileControl row for this office and client counts as checked out; which user
        ' checked it out is not examined.
        Dim MobileDs As DataSet = MobileDac.SelectMobileControlKomon(UserContext.JimushoID, _
                                                                     KomonsakiID, Nothing, Nothing, 0)
        If MobileDs.Tables("MobileControl").Rows.Count = 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Reads the same per-client row as IsCheckOut but without the LocalType short-cut, so it also
    ''' runs on Mobile and Local installs. No row gives False; otherwise the IsTounen column of the
    ''' first row decides, and CBool throws if that column holds DBNull.
    ''' </summary>
    Public Function IsTounenOnly(ByVal userContext As UserContextData, ByVal komonsakiID As String) As Boolean
        Dim dac As New MobileControlDac
        Dim ds As DataSet = dac.SelectMobileControlKomon(userContext.JimushoID, komonsakiID, Nothing, Nothing, 0)
        Dim dt As DataTable = ds.Tables("MobileControl")
        If dt.Rows.Count = 0 Then
            Return False
        End If
        Return CBool(dt.Rows(0)("IsTounen"))
    End Function

    ''' <summary>
    ''' The whole decision is made by the data-access layer; no DataSet is inspected here, unlike
    ''' IsTounenOnly.
    ''' </summary>
    Public Function IsExcludeMyNumber(ByVal userContext As UserContextData, ByVal komonsakiID As String) As Boolean
        Dim dac As New MobileControlDac
        Return dac.GetIsExcludeMyNumber(userContext.JimushoID, komonsakiID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' チェックアウト済み一覧情報の取得
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCheckOutList(ByVal UserContext As UserContextData, _
                                    ByVal CheckOutUserID As String) As DataSet
        ' Filters by the checking-out user within the office rather than by client, and returns
        ' the DataSet as the data-access call built it, with no table or row-count check.
        Dim MobileDac As New MobileControlDac
        Dim MobileDs As DataSet = MobileDac.SelectMobileControlUser(UserContext.JimushoID, _
                                                                    CheckOutUserID, Nothing, Nothing, 0)
        Return MobileDs
    End Function

    ''' <summary>
    ''' チェックアウト済み一覧情報の取得
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCheckOutListAll(ByVal UserContext As UserContextData) As DataSet
        ' Returns every check-out record for the office, with no filter on user or client.
        Dim MobileDac As New MobileControlDac
        Return MobileDac.SelectMobileControl(UserContext.JimushoID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' チェックアウト処理
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <remarks></remarks>
    Public Sub CheckOut(ByVal UserContext As UserContextData, _
                        ByVal CheckOutUserID As String, _
                        ByVal KomonsakiID As String, ByVal isTounen As Boolean, ByVal IsExcludeMyNumber As Boolean, _
                        ByVal IsClientTable As Boolean, _
                        Optional ByVal con As SqlConnection = Nothing, _
                        Optional ByVal trans As SqlTransaction = Nothing)

        ' The per-user mobile flag is touched only when IsClientTable is False. The flag is read
        ' with Nothing for connection and transaction but written with con and trans, and it is
        ' written only when it is still False, so a second check-out by the same user leaves it as
        ' it is.
        If IsClientTable = False Then
            Dim uidac As New UserInfoDac
            If uidac.GetMobileState(UserContext.JimushoID, CheckOutUserID, Nothing, Nothing, 0) = False Then
                uidac.SetMobileState(UserContext.JimushoID, CheckOutUserID, True, con, trans, 0)
            End If
        End If

        Dim MobileDac As New MobileControlDac
        ' The check-out record is inserted on every call whatever IsClientTable is, carrying the
        ' check-out user and both the isTounen and IsExcludeMyNumber flags.
        MobileDac.InsertMobileControl(UserContext.JimushoID, KomonsakiID, CheckOutUserID, isTounen, IsExcludeMyNumber, con, trans, 0)

        ' The subsystem password rewrite runs only for client tables and only when the caller
        ' supplied both a connection and a transaction; with either one missing the step is
        ' skipped and no error is raised.
        If IsClientTable AndAlso (con IsNot Nothing AndAlso trans IsNot Nothing) Then
            Dim subpasswdcdc As SubsystemPasswordDac = New SubsystemPasswordDac()
            '全てのサブシステムでのパスワード情報を取得する
            Dim dsSubPasswd As DataSet = subpasswdcdc.GetSubSystemPassword(UserContext.JimushoID, KomonsakiID, "", Nothing, Nothing)

            ' The rows are read first with Nothing for connection and transaction, then every
            ' password row for the client is deleted and each read row is written back on con and
            ' trans. For example, three rows read give one delete and three inserts; with no rows
            ' read nothing is deleted.
            If dsSubPasswd.Tables(0).Rows.Count > 0 Then
                subpasswdcdc.DelSubSystemPassword(UserContext.JimushoID, KomonsakiID, "", con, trans)

                For i As Integer = 0 To dsSubPasswd.Tables(0).Rows.Count - 1
                    Dim dr As DataRow = dsSubPasswd.Tables(0).Rows(i)
                    ' Each row is re-inserted through InsSubSystemPassword2 with its SubSystemID,
                    ' Password, UserID, UserName and UpdateTime values. CDate throws if UpdateTime
                    ' holds DBNull, which ends the loop after the delete has already been issued
                    ' on the transaction.
                    subpasswdcdc.InsSubSystemPassword2(UserContext.JimushoID, _
                                                       KomonsakiID, _
                                                       NullReplace.NStr(dr("SubSystemID")), _
                                                       NullReplace.NStr(dr("Password")), _
                                                       NullReplace.NStr(dr("UserID")), _
                                                       NullReplace.NStr(dr("UserName")), _
                                                       CDate(dr("UpdateTime")), con, trans)
                    dr = Nothing
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' チェックイン処理
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="KomonsakiID">対象宛先</param>
    ''' <remarks></remarks>
    Public Sub CheckIn(ByVal UserContext As UserContextData, _
                       ByVal CheckOutUserID As String, _
                       ByVal KomonsakiID As String, _
                       ByVal IsClientTable As Boolean, _
                       Optional ByVal con As SqlConnection = Nothing, _
                       Optional ByVal trans As SqlTransaction = Nothing)
        Dim MobileDac As New MobileControlDac

        ' The delete is keyed by office and client only; CheckOutUserID plays no part in it, so
        ' the check-out of this client is removed whichever user made it.
        MobileDac.DeleteMobileControl(UserContext.JimushoID, KomonsakiID, con, trans, 0)

        If IsClientTable = False Then
            ' The mobile flag is cleared only when the user has no checked-out clients left.
            ' The count is read on con and trans, so it sees the delete above.
            If MobileDac.MobileCount(UserContext.JimushoID, CheckOutUserID, con, trans, 0) = 0 Then
                Dim uidac As New UserInfoDac
                uidac.SetMobileState(UserContext.JimushoID, CheckOutUserID, False, con, trans, 0)
            End If
        End If


    End Sub

    ''' <summary>
    ''' The flag is looked up for the JimushoID argument rather than UserContext.JimushoID, so a
    ''' user of another office can be queried.
    ''' </summary>
    Public Function IsMobileUser(ByVal UserContext As UserContextData, _
                                ByVal JimushoID As String, _
                                ByVal UserID As String) As Boolean
        Dim userDac As New UserInfoDac
        Return userDac.GetMobileState(JimushoID, UserID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' Every row of the table list is tried against every ID in NaibuIDs, and each table that
    ''' exists appears once in the result with every internal ID that maps to it. kyotsuTableNames
    ''' is always added to together with resultCol, so the two stay index for index, which is why an
    ''' IndexOf into the name list is used as an index into the collection.
    ''' </summary>
    Public Function GetKomonsakiTableList(ByVal UserContext As UserContextData, _
                                   ByVal NaibuIDs() As Integer, ByVal IsTounen As Boolean, _
                                   ByVal con As SqlConnection, _
                                   ByVal trans As SqlTransaction) As KomonsakiTableListCollection
        Dim resultCol As New KomonsakiTableListCollection
        Dim dataDac As New DataListDac

        ' The table list is read on the caller's connection and transaction, whereas ExistTable
        ' and IsTounenNaibuID below are called with Nothing for both.
        Dim listDs As DataSet = dataDac.GetTableList(con, trans, 0)

        ' hash maps each entry of NaibuIDs to its IsTounenNaibuID result. Hashtable.Add throws
        ' ArgumentException if NaibuIDs holds the same ID twice.
        Dim hash As New Hashtable
        Dim mobileDac As New MobileControlDac
        For Each naibuID As Integer In NaibuIDs
            hash.Add(naibuID, mobileDac.IsTounenNaibuID(UserContext.JimushoID, naibuID, Nothing, Nothing))
        Next

        Dim kyotsuTableNames As New ArrayList

        For Each dr As DataRow In listDs.Tables("DataList").Rows
            Dim subsystemID As String = NullReplace.NStr(dr("SubSystemID"))
            Dim tableName As String = NullReplace.NStr(dr("TableName"))
            Dim nendoKbn As Integer = NullReplace.NInt(dr("NendoKbn"))
            ' naibuID is reset for each table row and overwritten for each NaibuIDs entry;
            ' dataVersion is used only in the year-divided branch.
            Dim naibuID As Integer = -1
            Dim dataVersion As Integer = 0

            For Each naibu As Integer In NaibuIDs
                Dim kUtil As New FwkKomonsakiUtilLogic
                ' Context comes from Copy2NewUserContext and has SubSystemID set to the row's
                ' subsystem before GetValidNaibuID uses it; the caller's UserContext is not
                ' assigned to.
                Dim Context As UserContextData = kUtil.Copy2NewUserContext(UserContext)
                Context.SubSystemID = subsystemID

                ' With IsTounen each ID is mapped through GetValidNaibuID, so two inputs can map
                ' to the same ID. For example, inputs 5 and 6 that both map to 5 leave a table
                ' with the single ID 5, because the IndexOf checks below skip an ID already on the
                ' table.
                If IsTounen Then
                    naibuID = kUtil.GetValidNaibuID(Context, naibu)
                Else
                    naibuID = naibu
                End If

                ' Fwk and Cmm tables are listed for every ID, whatever the install state and the
                ' IsTounen flags in hash.
                If subsystemID = "Fwk" Or _
                   subsystemID = "Cmm" Then
                    Dim index As Integer = kyotsuTableNames.IndexOf(tableName)
                    If index = -1 Then
                        ' Existence is tested only while the name is not yet listed. If the table
                        ' does not exist, its name never enters kyotsuTableNames, so ExistTable is
                        ' called again for the next ID.
                        If dataDac.ExistTable(tableName, Nothing, Nothing) Then
                            Dim result As New KomonsakiTableListData
                            result.SubSystemID = subsystemID
                            result.TableName = tableName
                            result.SetNaibuID(naibuID)

                            resultCol.add(result)
                            kyotsuTableNames.Add(tableName)
                        End If
                    Else
                        Dim result As KomonsakiTableListData = resultCol.GetKomonsakiTableListData(index)
                        If result.NaibuIDCollection.IndexOf(naibuID) = -1 Then
                            result.SetNaibuID(naibuID)
                        End If
                    End If
                Else '共通以外
                    Dim systemDac As New SystemControlDac

                    ' For business subsystems with IsTounen set, hash is read with the original
                    ' entry naibu, not the mapped naibuID. For example, hash 5 to True and 6 to
                    ' False lets only ID 5 through. IsInstall is then checked on the caller's
                    ' connection for each row and ID.
                    If (IsTounen = False Or (IsTounen = True And NullReplace.NBool(hash.Item(naibu)))) AndAlso systemDac.IsInstall(UserContext.JimushoID, subsystemID, con, trans) = True Then
                        ' NendoKbn 0 means the listed name is used as it stands; any other value
                        ' appends a data-version number to it.
                        If nendoKbn = 0 Then
                            Dim index As Integer = kyotsuTableNames.IndexOf(tableName)
                            If index = -1 Then
                                If dataDac.ExistTable(tableName, Nothing, Nothing) Then
                                    Dim result As New KomonsakiTableListData
                                    result.SubSystemID = subsystemID
                                    result.TableName = tableName
                                    result.SetNaibuID(naibuID)

                                    resultCol.add(result)
                                    kyotsuTableNames.Add(tableName)
                                End If
                            Else
                                Dim result As KomonsakiTableListData = resultCol.GetKomonsakiTableListData(index)
                                If result.NaibuIDCollection.IndexOf(naibuID) = -1 Then
                                    result.SetNaibuID(naibuID)
                                End If
                            End If
                        Else
                            ' The version is read per ID and subsystem, so different IDs can lead
                            ' to different tables. For example, table T_Abc with version 3 for one
                            ' ID and 4 for another gives separate entries T_Abc3 and T_Abc4, each
                            ' with its own IDs.
                            dataVersion = mobileDac.GetDataVersionOfKomonsaki(UserContext.JimushoID, naibuID, subsystemID, con, trans)
                            Dim dataVersionTableName As String = tableName & dataVersion
                            Dim index As Integer = kyotsuTableNames.IndexOf(dataVersionTableName)
                            If index = -1 Then
                                If dataDac.ExistTable(dataVersionTableName, Nothing, Nothing) Then
                                    Dim result As New KomonsakiTableListData
                                    result.SubSystemID = subsystemID
                                    result.TableName = dataVersionTableName
                                    result.SetNaibuID(naibuID)

                                    resultCol.add(result)
                                    kyotsuTableNames.Add(dataVersionTableName)
                                End If
                            Else
                                Dim result As KomonsakiTableListData = resultCol.GetKomonsakiTableListData(index)
                                If result.NaibuIDCollection.IndexOf(naibuID) = -1 Then
                                    result.SetNaibuID(naibuID)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
        ' Entries appear in the order in which their names first pass the existence check while
        ' walking the table list.
        Return resultCol
    End Function

    ''' <summary>
    ''' 宛先の全共通マスタテーブル一覧を取得<br/>
    ''' 宛先マスタからバージョンアップ（ExistTable）で使用する<br/>
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="con">コネクション</param>
    ''' <param name="trans">トランザクション</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKomonsakiTableList_ALL(ByVal UserContext As UserContextData, _
                                                ByVal con As SqlConnection, _
                                                ByVal trans As SqlTransaction) As KomonsakiTableListCollection
        ' Passing True makes the shared builder read GetTableList.
        Return GetTableList_ALL(UserContext, True, con, trans)
    End Function

    ''' <summary>
    ''' 共通マスタテーブル一覧を取得<br/>
    ''' 共通マスタからバージョンアップ（ExistTable）で使用する<br/>
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="con">コネクション</param>
    ''' <param name="trans">トランザクション</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKyotsuMasterTableList_ALL(ByVal UserContext As UserContextData, _
                                                ByVal con As SqlConnection, _
                                                ByVal trans As SqlTransaction) As KomonsakiTableListCollection
        ' Passing False makes the shared builder read GetTableList_Kyotsu instead.
        Return GetTableList_ALL(UserContext, False, con, trans)
    End Function

    ''' <summary>
    ''' Unlike GetKomonsakiTableList this takes no internal IDs: every entry gets ID 0, Fwk and Cmm
    ''' tables on a fixed list are left out, and a year-divided table is expanded over every data
    ''' version in its subsystem's history rather than the one version of a client.
    ''' </summary>
    Private Function GetTableList_ALL(ByVal UserContext As UserContextData, _
                                      ByVal IsKomonsaki As Boolean, _
                                      ByVal con As SqlConnection, _
                                      ByVal trans As SqlTransaction) As KomonsakiTableListCollection
        Dim resultCol As New KomonsakiTableListCollection
        Dim dataDac As New DataListDac

        Dim listDs As DataSet
        If IsKomonsaki Then
            listDs = dataDac.GetTableList(con, trans, 0)
        Else
            listDs = dataDac.GetTableList_Kyotsu(con, trans, 0)
        End If

        Dim verDac As New VersionControlDac
        Dim systemDac As New SystemControlDac
        Dim mobileDac As New MobileControlDac
        Dim kyotsuTableNames As New ArrayList

        For Each dr As DataRow In listDs.Tables("DataList").Rows
            Dim subsystemID As String = NullReplace.NStr(dr("SubSystemID"))
            Dim tableName As String = NullReplace.NStr(dr("TableName"))
            Dim nendoKbn As Integer = NullReplace.NInt(dr("NendoKbn"))
            Dim naibuID As Integer = 0

            If subsystemID = "Fwk" Or _
               subsystemID = "Cmm" Then
                ' The list is built anew for each Fwk or Cmm row and matched by exact,
                ' case-sensitive name through List.Contains.
                Dim alwaysCopyNotExistTable As List(Of String) = New List(Of String)()
                'Fwk、Cmmはすべて存在しなければコピー
                '通常
                alwaysCopyNotExistTable.Add("M_FwkSaibanList") '採番リスト
                alwaysCopyNotExistTable.Add("T_FwkLoginUser") 'ログインユーザ
                alwaysCopyNotExistTable.Add("T_FwkMobileControl") 'モバイル管理
                alwaysCopyNotExistTable.Add("M_CmmOptionLicenceInfo") 'オプションライセンス
                alwaysCopyNotExistTable.Add("T_FwkFuncPermission") 'フワンクション権限

                'DSS dbをコピーしない
                alwaysCopyNotExistTable.Add("M_FwkUser") 'ユーザーマスタ
                alwaysCopyNotExistTable.AddRange(GetNotDssMasterTableList())

                'オペレータ情報
                alwaysCopyNotExistTable.Add("M_CmmPersonalInfoLogInfo") 'オペレータ情報ログテーブル
                alwaysCopyNotExistTable.Add("M_CmmPersonalInfoLogSaibanList") 'オペレータ情報ログ採番テーブル

                If (alwaysCopyNotExistTable.Contains(tableName)) Then
                    'すべて存在しなければコピー対象のテーブルは対象外
                    Continue For
                End If
                ' Only existence decides for Fwk and Cmm tables not on the list; install state is
                ' not checked for them.
                If dataDac.ExistTable(tableName, Nothing, Nothing) Then
                    Dim result As KomonsakiTableListData = New KomonsakiTableListData()
                    result.SubSystemID = subsystemID
                    result.TableName = tableName
                    result.SetNaibuID(naibuID)
                    resultCol.add(result)
                    kyotsuTableNames.Add(tableName)
                End If
            Else '業務関連
                ' Business subsystems count only when installed for the office, checked on the
                ' caller's connection; otherwise none of their tables are listed.
                If systemDac.IsInstall(UserContext.JimushoID, subsystemID, con, trans) = True Then
                    If nendoKbn = 0 Then
                        If dataDac.ExistTable(tableName, Nothing, Nothing) Then
                            Dim result As KomonsakiTableListData = New KomonsakiTableListData()
                            result.SubSystemID = subsystemID
                            result.TableName = tableName
                            result.SetNaibuID(naibuID)
                            resultCol.add(result)
                            kyotsuTableNames.Add(tableName)
                        End If
                    Else
                        ' Each DataVersion in the history gives a candidate name. For example,
                        ' versions 2 and 3 for T_Abc give T_Abc2 and T_Abc3, and only those that
                        ' exist are added. The history is read again for each table row of the
                        ' subsystem.
                        Dim verDs As DataSet = verDac.GetSubSystemVersionHistory(UserContext.JimushoID, subsystemID)
                        For Each verDr As DataRow In verDs.Tables("VersionControl").Rows
                            Dim dataVersionTableName As String = tableName & NullReplace.NInt(verDr("DataVersion"))

                            If dataDac.ExistTable(dataVersionTableName, Nothing, Nothing) Then
                                Dim result As KomonsakiTableListData = New KomonsakiTableListData()
                                result.SubSystemID = subsystemID
                                result.TableName = dataVersionTableName
                                result.SetNaibuID(naibuID)
                                resultCol.add(result)
                                kyotsuTableNames.Add(dataVersionTableName)
                            End If
                        Next
                    End If 'If nendoKbn = 0 
                End If

            End If
        Next
        Return resultCol
    End Function

    ''' <summary>
    ''' Returns a new list on each call; GetTableList_ALL merges it into its list of names to leave
    ''' out.
    ''' </summary>
    Private Function GetNotDssMasterTableList() As List(Of String)
        Dim result As List(Of String) = New List(Of String)()
        result.Add("M_DssDataCheckSettei")
        result.Add("M_DssDataConvertSettei")
        result.Add("M_DssELtaxBasicInfoFileApproval")
        result.Add("M_DssELtaxKanryoHoukokuSettei")
        result.Add("M_DssELtaxRiyoshaBasicInfo")
        result.Add("M_DssELtaxRiyoshaPassword")
        result.Add("M_DssELtaxRiyoshaZeimokuInfo")
        result.Add("M_DssELtaxSignHistory")
        result.Add("M_DssEtaxJizen")
        result.Add("M_DssEtaxKanryoHoukokuSettei")
        result.Add("M_DssEtaxRiyoshaPassword")
        result.Add("M_DssEtaxShzChukanHistory")
        result.Add("M_DssEtaxSignInfo")
        result.Add("M_DssExclusion")
        result.Add("M_DssMessageboxELtax")
        result.Add("M_DssMessageboxELtaxMeisai")
        result.Add("M_DssMessageboxEtax")
        result.Add("M_DssMessageboxEtaxMeisai")
        result.Add("M_DssMessageboxEtaxMPN")
        result.Add("M_DssNozeishaTsushinInfo")
        result.Add("M_DssRessboxELtax")
        result.Add("M_DssRessboxEtax")
        result.Add("M_DssRessboxEtaxMeisai")
        result.Add("M_DssRirekiJyunbi")
        result.Add("M_DssRirekiJyunbiMeisai")
        result.Add("M_DssRirekiSaiban")
        result.Add("M_DssRirekiSettei")
        result.Add("M_DssRirekiTetsuduki")
        result.Add("M_DssRirekiTetsudukiMeisai")
        result.Add("M_DssSendDataFileUketsukeLinkELtax")
        result.Add("M_DssSendDataFileUketsukeLinkEtax")
        result.Add("M_DssTeikyoIraiRirekiMeisai")
        result.Add("M_DssTeikyoShoninRirekiMeisai")
        result.Add("M_DssTeishutusakiChangeRirekiMeisai")
        result.Add("M_DssUserRireki")
        result.Add("M_DssXmlInfo")
        result.Add("M_DssEtaxTenpu")
        result.Add("M_DssEtaxTenpuJiyo")
        result.Add("M_DssELtaxRiyoTodokedeNew")
        result.Add("M_DssELtaxRiyoTodokedeNewMeisai")
        Return result
    End Function

    ''' <summary>
    ''' 個人番号テーブルのテーブル名称に宛先別データバージョンの番号を付与した
    ''' テーブル名称一覧を宛先マスタから取得する<br/> 
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="con">コネクション</param>
    ''' <param name="trans">トランザクション</param>
    ''' <returns></returns>
    Public Function GetKomonsakiMyNumberTableList(ByVal UserContext As UserContextData, _
                                                  ByVal con As SqlConnection, _
                                                  ByVal trans As SqlTransaction) _
                                                  As KomonsakiTableListCollection
        ' Names come from GetMyNumberTableList and are used as listed, with no data-version number
        ' appended; each existing table is kept once, with ID 0.
        Dim resultCol As New KomonsakiTableListCollection
        Dim dataDac As New DataListDac
        Try
            Dim listDs As DataSet = dataDac.GetMyNumberTableList(con, trans)
            Dim kyotsuTableNames As New ArrayList

            For Each dr As DataRow In listDs.Tables("DataList").Rows
                Dim subsystemID As String = NullReplace.NStr(dr("SubSystemID"))
                Dim tableName As String = NullReplace.NStr(dr("TableName"))

                ' A name already taken is skipped, so a repeated row gives one entry. A name whose
                ' table does not exist is checked again if it recurs, and that check uses the
                ' caller's con and trans.
                Dim index As Integer = kyotsuTableNames.IndexOf(tableName)
                If index = -1 Then
                    If dataDac.ExistMynumberTable(tableName, con, trans) Then
                        Dim result As New KomonsakiTableListData
                        result.SubSystemID = subsystemID
                        result.TableName = tableName
                        result.SetNaibuID(0)
                        resultCol.add(result)
                        kyotsuTableNames.Add(tableName)
                    End If
                End If
            Next
            Return resultCol
        Catch ex As Exception
            Throw ex
        Finally
            dataDac = Nothing
        End Try
    End Function

    ''' <summary>
    ''' 個人番号テーブルのテーブル名称に宛先別データバージョンの番号は考慮せず全部取得する<br/>
    ''' バージョンアップ等で使用する<br/>
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="con">コネクション</param>
    ''' <param name="trans">トランザクション</param>
    ''' <returns></returns>
    Public Function GetKomonsakiMyNumberTableList_ALL(ByVal UserContext As UserContextData, _
                                                      ByVal con As SqlConnection, _
                                                      ByVal trans As SqlTransaction, _
                                                      ByVal IsKomonsaki As Boolean) As KomonsakiTableListCollection
        ' Works like GetKomonsakiMyNumberTableList, except that IsKomonsaki chooses between the
        ' client list and GetMyNumberTableList_Kyotsu, and ExistMynumberTable runs with Nothing
        ' instead of the caller's connection and transaction.
        Dim resultCol As New KomonsakiTableListCollection
        Dim dataDac As New DataListDac
        Try
            Dim listDs As DataSet
            If IsKomonsaki Then
                listDs = dataDac.GetMyNumberTableList(con, trans)
            Else
                listDs = dataDac.GetMyNumberTableList_Kyotsu(con, trans)
            End If
            Dim kyotsuTableNames As New ArrayList

            For Each dr As DataRow In listDs.Tables("DataList").Rows
                Dim subsystemID As String = NullReplace.NStr(dr("SubSystemID"))
                Dim tableName As String = NullReplace.NStr(dr("TableName"))

                Dim index As Integer = kyotsuTableNames.IndexOf(tableName)
                If index = -1 Then
                    If dataDac.ExistMynumberTable(tableName, Nothing, Nothing) Then
                        Dim result As New KomonsakiTableListData
                        result.SubSystemID = subsystemID
                        result.TableName = tableName
                        result.SetNaibuID(0)
                        resultCol.add(result)
                        kyotsuTableNames.Add(tableName)
                    End If
                End If
            Next
            Return resultCol
        Catch ex As Exception
            Throw ex
        Finally
            dataDac = Nothing
        End Try
    End Function

#End Region

End Class
