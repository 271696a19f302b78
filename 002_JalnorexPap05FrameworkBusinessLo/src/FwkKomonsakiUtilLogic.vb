' Resolves which NaibuID a subsystem should work on, decides whether Komonsaki data must be
' converted to another data version and runs that conversion, clones and refills UserContextData,
' carries a KomonsakiID change or deletion across tables, folders and dynamically loaded
' assemblies, and builds Zeirishi and Jimusho display names. Each method creates its own
' KomonsakiUtilDac or other DAC and the class keeps no fields, so all state travels in
' UserContextData and, where offered, an SqlConnection and SqlTransaction pair. Several methods
' walk back through a chain of NaibuIDs via GetZennenNaibuID. They stop on the data-existence
' check, a DBNull link or a missing Nendo row, and throw when an ID links to itself. Methods that
' accept a connection and transaction release only what they created themselves; methods that open
' their own either commit at the end or roll back in Finally.
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' The class has no fields, and every call builds the DAC objects it needs, so an instance can be
''' created per use. The Shared name-building functions near the end need no instance at all.
''' </summary>
Public Class FwkKomonsakiUtilLogic
    Inherits BusinessLogicBase

    ''' <summary>
    ''' 処理区分情報の取得
    ''' </summary>
    ''' <param name="user"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function ShoriKbnInfo(ByVal user As UserContextData) As ShoriKbnCollection
        ' Reads the ShoriKbn collection for the context's Komonsaki.NaibuID and nothing else from
        ' the context. GetLastNaibuID relies on this: it passes a context whose only set value is
        ' Komonsaki.NaibuID.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        Dim ShoriKbnList As ShoriKbnCollection = KomonsakiUtilDac.GetShoriKbn(user.Komonsaki.NaibuID)

        Return ShoriKbnList

    End Function

    ''' <summary>
    ''' 処理区分情報の取得(顧問先選択画面で使用)
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="komons"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function ShoriKbnInfoList(ByVal user As UserContextData, ByVal komons As KomonsakiSelectCollection) As ShoriKbnCollection()
        ' The whole selection collection goes to the DAC in one call, and its array is returned
        ' unchanged. The user argument is not used.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        Dim ShoriKbComp As ShoriKbnCollection() = KomonsakiUtilDac.GetShoriKbnList(komons)

        Return ShoriKbComp

    End Function

    ''' <summary>
    ''' 処理対象サブシステムの顧問先情報取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetSubSystemKomonDataInfo(ByVal user As UserContextData) As SubSystemKomonSearchData
        ' The three reads must run in this order. First the NaibuID is resolved by
        ' GetValidNaibuID. Then the data version is read for that resolved ID rather than the one
        ' in the context. Last, the Komonsaki data is fetched for that ID and version. Reversing
        ' the first two steps would pair the resolved ID with the version of the originally
        ' selected ID.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim NaibuID As Integer
        Dim DataVersion As Integer

        ' GetValidNaibuID opens its own connection and rolls back its own transaction, so this
        ' lookup never joins a caller's transaction.
        NaibuID = GetValidNaibuID(user, user.Komonsaki.NaibuID)
        DataVersion = KomonsakiUtilDac.GetSubSystemDataVersion(user.JimushoID, NaibuID, user.SubSystemID, Nothing, Nothing)

        Dim SubSystemKomon As SubSystemKomonSearchData = KomonsakiUtilDac.GetSubSystemKomonData(user.JimushoID, NaibuID, user.SubSystemID, _
                                                                                                DataVersion, Nothing, Nothing)

        Return SubSystemKomon

    End Function

    ''' <summary>
    ''' 処理対象サブシステムの顧問先情報取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>転送元で転送先の内部ID等を取得し第二引数の接続子を子移行処理で利用することがある。</remarks>
    ''' <history>
    ''' </history>
    Public Function GetSubSystemKomonDataInfoUsingTransfer(ByVal user As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As SubSystemKomonSearchData
        ' Unlike GetSubSystemKomonDataInfo, the context's NaibuID is used as it stands, with no
        ' walk-back. Both DAC reads share the caller's connection and transaction, so they see
        ' rows that the same transaction has already written but not yet committed.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim NaibuID As Integer
        Dim DataVersion As Integer

        NaibuID = user.Komonsaki.NaibuID
        DataVersion = KomonsakiUtilDac.GetSubSystemDataVersion(user.JimushoID, NaibuID, user.SubSystemID, con, tran)

        Dim SubSystemKomon As SubSystemKomonSearchData = KomonsakiUtilDac.GetSubSystemKomonData(user.JimushoID, NaibuID, user.SubSystemID, DataVersion, _
                                                                                      con, tran)
        Return SubSystemKomon
    End Function

    ''' <summary>
    ''' 処理対象サブシステムの顧問先情報取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetSubSystemKomonDataInfoUsingTransferWithGetValid(ByVal user As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As SubSystemKomonSearchData
        ' Same as GetSubSystemKomonDataInfoUsingTransfer, except that the NaibuID is first walked
        ' back by GetValidNaibuIDUsingTransfer2 on the same connection and transaction. The
        ' version and the data are then read for the resolved ID.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim NaibuID As Integer
        Dim DataVersion As Integer

        NaibuID = GetValidNaibuIDUsingTransfer2(user, user.Komonsaki.NaibuID, con, tran)
        DataVersion = KomonsakiUtilDac.GetSubSystemDataVersion(user.JimushoID, NaibuID, user.SubSystemID, con, tran)

        Dim SubSystemKomon As SubSystemKomonSearchData = KomonsakiUtilDac.GetSubSystemKomonData(user.JimushoID, NaibuID, user.SubSystemID, DataVersion, _
                                                                                                con, tran)

        Return SubSystemKomon
    End Function

    ''' <summary>
    ''' 処理対象サブシステムの有効内部ID取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetValidNaibuID(ByVal UserContext As UserContextData, ByVal SelectedNaibuID As Integer) As Integer
        ' Starts at SelectedNaibuID and walks back through previous-year NaibuIDs for the
        ' context's subsystem, returning the ID to use. The walk ends on the current ID when the
        ' subsystem is in use and HasKomonsakiData returns False, when the previous-year link is
        ' DBNull, or when the previous ID has no Nendo row. Example: 30 is in use and
        ' HasKomonsakiData(30) is True; GetZennenNaibuID(30) gives 20, which has Nendo rows, so
        ' the loop moves to 20. HasKomonsakiData(20) is False, so 20 is returned.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim Con As SqlConnection
        Dim Trans As SqlTransaction
        Dim NowNaibuID As Integer
        Dim NengetsuDate As DataSet
        Dim UseFlg As Boolean

        NowNaibuID = 0      '現在の内部ID

        ' The outer Try covers creating and opening the connection, and the inner Try covers the
        ' lookups, so the two wrap unexpected errors with different messages. A Pap05Exception
        ' passes through both unchanged.
        Try
            Con = Connection.Create("Pap05DB")
            Con.Open()
            ' The transaction is used only for reads. Once begun, it is rolled back in Finally on
            ' every path, including the early Returns inside the loop, so nothing here is
            ' committed.
            Trans = Con.BeginTransaction
            Try

                ' An ID that does not use the subsystem is returned at once, without any
                ' walk-back. This ShoriKbn read is a separate DAC call that does not take Con and
                ' Trans.
                UseFlg = KomonsakiUtilDac.GetShoriKbn(SelectedNaibuID).GetShoriKbnData(UserContext.SubSystemID).SubSystemUseFlg

                If UseFlg = False Then
                    Return SelectedNaibuID
                End If

                NowNaibuID = SelectedNaibuID

                ' With no Nendo row for the selected ID there is nothing to walk back from, so the
                ' selected ID is returned.
                NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(Con, Trans, _
                                UserContext.JimushoID, SelectedNaibuID, UserContext.SubSystemID)

                If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                    Return NowNaibuID
                End If

                Do
                    ' The use flag is re-read for each ID in the chain. The existence check
                    ' applies only when the subsystem is in use for that ID, so IDs that do not
                    ' use it are passed over toward the previous year.
                    UseFlg = KomonsakiUtilDac.GetShoriKbn(NowNaibuID).GetShoriKbnData(UserContext.SubSystemID).SubSystemUseFlg
                    Dim DataResult As Object
                    Dim ZennenNaibuID As Integer

                    If UseFlg = True Then
                        ' HasKomonsakiData returns the negation of
                        ' KomonsakiUtilDac.IsExistKomonsakiData. The loop therefore stops here
                        ' when the DAC's existence check reports True for NowNaibuID.
                        If Not HasKomonsakiData(UserContext, NowNaibuID, UserContext.SubSystemID) Then
                            Exit Do
                        End If
                    End If

                    ' GetZennenNaibuID returns an Object, so a missing link arrives as
                    ' DBNull.Value. That ends the walk, and the current ID is returned after
                    ' Finally runs.
                    DataResult = KomonsakiUtilDac.GetZennenNaibuID(Con, Trans, UserContext.JimushoID, NowNaibuID)
                    If DataResult Is DBNull.Value Then
                        Exit Do
                    End If

                    ZennenNaibuID = CInt(DataResult)

                    ' An ID that names itself as its own previous year would make this loop repeat
                    ' forever. It is reported as a Pap05DBException whose inner exception carries
                    ' the ID.
                    If ZennenNaibuID = NowNaibuID Then
                        Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException( _
                            "有効な顧問先が取得出来ませんでした。", _
                            New System.Exception("顧問先情報で内部IDと前年度内部IDが一致しています。内部ID = " & CStr(ZennenNaibuID)) _
                        )
                    End If

                    ' Before stepping back, the previous ID must have a Nendo row for the
                    ' subsystem. If it has none, the walk ends on the current ID rather than
                    ' moving to an ID without that subsystem's year data.
                    NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(Con, Trans, UserContext.JimushoID, ZennenNaibuID, UserContext.SubSystemID)
                    If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                        Return NowNaibuID
                    End If

                    ' Equal to ZennenNaibuID; the next pass re-runs the use-flag and existence
                    ' checks for this ID.
                    NowNaibuID = CInt(DataResult)

                Loop

            Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
                Throw ex
            Catch ex As Exception
                ' Any non-Pap05 error, including DAC failures inside the loop, becomes a
                ' Pap05DBException with the original error kept as the inner exception.
                Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な顧問先が取得出来ませんでした。", ex)
            End Try
        Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
            Throw ex
        Catch ex As Exception
            Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
        Finally
            ' Trans is Nothing only if creating, opening or beginning failed. Rollback and Close
            ' also run after a Return inside the Try block, because Finally executes before the
            ' method actually returns.
            If Trans IsNot Nothing Then Trans.Rollback()
            If Con IsNot Nothing Then Con.Close()
        End Try

        Return NowNaibuID

    End Function


    ''' <summary>
    ''' 処理対象サブシステムの有効内部ID取得 使用フラグチェックなし
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetValidNaibuIDWithoutUseFlg(ByVal UserContext As UserContextData, ByVal SelectedNaibuID As Integer) As Integer
        ' Same walk as GetValidNaibuID but with no use-flag checks. The selected ID is never
        ' returned early because the subsystem is unused, and the existence check applies to every
        ' ID in the chain. It still opens its own connection and rolls its read-only transaction
        ' back in Finally.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim Con As SqlConnection
        Dim Trans As SqlTransaction
        Dim NowNaibuID As Integer
        Dim NengetsuDate As DataSet

        NowNaibuID = 0      '現在の内部ID

        Try
            Con = Connection.Create("Pap05DB")
            Con.Open()
            Trans = Con.BeginTransaction
            Try
                NowNaibuID = SelectedNaibuID

                NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(Con, Trans, _
                                UserContext.JimushoID, SelectedNaibuID, UserContext.SubSystemID)

                If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                    Return NowNaibuID
                End If

                Do
                    Dim DataResult As Object
                    Dim ZennenNaibuID As Integer

                    ' Stops at the first ID for which HasKomonsakiData is False, that is, where
                    ' the DAC's existence check reported True.
                    If HasKomonsakiData(UserContext, NowNaibuID, UserContext.SubSystemID) = False Then
                        Exit Do
                    End If

                    DataResult = KomonsakiUtilDac.GetZennenNaibuID(Con, Trans, UserContext.JimushoID, NowNaibuID)
                    If DataResult Is DBNull.Value Then
                        Exit Do
                    End If

                    ZennenNaibuID = CInt(DataResult)

                    If ZennenNaibuID = NowNaibuID Then
                        Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException( _
                            "有効な顧問先が取得出来ませんでした。", _
                            New System.Exception("顧問先情報で内部IDと前年度内部IDが一致しています。内部ID = " & CStr(ZennenNaibuID)) _
                        )
                    End If

                    ' Same guard as in GetValidNaibuID: the walk may only move to an ID that has a
                    ' Nendo row for the subsystem.
                    NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(Con, Trans, UserContext.JimushoID, ZennenNaibuID, UserContext.SubSystemID)
                    If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                        Return NowNaibuID
                    End If

                    NowNaibuID = CInt(DataResult)

                Loop

            Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
                Throw ex
            Catch ex As Exception
                Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な顧問先が取得出来ませんでした。", ex)
            End Try
        Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
            Throw ex
        Catch ex As Exception
            Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
        Finally
            If Trans IsNot Nothing Then Trans.Rollback()
            If Con IsNot Nothing Then Con.Close()
        End Try

        Return NowNaibuID

    End Function

    ''' <summary>
    ''' 処理対象サブシステムの有効内部ID取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>転送元で転送先の内部ID等を取得し第二引数の接続子を子移行処理で利用することがある。</remarks>
    ''' <history>
    ''' </history>
    Public Function GetValidNaibuIDUsingTransfer(ByVal UserContext As UserContextData, ByVal SelectedNaibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Walk-back that can run inside a caller's connection and transaction. Unlike
        ' GetValidNaibuID, it checks for a Nendo row only on the selected ID, not on each previous
        ' ID. It uses HasKomonsakiDataUsingTransfer so that the version lookup and existence check
        ' share the connection. Example: 30 has a Nendo row and the check for 30 is True; the
        ' previous ID is 20 and the check for 20 is False, so 20 is returned even if 20 has no
        ' Nendo row.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim DbCon As SqlConnection       'でーたばえいすおーぷん用コネクション
        Dim Trans As SqlTransaction
        Dim NowNaibuID As Integer
        Dim NengetsuDate As DataSet

        NowNaibuID = 0      '現在の内部ID

        Try
            'コネクション＆トランザクション設定
            If (con Is Nothing) = True Then
                DbCon = Connection.Create("Pap05DB")
                DbCon.Open()
            Else
                DbCon = con
            End If
            If (tran Is Nothing) = True Then
                Trans = DbCon.BeginTransaction
            Else
                Trans = tran
            End If

            Try

                NowNaibuID = SelectedNaibuID

                NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(DbCon, Trans, _
                                UserContext.JimushoID, SelectedNaibuID, UserContext.SubSystemID)

                If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                    Return NowNaibuID
                End If

                Do

                    ' Stops on the first ID for which the check is False. There is no use-flag
                    ' test in this variant.
                    If HasKomonsakiDataUsingTransfer(DbCon, Trans, UserContext, NowNaibuID, UserContext.SubSystemID) = False Then
                        Exit Do
                    End If

                    Dim DataResult As Object
                    Dim ZennenNaibuID As Integer

                    DataResult = KomonsakiUtilDac.GetZennenNaibuID(DbCon, Trans, UserContext.JimushoID, NowNaibuID)
                    If DataResult Is DBNull.Value Then
                        Exit Do
                    End If

                    ZennenNaibuID = CInt(DataResult)
                    If ZennenNaibuID = NowNaibuID Then
                        Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException( _
                            "有効な顧問先が取得出来ませんでした。", _
                            New System.Exception("顧問先情報で内部IDと前年度内部IDが一致しています。内部ID = " & CStr(ZennenNaibuID)) _
                        )
                    End If

                    ' Moves to the previous ID without checking that it has a Nendo row, unlike
                    ' GetValidNaibuID and GetValidNaibuIDWithoutUseFlg.
                    NowNaibuID = CInt(DataResult)

                Loop

            Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
                Throw ex
            Catch ex As Exception
                Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
            End Try
        Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
            Throw ex
        Catch ex As Exception
            Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
        Finally
            ' Only resources created here are released: a caller's transaction is neither rolled
            ' back nor committed, and a caller's connection stays open. When the caller passes a
            ' connection but no transaction, the transaction begun here on that connection is
            ' rolled back, leaving the caller's connection open.
            If (tran Is Nothing) = True Then
                If Trans IsNot Nothing Then Trans.Rollback()
            End If
            If (con Is Nothing) = True Then
                If DbCon IsNot Nothing Then DbCon.Close()
            End If
        End Try

        Return NowNaibuID

    End Function

    ''' <summary>
    ''' 事務所全体の顧問先リストを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetKomonsakiList(ByVal UserContext As UserContextData) As DataSet
        ' Only JimushoID is taken from the context, so the list is not narrowed to the selected
        ' Komonsaki or subsystem.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim ds As DataSet = KomonsakiUtilDac.GetKomonsakiList(UserContext.JimushoID, Nothing, Nothing, 0)

        Return ds

    End Function

    ''' <summary>
    ''' 処理区分情報の最終更新タイムスタンプを更新する
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="naibuID"></param>
    ''' <param name="systemID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function SetShoriKbnLastUpdateTime(ByVal user As UserContextData, ByVal naibuID As Integer, ByVal systemID As String) As Integer
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        ' Returns the DAC's integer result as is. The DAC receives the whole context plus the
        ' explicit naibuID and systemID, so these need not match the context's selected Komonsaki
        ' or subsystem.
        Dim ret As Integer = KomonsakiUtilDac.SetShoriKbnLastUpdateTime(user, naibuID, systemID)

        Return ret

    End Function

    ''' <summary>
    ''' 顧問先データの有無を確認する
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="naibuID"></param>
    ''' <param name="systemID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function HasKomonsakiData(ByVal user As UserContextData, ByVal naibuID As Integer, ByVal systemID As String) As Boolean
        ' Returns True exactly when KomonsakiUtilDac.IsExistKomonsakiData returns False for the
        ' chosen tables, which is why the walk-back loops stop when this returns False. For
        ' systemID fwk, compared case-insensitively, the table list comes from
        ' DataListLogic.GetDataList. For any other subsystem it is a one-element array holding the
        ' basic table name for that NaibuID's data version.
        Dim KomonsakiUtilDac As KomonsakiUtilDac
        Dim DataVersion As Integer

        Dim datal As New DataListLogic
        KomonsakiUtilDac = New KomonsakiUtilDac
        Dim Basictablename(0) As String
        Dim tblname As String()
        If systemID.ToLower = "fwk" Then
            tblname = datal.GetDataList(user, systemID, 0, "2")
        Else
            ' The version is read for the NaibuID being checked, not the context's own ID. Each ID
            ' in a walk-back chain is therefore checked against the table of its own version.
            DataVersion = KomonsakiUtilDac.GetSubSystemDataVersion(user.JimushoID, naibuID, systemID, Nothing, Nothing)
            Basictablename(0) = SubSystemUtil.GetBasicTableName(systemID, DataVersion)
            tblname = Basictablename
        End If
        Dim ret As Boolean = KomonsakiUtilDac.IsExistKomonsakiData(tblname, user.JimushoID, naibuID, Nothing, Nothing)

        Return (ret = False)

    End Function

    ''' <summary>
    ''' 顧問先データの有無を確認する(データバージョン指定)'
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="naibuID"></param>
    ''' <param name="systemID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function HasKomonsakiData2(ByVal user As UserContextData, ByVal naibuID As Integer, ByVal systemID As String, ByVal DataVersion As Integer) As Boolean

        ' Overload without a caller connection. Its result means the same as in HasKomonsakiData:
        ' True when IsExistKomonsakiData returns False.
        Return HasKomonsakiData2WithConnection(user, naibuID, systemID, DataVersion, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' 顧問先データの有無を確認する(データバージョン指定)'
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="naibuID"></param>
    ''' <param name="systemID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function HasKomonsakiData2WithConnection(ByVal user As UserContextData, ByVal naibuID As Integer, ByVal systemID As String, ByVal DataVersion As Integer,
                                                    ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Boolean

        ' Differs from HasKomonsakiData in two ways. It takes the data version from the caller
        ' instead of querying it; GetSubSystemUserContextbyJigyoNendoisMatch2 already holds that
        ' version from ShoriKbn. It also passes the caller's connection and transaction to the
        ' existence check.
        Dim KomonsakiUtilDac As KomonsakiUtilDac

        Dim datal As New DataListLogic
        KomonsakiUtilDac = New KomonsakiUtilDac
        Dim Basictablename(0) As String
        Dim tblname As String()
        If systemID.ToLower = "fwk" Then
            tblname = datal.GetDataList(user, systemID, 0, "2")
        Else
            Basictablename(0) = SubSystemUtil.GetBasicTableName(systemID, DataVersion)
            tblname = Basictablename
        End If
        Dim ret As Boolean = KomonsakiUtilDac.IsExistKomonsakiData(tblname, user.JimushoID, naibuID, con, tran)

        Return (ret = False)

    End Function

    ''' <summary>
    ''' 顧問先データの有無を確認する(移行用)'
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="naibuID"></param>
    ''' <param name="systemID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function HasKomonsakiDataUsingTransfer(ByVal connect As SqlConnection, ByVal trans As SqlTransaction, ByVal user As UserContextData, _
                                                ByVal naibuID As Integer, ByVal systemID As String) As Boolean
        ' Same rule as HasKomonsakiData, but the version lookup and the existence check both use
        ' the given connection and transaction. This lets the walk-back methods see rows their
        ' caller has written in an open transaction. For fwk, the table list still comes from
        ' DataListLogic without that connection.
        Dim KomonsakiUtilDac As KomonsakiUtilDac
        Dim DataVersion As Integer

        Dim datal As New DataListLogic
        KomonsakiUtilDac = New KomonsakiUtilDac
        Dim Basictablename(0) As String
        Dim tblname As String()
        If systemID.ToLower = "fwk" Then
            tblname = datal.GetDataList(user, systemID, 0, "2")
        Else
            DataVersion = KomonsakiUtilDac.GetSubSystemDataVersion(user.JimushoID, naibuID, systemID, connect, trans)
            Basictablename(0) = SubSystemUtil.GetBasicTableName(systemID, DataVersion)
            tblname = Basictablename
        End If
        Dim ret As Boolean = KomonsakiUtilDac.IsExistKomonsakiData(tblname, user.JimushoID, naibuID, connect, trans)

        Return (ret = False)

    End Function

    ''' <summary>
    ''' データのコンバートをする必要があるか確認する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="KomonsakiID">顧問先ID</param>
    ''' <param name="NaibuID">内部ID</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <param name="IsCheckParent">直前変換の際チェックする場合はTrue。直前変換のチェックを行わない場合はFalse</param>
    ''' <returns>コンバートを行う必要があるバージョン(ない場合は0を返す)</returns>
    ''' <remarks>前提として直前の変換先は分からないが現在の顧問先の事業年度以前にコンバートされるということを前提とする。</remarks>
    ''' <history>
    ''' </history>
    Public Function IsDataConvert(ByVal UserContext As UserContextData, _
                                  ByVal KomonsakiID As String, _
                                  ByVal NaibuID As Integer, _
                                  ByVal SubSystemID As String, _
                                  ByVal IsCheckParent As Boolean) As Integer
        ' Returns ToDataVersion, the highest data version defined for the subsystem, only if every
        ' check passes; otherwise 0. The conversion info needs at least two rows. Row 0 needs a
        ' FromJigyoNendo not earlier than the Komonsaki's latest JigyoNendo and a NaibuID equal to
        ' NaibuID. It must not already be at ToDataVersion, and when IsCheckParent is True its
        ' ParentKbn must be set. Finally, rows 0 and 1 must both give False from HasKomonsakiData.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        Dim ToDataVersion As Integer
        Dim CurrentJigyoNendo As Date
        Dim DataConvertInfo As DataSet

        ToDataVersion = KomonsakiUtilDac.GetMaxDataVersion( _
            UserContext.JimushoID, SubSystemID)

        CurrentJigyoNendo = KomonsakiUtilDac.GetSubSystemMaxJigyoNendo( _
            UserContext.JimushoID, SubSystemID, KomonsakiID)

        DataConvertInfo = _
            KomonsakiUtilDac.GetDataConvertInfo( _
                UserContext.JimushoID, SubSystemID, KomonsakiID)

        Dim ListCount As Integer
        ListCount = DataConvertInfo.Tables(0).Rows.Count
        ' With fewer than two rows there is no pair of NaibuIDs to compare, so no conversion is
        ' reported. The loop further down reads rows 0 and 1 directly and relies on this guard.
        If ListCount < 2 Then
            Return 0
        End If

        With DataConvertInfo.Tables(0).Rows(0)

            If .Item("FromJigyoNendo") Is DBNull.Value Then
                Return 0
            End If

            ' Example: CurrentJigyoNendo is 2021-04-01 and row 0 has FromJigyoNendo 2020-04-01, so
            ' 0 is returned. Matching dates but a row NaibuID different from the argument also
            ' return 0. The Or operator evaluates both sides, so the NaibuID column is read even
            ' when the date test has already decided the result.
            If (Convert.ToDateTime(.Item("FromJigyoNendo")) < CurrentJigyoNendo) Or _
                (NullReplace.NInt(.Item("NaibuID")) <> NaibuID) Then
                Return 0
            End If

            ' Row 0 is already at the newest version, so there is nothing to convert.
            If NullReplace.NInt(.Item("DataVersion")) = ToDataVersion Then
                Return 0
            End If

            ' When IsCheckParent is False, the ParentKbn column is ignored entirely.
            If (IsCheckParent = True) And (NullReplace.NBool(.Item("ParentKbn")) = False) Then
                Return 0
            End If
        End With


        ' 化ける可能性がある顧問先情報が無いかチェックする
        Dim I As Integer
        ' Only rows 0 and 1 are examined. A True from HasKomonsakiData for either ID, meaning the
        ' DAC's existence check reported no data for it, cancels the conversion.
        For I = 0 To 1
            With DataConvertInfo.Tables(0).Rows(I)
                If HasKomonsakiData(UserContext, NullReplace.NInt(.Item("NaibuID")), _
                   SubSystemID) Then

                    Return 0
                End If

            End With
        Next

        Return ToDataVersion
    End Function

    ''' <summary>
    ''' データのコンバートをする必要があるか確認する(EPAP4用)
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="NaibuID">内部ID</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <returns>コンバートを行う必要があるバージョン(必要がない場合は0を返す)</returns>
    Public Function IsDataConvert2(ByVal UserContext As UserContextData, _
                                  ByVal NaibuID As Integer, _
                                  ByVal SubSystemID As String) As Integer
        ' Returns the data version this NaibuID should be converted to, or 0. The target is the
        ' last DataVersion in the version-control list whose ConvertJudgeDate is on or before the
        ' Komonsaki's judge date. HTS compares whole dates and other subsystems compare years
        ' only, and rows with a DBNull judge date adjust the choice. It returns 0 when no such
        ' version exists or the current version is already at or past it. Any exception is
        ' rethrown as Pap05Exception.
        Try
            'コンバートする必要あり：-1,必要なし：0、　バージョンアップした後のデータバージョンを返す
            Dim retval As Integer = -1             'デフォルトは必要あり
            Dim KomonsakiUtilDac As New KomonsakiUtilDac
            Dim ds As DataSet

            Dim dtNextConvert As Date
            'コンバートに係るデータを取得する
            ds = KomonsakiUtilDac.GetDataConvertKomonsakiInfo(UserContext.JimushoID, NaibuID, SubSystemID)
            ' No conversion info row for this NaibuID means there is nothing to convert.
            If ds.Tables(0).Rows.Count < 1 Then
                retval = 0
                Return retval
            End If
            Dim CurrentVersion As Integer           '対象顧問先のデータバージョン
            CurrentVersion = NullReplace.NInt(ds.Tables(0).Rows(0)("DataVersion"))
            'コンバートの判定日を取得する為、サブシステムごとの判定事業年度を取得する
            If SubSystemID.ToUpper = "HTS" Then
                dtNextConvert = CDate(ds.Tables(0).Rows(0)("ToJigyoNendo"))
            Else
                dtNextConvert = CDate(ds.Tables(0).Rows(0)("FromJigyoNendo"))
            End If
            '事業年度の情報を取得し判定を行う
            ds = KomonsakiUtilDac.GetVersionControlInfo(UserContext.JimushoID, SubSystemID)

            Dim lstIDPos As Integer                '直前にコンバートされる事業年度発生場所
            Dim maxIDPos As Boolean             '無条件にコンバートされる事業年度発生場所
            Dim I As Integer
            ' With no version-control rows there is no version to move to.
            If ds.Tables(0).Rows.Count < 1 Then
                retval = 0
                Return retval
            End If
            ' lstIDPos holds a DataVersion value, with -1 meaning none found. maxIDPos is a flag
            ' set by a row whose ConvertJudgeDate is DBNull and cleared once a later row's judge
            ' date falls after dtNextConvert.
            lstIDPos = -1
            maxIDPos = False
            For I = 0 To ds.Tables(0).Rows.Count - 1
                ' For KKT and KOJ, the version-2006 row gets a fixed judge date in the in-memory
                ' table only; nothing is written back to the database.
                If (SubSystemID.ToUpper = "KKT") Or (SubSystemID.ToUpper = "KOJ") Then
                    If NullReplace.NInt(ds.Tables(0).Rows(I)("DataVersion")) = 2006 Then
                        ds.Tables(0).Rows(I)("ConvertJudgeDate") = "2006/01/01 0:00:00"
                    End If

                End If

                ' A DBNull judge date does not change lstIDPos; it only sets maxIDPos, so that the
                ' next row dated after dtNextConvert takes the version of the row just before it.
                ' The flag can only be True after at least one earlier row, so Rows(I - 1) is
                ' always a valid index.
                If ds.Tables(0).Rows(I)("ConvertJudgeDate") Is DBNull.Value Then
                    maxIDPos = True
                ElseIf SubSystemID.ToUpper = "HTS" Then
                    ' HTS compares full dates. Example with dtNextConvert 2021-03-31 and rows
                    ' v2019 (2019-01-01), v2020 (2020-01-01), v2021 (2021-06-01): lstIDPos becomes
                    ' 2019, then 2020. The v2021 row is skipped because its date is later and no
                    ' DBNull row came before it, so 2020 is the target.
                    If CType(ds.Tables(0).Rows(I)("ConvertJudgeDate"), Date) > dtNextConvert _
                        And maxIDPos = True Then
                        lstIDPos = NullReplace.NInt( _
                            ds.Tables(0).Rows(I - 1)("DataVersion"))
                        maxIDPos = False
                    ElseIf CType(ds.Tables(0).Rows(I)("ConvertJudgeDate"), Date) <= dtNextConvert Then
                        lstIDPos = NullReplace.NInt( _
                            ds.Tables(0).Rows(I)("DataVersion"))
                    End If
                ElseIf CDate(ds.Tables(0).Rows(I)("ConvertJudgeDate")).Year > dtNextConvert.Year _
                    And maxIDPos = True Then
                    lstIDPos = NullReplace.NInt( _
                        ds.Tables(0).Rows(I - 1)("DataVersion"))
                    maxIDPos = False
                ElseIf CDate(ds.Tables(0).Rows(I)("ConvertJudgeDate")).Year <= dtNextConvert.Year Then
                    lstIDPos = NullReplace.NInt( _
                        ds.Tables(0).Rows(I)("DataVersion"))
                End If
            Next

            ' Example: with target 2020, CurrentVersion 2019 returns 2020, while CurrentVersion
            ' 2020 or later returns 0.
            If lstIDPos = -1 Then
                retval = 0
            Else
                If CurrentVersion >= lstIDPos Then
                    'すでに一度コンバートされており、現在のバージョンでは再度コンバートする必要はない場合
                    retval = 0
                Else
                    retval = lstIDPos
                End If
            End If
            Return retval
        Catch ex As Exception
            ' Every exception in this method, such as a CDate of DBNull or a missing column,
            ' surfaces as a Pap05Exception that wraps the original.
            Throw New Jalnorex.Pap05.Framework.Library.Pap05Exception("環境が不正です。", ex)
        End Try
    End Function

    ''' <summary>
    ''' 顧問先IDを取得する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="NaibuID">内部ID</param>
    ''' <returns>顧問先ID</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetKomonsakiID(ByVal UserContext As UserContextData, _
                                   ByVal NaibuID As Integer) As String
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        ' Looks up the KomonsakiID from JimushoID and NaibuID. IsTounen makes the same DAC call
        ' before reading the Tounen information.
        Return KomonsakiUtilDac.GetKomonsakiID(UserContext.JimushoID, NaibuID, Nothing, Nothing, 0)

    End Function

    ''' <summary>
    ''' 特殊なケースで登録されている補助簿を引き出す
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <returns>補助簿情報</returns>
    ''' <remarks>
    ''' 一つしか取得できないため、全てのケースに適応できるとは言えない
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Function GetChildUserContext(ByVal UserContext As UserContextData) As UserContextData()
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        ' Returns the DAC's array of child contexts unchanged; only the parent context is passed
        ' in.
        Return KomonsakiUtilDac.GetChildUserContext(UserContext)

    End Function

    ''' <summary>
    ''' 指定したサブシステムの前年度の内部IDを取得する(新バージョン)
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="NaibuID">前年度を調査したい内部ID</param>
    ''' <param name="SubSystemID">サブシステム</param>
    ''' <returns>処理対象の前年度用ユーザコンテキスト</returns>
    ''' <remarks>
    ''' クローンコピーは今のところ考慮しません。対象となるものは、前年度のデータです。(前年度が複数存在する可能性があるため)
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Function GetZennenUserContext(ByVal UserContext As UserContextData, _
                                         ByVal NaibuID As Integer, _
                                         ByVal SubSystemID As String) As UserContextData

        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        ' A single DAC call; unlike GetZennenUserContext2, there is no loop over use flags or data
        ' existence here.
        Return KomonsakiUtilDac.GetZennenUserContext(UserContext, NaibuID, SubSystemID)

    End Function

    ''' <summary>
    ''' 指定したサブシステムの前年度の内部IDを取得する(新バージョン)
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="NaibuID">前年度を調査したい内部ID</param>
    ''' <param name="SubSystemID">サブシステム</param>
    ''' <returns>処理対象の前年度用ユーザコンテキスト</returns>
    ''' <remarks>
    ''' クローンコピーの内部IDを指定した場合、クローンコピーの対応サブシステム存在しない場合には元のデータが返される・
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Function GetZennenUserContext2(ByVal UserContext As UserContextData, _
                                            ByVal NaibuID As Integer, _
                                            ByVal SubSystemID As String) As UserContextData


        ' Follows the DAC's previous-year row for NowNaibuID until it reaches a row that uses the
        ' subsystem and for which HasKomonsakiData is False, then builds a new context from that
        ' row. Returns Nothing as soon as a step yields no DataSet or no rows. Example: for 30 the
        ' row names 20 with SubSystemUseFlg False, so NowNaibuID becomes 20. For 20 the row names
        ' 10 with the flag True and HasKomonsakiData(10) False, so the context is built from the
        ' row for 10.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim NowNaibuID As Integer = NaibuID '現在の内部ID
        Dim Ds As DataSet
        Dim Row As DataRow

        Do
            Ds = KomonsakiUtilDac.GetZennenUserContext2(UserContext, NowNaibuID, SubSystemID)
            If Ds Is Nothing OrElse Ds.Tables(0).Rows.Count = 0 Then
                Return Nothing
            End If

            Row = Ds.Tables(0).Rows(0)
            ' A row that does not use the subsystem is never accepted; the loop moves on from its
            ' NaibuID whatever data it holds.
            If NullReplace.NBool(Row("SubSystemUseFlg")) = True Then
                If HasKomonsakiData(UserContext, NullReplace.NInt(Row("NaibuID")), SubSystemID) = False Then
                    Exit Do
                End If
            End If

            ' The loop advances to the row's own NaibuID, so the next DAC call asks for the
            ' previous year of that ID.
            NowNaibuID = NullReplace.NInt(Row("NaibuID"))
            Row = Nothing
        Loop


        Dim U As UserContextData
        ' Starts from a copy, so this method leaves the caller's context untouched. Only the
        ' Komonsaki fields and SubSystemVersion below are overwritten; SubSystemID stays as in the
        ' original.
        U = Copy2NewUserContext(UserContext)

        '行の最初の列(結果はひとつの顧問先の一つのデータバージョンのデータに限る)
        With Ds.Tables(0).Rows(0)

            U.Komonsaki.NaibuID = NullReplace.NInt(.Item("NaibuID"))
            U.Komonsaki.KomonsakiID = NullReplace.NStr(.Item("KomonsakiID"))
            U.Komonsaki.Name = NullReplace.NStr(.Item("KomonsakiName"))
            ' Each JigyoNendo field falls back to Nothing, the Date default, when its column is
            ' DBNull, because CDate would throw on DBNull.
            If .Item("FromJigyoNendo") IsNot DBNull.Value Then
                U.Komonsaki.FromJigyoNendo = CDate(.Item("FromJigyoNendo"))
            Else
                U.Komonsaki.FromJigyoNendo = Nothing
            End If
            If .Item("ToJigyoNendo") IsNot DBNull.Value Then
                U.Komonsaki.ToJigyoNendo = CDate(.Item("ToJigyoNendo"))
            Else
                U.Komonsaki.ToJigyoNendo = Nothing
            End If
            If .Item("FromBasicJigyoNendo") IsNot DBNull.Value Then
                U.Komonsaki.FromBasicJigyoNendo = CDate(.Item("FromBasicJigyoNendo"))
            Else
                U.Komonsaki.FromBasicJigyoNendo = Nothing
            End If
            If .Item("ToBasicJigyoNendo") IsNot DBNull.Value Then
                U.Komonsaki.ToBasicJigyoNendo = CDate(.Item("ToBasicJigyoNendo"))
            Else
                U.Komonsaki.ToBasicJigyoNendo = Nothing
            End If

            ' HojinKojinKbn mapped to True gives Hojin; any value that NullReplace.NBool does not
            ' turn into True gives Kojin.
            If NullReplace.NBool(.Item("HojinKojinKbn")) = True Then
                U.Komonsaki.Kubun = FwkConst.KomonsakiKubun.Hojin
            Else
                U.Komonsaki.Kubun = FwkConst.KomonsakiKubun.Kojin
            End If
            U.SubSystemVersion = NullReplace.NInt(.Item("DataVersion"))
            U.Komonsaki.ShimebiMonth = NullReplace.NInt(.Item("ShimebiMonth"))
            U.Komonsaki.ShimebiDay = NullReplace.NInt(.Item("ShimebiDay"))

        End With


        Return U

    End Function
    ''' <summary>
    ''' 顧問先情報を設定したユーザコンテキストを取得する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="NaibuID">部分サブシステムの内部ID</param>
    ''' <param name="SubSystemID">部分サブシステムのサブシステムID</param>
    ''' <returns>顧問先選択情報を設定したユーザコンテキスト</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetSubSystemUserContext(ByVal UserContext As UserContextData, _
                                            ByVal NaibuID As Integer, _
                                            ByVal SubSystemID As String) As UserContextData


        ' Builds a context for another subsystem from a template, and the order matters.
        ' SubSystemID must be set on the copy before GetSubSystemKomonDataInfo, which reads it.
        ' The first GetSubSystemDataVersion uses the template's NaibuID; the last one runs again
        ' with the resolved NaibuID, so the stored version belongs to the ID actually chosen.
        Dim U As UserContextData
        Dim InfoData As SubSystemKomonSearchData

        '雛形となるユーザコンテキストのコピーを作る
        U = Copy2NewUserContext(UserContext)

        '部分サブシステムのサブシステムIDを設定する
        U.SubSystemID = SubSystemID

        '部分サブシステムのサブシステムバージョンを設定する
        U.SubSystemVersion = GetSubSystemDataVersion(U, SubSystemID)

        '顧問先選択情報を設定する
        InfoData = GetSubSystemKomonDataInfo(U)

        ' Only NaibuID and the four JigyoNendo fields come from the search result; KomonsakiID,
        ' Name and the Shimebi values stay those of the template.
        U.Komonsaki.NaibuID = InfoData.NaibuID
        U.Komonsaki.FromBasicJigyoNendo = InfoData.FromBasicJigyoNendo
        U.Komonsaki.ToBasicJigyoNendo = InfoData.ToBasicJigyoNendo
        U.Komonsaki.FromJigyoNendo = InfoData.FromJigyoNendo
        U.Komonsaki.ToJigyoNendo = InfoData.ToJigyoNendo
        U.SubSystemVersion = GetSubSystemDataVersion(U, SubSystemID)

        Return U

    End Function

    ''' <summary>
    ''' もとのユーザコンテキストの内容を全コピーした
    ''' 新しいユーザコンテキスト情報を返す
    ''' </summary>
    ''' <param name="moto">もとのユーザコンテキスト</param>
    ''' <returns>新しいユーザコンテキスト情報</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Function Copy2NewUserContext(ByVal moto As UserContextData) As UserContextData
        ' Copies field by field into a new UserContextData with a new KomonsakiSelectData, so
        ' later changes to the copy's Komonsaki do not reach the original. Only the properties
        ' listed here are copied; a property added to these types stays at its default in copies
        ' until it is added here. User values are written into the User object of the new instance
        ' rather than into one created here.
        Dim NewUC As UserContextData
        NewUC = New UserContextData

        With NewUC
            .IsKanendo = moto.IsKanendo
            .JimushoID = moto.JimushoID
            .IsEtax = moto.IsEtax
            '顧問先関連+顧問先切り替えフラグ'
            .Komonsaki = New KomonsakiSelectData
            With .Komonsaki
                .BusinessKbn = moto.Komonsaki.BusinessKbn
                .FromBasicJigyoNendo = moto.Komonsaki.FromBasicJigyoNendo
                .FromJigyoNendo = moto.Komonsaki.FromJigyoNendo
                .GroupNumber = moto.Komonsaki.GroupNumber
                .IsKomonsakiChange = moto.Komonsaki.IsKomonsakiChange
                .KomonsakiID = moto.Komonsaki.KomonsakiID
                .Kubun = moto.Komonsaki.Kubun

                .MultiSelect = moto.Komonsaki.MultiSelect
                .NaibuID = moto.Komonsaki.NaibuID
                .Name = moto.Komonsaki.Name
                .ToBasicJigyoNendo = moto.Komonsaki.ToBasicJigyoNendo
                .ToJigyoNendo = moto.Komonsaki.ToJigyoNendo
                .ShimebiMonth = moto.Komonsaki.ShimebiMonth
                .ShimebiDay = moto.Komonsaki.ShimebiDay
            End With
            .SubSystemID = moto.SubSystemID
            .SubSystemVersion = moto.SubSystemVersion
            'ユーザ情報'
            With .User
                .UserID = moto.User.UserID
                .Password = moto.User.Password
                .IsAdminiPermission = moto.User.IsAdminiPermission
                .IsKomonsakiUser = moto.User.IsKomonsakiUser
                .GroupKbn = moto.User.GroupKbn
            End With
            .AuthKey = moto.AuthKey
            .GroupID = moto.GroupID
            .LoginGroupID = moto.LoginGroupID
        End With

        Return NewUC

    End Function

    ''' <summary>
    ''' 重複している顧問先ID処理がないかをチェックする
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="KomonsakiID">顧問先ID</param>
    ''' <param name="NaibuID">チェックする内部ID</param>
    ''' <returns>ユーザコンテキスト情報</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function DuplicateKomonsakiID(ByVal UserContext As UserContextData, _
                                         ByVal KomonsakiID As String, _
                                         ByVal NaibuID As Integer) As FwkConst.DuplicateKomonsakiIDFlg

        ' Classifies how KomonsakiID clashes with other records. ds is the group of NaibuID and
        ' ds2 the records sharing KomonsakiID, each with NaibuID's own entry removed. Both empty
        ' gives UNMATCHED. Any ds2 record whose NaibuID is missing from ds gives GROUPMATCHED.
        ' Otherwise the result is ALLMATCHED, which includes ds2 empty with ds not empty. Example:
        ' group {5,6,7}, checked ID 7, same-ID records {6,7}: ds is {5,6} and ds2 is {6}; 6 is in
        ' ds, so ALLMATCHED.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim ds As New KomonsakiGroupListCollection
        Dim ds2 As New KomonsakiGroupListCollection

        'チェックする顧問先がすでに登録されている場合'
        ds = KomonsakiUtilDac.GetKomonsakiGroupList(UserContext, NaibuID, Nothing, Nothing)
        Dim i As Integer
        Dim glist As KomonsakiGroupList
        For i = 0 To ds.Count - 1
            glist = ds.GetKomonsakiGroupListData(i)
            If glist.NaibuID = NaibuID Then
                ' Exit For right after Remove keeps the index loop valid. Only the first entry for
                ' NaibuID is removed, and the loop never continues over the shifted indexes.
                ds.Remove(i)
                Exit For
            End If
        Next

        Dim I2 As Integer
        Dim g2list As KomonsakiGroupList
        ds2 = KomonsakiUtilDac.GetDuplicationKomonsaki(UserContext, KomonsakiID)
        For I2 = 0 To ds2.Count - 1
            g2list = ds2.GetKomonsakiGroupListData(I2)
            If g2list.NaibuID = NaibuID Then
                ds2.Remove(I2)
                Exit For
            End If
        Next

        '重複していない場合'
        If ds.Count = 0 And ds2.Count = 0 Then
            Return FwkConst.DuplicateKomonsakiIDFlg.UNMATCHED
        End If

        'グループが重複しているかチェック
        Dim j As Integer
        Dim c As Integer
        Dim glist2 As KomonsakiGroupList
        Dim gflag As Boolean

        ' The first ds2 entry whose NaibuID is not in the group ends the method with GROUPMATCHED;
        ' ds2 entries later in the list are not examined.
        For j = 0 To ds2.Count - 1
            gflag = False
            g2list = ds2.GetKomonsakiGroupListData(j)
            For c = 0 To ds.Count - 1
                glist2 = ds.GetKomonsakiGroupListData(c)
                If g2list.NaibuID = glist2.NaibuID Then
                    gflag = True
                    Exit For
                End If
            Next
            If gflag = False Then
                '他のグループに顧問先IDが存在している。'
                Return FwkConst.DuplicateKomonsakiIDFlg.GROUPMATCHED
            End If
        Next


        'すでに存在している顧問先IDの場合、グループも一致している。'
        Return FwkConst.DuplicateKomonsakiIDFlg.ALLMATCHED


    End Function

    ''' <summary>
    ''' 顧問先グループリストを取得する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="NaibuID">チェックする内部ID</param>
    ''' <returns>顧問先グループ情報</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetKomonsakiGroupList(ByVal UserContext As UserContextData, _
                                         ByVal NaibuID As Integer) As KomonsakiGroupListCollection

        ' Overload without a caller connection.
        Return GetKomonsakiGroupListWithConnection(UserContext, NaibuID, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' 顧問先グループリストを取得する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="NaibuID">チェックする内部ID</param>
    ''' <returns>顧問先グループ情報</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetKomonsakiGroupListWithConnection(ByVal UserContext As UserContextData, _
                                        ByVal NaibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As KomonsakiGroupListCollection

        ' This group list is what several methods iterate.
        ' GetSubSystemUserContextbyJigyoNendoisMatch2 and GetLastNaibuID scan it from the last
        ' entry to the first, and UpdateAllKomonsakiID updates every entry.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        Return KomonsakiUtilDac.GetKomonsakiGroupList(UserContext, NaibuID, con, tran)


    End Function

    ''' <summary>
    ''' 顧問先IDを変更した際、関連のあるテーブルもすべて更新する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="KomonsakiID">顧問先ID</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Sub UpdateAllKomonsakiID(ByVal Con As SqlConnection,
                                    ByVal Trans As SqlTransaction,
                                    ByVal UserContext As UserContextData,
                                    ByVal KomonsakiID As String,
                                    ByVal NaibuID As Integer)
        ' Carries a KomonsakiID change from UserContext.Komonsaki.KomonsakiID (the old value) to
        ' the KomonsakiID argument (the new one), so the context must still hold the old ID when
        ' this is called. The group-wide update and the renkei, Yurikago, folder-path and DSS
        ' table steps use the caller's connection and transaction; the caller owns the commit or
        ' rollback.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim ds As New KomonsakiGroupListCollection
        ' Every NaibuID in the group of NaibuID gets the DAC update, not only NaibuID itself.
        ds = KomonsakiUtilDac.GetKomonsakiGroupList(UserContext, NaibuID, Con, Trans)

        If (ds Is Nothing) = False Then
            For idx As Integer = 0 To ds.Count - 1
                KomonsakiUtilDac.UpdateAllKomonsakiID(Con, Trans, UserContext, KomonsakiID, ds.GetKomonsakiGroupListData(idx).NaibuID)
            Next
        End If

        '顧問先連携区分テーブル更新'
        Dim renkeiDac As New KomonsakiRenkeiDac
        ' Rows already filed under the new ID are deleted first, then the old ID is renamed to the
        ' new one, so afterwards only the renamed rows sit under the new ID.
        renkeiDac.DeleteKomonsakiRenkeiKbn(UserContext.JimushoID, KomonsakiID, Con, Trans, 0)
        renkeiDac.UpdateKomonsakiID(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans, 0)

        'ゆりかごジャーナルの顧問先番号(申込書)の更新'
        Dim yurikagoDac As New YurikagoJournalDac
        yurikagoDac.UpdateKomonsakiID(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans, 0)

        'NS対応パスワードデータの更新'
        Dim subsystemPasswordDac As New SubsystemPasswordDac
        ' This update passes Nothing instead of Con and Trans, so it runs outside the caller's
        ' transaction. A failure is only logged at Debug level and does not stop the rest of the
        ' change.
        Try
            subsystemPasswordDac.UpdSubSystemPasswordChangeKomonsakiID(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Nothing, Nothing)
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "サブシステムパスワードテーブルを変更できませんでした。" & vbCrLf & ex.ToString)
        End Try

        '顧問先ライブラリ'
        Dim fsdao As New FolderSettingDac
        Dim sourceString As String
        ' The export folder path is read inside the transaction, and a trailing backslash is added
        ' if missing so that an ID can be appended as a subfolder. Example: for a path P without a
        ' trailing backslash, old ID A maps to P\A and new ID B to P\B.
        sourceString = _
            fsdao.GetFolderPath(UserContext, _
                "ExportFolderPath", _
                Con, _
                Trans)

        If sourceString.EndsWith("\") = False Then
            sourceString = sourceString & "\"
        End If
        Dim originKomonsakiDir As String
        Dim newDir As String
        originKomonsakiDir = sourceString & UserContext.Komonsaki.KomonsakiID
        newDir = sourceString & KomonsakiID
        ' Directory moves are not part of the database transaction and are not undone if the
        ' caller later rolls back. A failed move, for example when the target folder already
        ' exists, is only logged.
        If System.IO.Directory.Exists(originKomonsakiDir) Then
            Try
                System.IO.Directory.Move(originKomonsakiDir, newDir)
            Catch ex As Exception
                Logger.Instance.WriteLine(Library.LogLevel.Debug, "顧問先ライブラリのフォルダ名を変更できませんでした。" + vbCrLf + ex.ToString)
            End Try
        End If

        '電子申告管理フォルダ'
        Dim dssFolder As String = RegUtil.GetSettingString("ePAPFolder", "SystemInfo") & "Dss\Xml\"
        originKomonsakiDir = dssFolder & UserContext.Komonsaki.KomonsakiID
        newDir = dssFolder & KomonsakiID
        '顧問先番号フォルダが存在する場合は変更する。'
        If System.IO.Directory.Exists(originKomonsakiDir) Then
            Try
                System.IO.Directory.Move(originKomonsakiDir, newDir)
            Catch ex As Exception
                Logger.Instance.WriteLine(Library.LogLevel.Debug, "電子申告管理フォルダのフォルダ名を変更できませんでした。" + vbCrLf + ex.ToString)
            End Try
        End If

        '電子申告ＸＭＬ情報テーブル'
        Try
            ' Each optional table is updated only if ExistTable finds it, and each block has its
            ' own Try. A missing table or a failed update in one block therefore does not stop the
            ' blocks after it.
            Dim DataListDac As New DataListDac
            If DataListDac.ExistTable("M_DssXmlInfo", Con, Trans) Then
                KomonsakiUtilDac.UpdateDssXmlInfo(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "電子申告ＸＭＬ情報テーブルを変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        '国税添付書類テーブル'
        Try
            Dim DataListDac As New DataListDac
            If DataListDac.ExistTable("M_DssEtaxTenpu", Con, Trans) Then
                KomonsakiUtilDac.UpdateDssEtaxTenpu(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "国税添付書類テーブルを変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        '国税添付書類（次葉）テーブル'
        Try
            Dim DataListDac As New DataListDac
            If DataListDac.ExistTable("M_DssEtaxTenpuJiyo", Con, Trans) Then
                KomonsakiUtilDac.UpdateDssEtaxTenpuJiyo(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "国税添付書類（次葉）テーブルを変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        'e-Taxによる申告の特例に係る届出書テーブル'
        Try
            Dim DataListDac As New DataListDac
            If DataListDac.ExistTable("M_DssEtaxShinkokuTokureiTodokede", Con, Trans) Then
                KomonsakiUtilDac.UpdateDssEtaxShinkokuTokureiTodokede(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "e-Taxによる申告の特例に係る届出書テーブルを変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        '電子申告自動ダイレクト設定（国税）テーブル'
        Try
            Dim DataListDac As New DataListDac
            If DataListDac.ExistTable("M_DssAutoDirectSetteiEtax", Con, Trans) Then
                KomonsakiUtilDac.UpdateDssAutoDirectSetteiEtax(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "電子申告自動ダイレクト設定（国税）テーブルを変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        '地方税利用届出（新規）テーブル'
        Try
            Dim DataListDac As New DataListDac
            If DataListDac.ExistTable("M_DssELtaxRiyoTodokedeNew", Con, Trans) Then
                KomonsakiUtilDac.UpdateDssELtaxRiyoTodokedeNew(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "地方税利用届出（新規）テーブルを変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        '地方税利用届出（新規）明細テーブル'
        Try
            Dim DataListDac As New DataListDac
            If DataListDac.ExistTable("M_DssELtaxRiyoTodokedeNewMeisai", Con, Trans) Then
                KomonsakiUtilDac.UpdateDssELtaxRiyoTodokedeNewMeisai(UserContext.JimushoID, UserContext.Komonsaki.KomonsakiID, KomonsakiID, Con, Trans)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "地方税利用届出（新規）明細テーブルを変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        '電子申告履歴'
        Dim dllpath1 As String
        Dim classname1 As String
        Dim method1 As String
        dllpath1 = "Dss.BusinessLogic.dll"
        classname1 = "DssRirekiLogic"
        method1 = "KomonsakiIDRirekiUpdate"
        Dim oldkomonsakiID As String = UserContext.Komonsaki.KomonsakiID
        Dim newkomonsakiID As String = KomonsakiID
        Dim dl1 As Object
        ' CreateInstance loads Dss.BusinessLogic.dll by name. If that throws, the error is logged
        ' and dl1 stays Nothing, so the history update is skipped and a second log line is written
        ' below.
        Try
            dl1 = InstanceUtil.CreateInstance(dllpath1, classname1)
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "電子申告履歴を変更できる環境にはありません。電子申告履歴内の顧問先番号を変更できませんでした。" + vbCrLf + ex.ToString)
        End Try
        ' Nothing here covers both a load that threw and a CreateInstance call that returned no
        ' object.
        If dl1 Is Nothing Then
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "電子申告履歴を変更できる環境にはありません。履歴内の顧問先番号を変更できませんでした。")
        Else
            ' ExcuteInstanceMethod is not inside a Try. Unlike the table and folder steps above,
            ' an exception from the loaded KomonsakiIDRirekiUpdate reaches the caller.
            InstanceUtil.ExcuteInstanceMethod(dl1, method1, UserContext, Con, Trans, oldkomonsakiID, newkomonsakiID)
        End If

        '顧問先付加情報'
        Dim dllpath As String
        Dim classname As String
        Dim method As String
        Dim dl As Object
        ' Same optional-assembly pattern for Common2.BusinessLogic.dll: UpdateInfo receives the
        ' caller's connection and transaction along with the old and new IDs.
        dllpath = "Common2.BusinessLogic.dll"
        classname = "CmmKomonsakiValueBusinessLogic"
        method = "UpdateInfo"
        Try
            dl = InstanceUtil.CreateInstance(dllpath, classname)
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "顧問先付加情報を変更できる環境にはありません。顧問先付加情報内の顧問先番号を変更できませんでした。" + vbCrLf + ex.ToString)
        End Try

        If dl Is Nothing Then
            Logger.Instance.WriteLine(Library.LogLevel.Debug, "顧問先付加情報を変更できる環境にはありません。顧問先付加情報内の顧問先番号を変更できませんでした。")
        Else
            InstanceUtil.ExcuteInstanceMethod(dl, method, UserContext, Con, Trans, oldkomonsakiID, newkomonsakiID)
        End If

    End Sub

    ''' <summary>
    ''' 電子申告ＸＭＬ情報管理テーブルの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks>顧問先削除ファンクションにて使用</remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssXmlInfo(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        ' Runs in its own connection and transaction, independent of any caller. Commit happens
        ' only when M_DssXmlInfo exists; otherwise the transaction is left open and closing the
        ' connection discards it. Errors are rolled back and logged at Error level but not
        ' rethrown, so the caller cannot tell whether the delete succeeded.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            ' DBへのコネクション作成
            Con = Connection.Create("Pap05DB")
            ' DBオープン
            Con.Open()

            ' トランザクションの開始 '
            Trans = Con.BeginTransaction()

            If (New DataListDac).ExistTable("M_DssXmlInfo", Con, Trans) Then

                KomonsakiUtilDac.DeleteDssXmlInfo(userContext.JimushoID, delKomonsakiIDList, Con, Trans)

                Trans.Commit()

            End If
        Catch ex As Exception
            If Not Trans Is Nothing Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(LogLevel.Error, "電子申告ＸＭＬ情報テーブル削除処理でエラーが発生しました。" + ex.ToString)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 国税添付書類テーブルの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks>顧問先削除ファンクションにて使用</remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssEtaxTenpu(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        ' Same pattern as DeleteDssXmlInfo for M_DssEtaxTenpu: own transaction, commit only if the
        ' table exists, errors logged and swallowed.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            ' DBへのコネクション作成
            Con = Connection.Create("Pap05DB")
            ' DBオープン
            Con.Open()

            ' トランザクションの開始 '
            Trans = Con.BeginTransaction()

            If (New DataListDac).ExistTable("M_DssEtaxTenpu", Con, Trans) Then

                KomonsakiUtilDac.DeleteDssEtaxTenpu(userContext.JimushoID, delKomonsakiIDList, Con, Trans)

                Trans.Commit()

            End If
        Catch ex As Exception
            If Not Trans Is Nothing Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(LogLevel.Error, "国税添付書類テーブル削除処理でエラーが発生しました。" + ex.ToString)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 国税添付書類（次葉）テーブルの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks>顧問先削除ファンクションにて使用</remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssEtaxTenpuJiyo(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        ' Same pattern for M_DssEtaxTenpuJiyo. This and the sibling delete methods each use a
        ' separate transaction, so a failure in one does not undo deletions already committed by
        ' another.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            ' DBへのコネクション作成
            Con = Connection.Create("Pap05DB")
            ' DBオープン
            Con.Open()

            ' トランザクションの開始 '
            Trans = Con.BeginTransaction()

            If (New DataListDac).ExistTable("M_DssEtaxTenpuJiyo", Con, Trans) Then

                KomonsakiUtilDac.DeleteDssEtaxTenpuJiyo(userContext.JimushoID, delKomonsakiIDList, Con, Trans)

                Trans.Commit()

            End If
        Catch ex As Exception
            If Not Trans Is Nothing Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(LogLevel.Error, "国税添付書類（次葉）テーブル削除処理でエラーが発生しました。" + ex.ToString)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' e-Taxによる申告の特例に係る届出書テーブルの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks>顧問先削除ファンクションにて使用</remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssEtaxShinkokuTokureiTodokede(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        ' Same pattern for M_DssEtaxShinkokuTokureiTodokede; all IDs in delKomonsakiIDList go to
        ' the DAC in one call inside the single transaction.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            ' DBへのコネクション作成
            Con = Connection.Create("Pap05DB")
            ' DBオープン
            Con.Open()

            ' トランザクションの開始 '
            Trans = Con.BeginTransaction()

            If (New DataListDac).ExistTable("M_DssEtaxShinkokuTokureiTodokede", Con, Trans) Then

                KomonsakiUtilDac.DeleteDssEtaxShinkokuTokureiTodokede(userContext.JimushoID, delKomonsakiIDList, Con, Trans)

                Trans.Commit()

            End If
        Catch ex As Exception
            If Not Trans Is Nothing Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(LogLevel.Error, "e-Taxによる申告の特例に係る届出書テーブル削除処理でエラーが発生しました。" + ex.ToString)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 電子申告自動ダイレクト設定（国税）テーブルの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks>顧問先削除ファンクションにて使用</remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssAutoDirectSetteiEtax(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        ' Same pattern for M_DssAutoDirectSetteiEtax; a missing table is not an error and leaves
        ' nothing committed.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            ' DBへのコネクション作成
            Con = Connection.Create("Pap05DB")
            ' DBオープン
            Con.Open()

            ' トランザクションの開始 '
            Trans = Con.BeginTransaction()

            If (New DataListDac).ExistTable("M_DssAutoDirectSetteiEtax", Con, Trans) Then

                KomonsakiUtilDac.DeleteDssAutoDirectSetteiEtax(userContext.JimushoID, delKomonsakiIDList, Con, Trans)

                Trans.Commit()

            End If
        Catch ex As Exception
            If Not Trans Is Nothing Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(LogLevel.Error, "電子申告自動ダイレクト設定（国税）テーブル削除処理でエラーが発生しました。" + ex.ToString)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 地方税利用届出（新規）テーブルの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks>顧問先削除ファンクションにて使用</remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssELtaxRiyoTodokedeNew(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        ' Same pattern for M_DssELtaxRiyoTodokedeNew, with errors logged at Error level and not
        ' passed on.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            ' DBへのコネクション作成
            Con = Connection.Create("Pap05DB")
            ' DBオープン
            Con.Open()

            ' トランザクションの開始 '
            Trans = Con.BeginTransaction()

            If (New DataListDac).ExistTable("M_DssELtaxRiyoTodokedeNew", Con, Trans) Then

                KomonsakiUtilDac.DeleteDssELtaxRiyoTodokedeNew(userContext.JimushoID, delKomonsakiIDList, Con, Trans)

                Trans.Commit()

            End If
        Catch ex As Exception
            If Not Trans Is Nothing Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(LogLevel.Error, "地方税利用届出（新規）テーブル削除処理でエラーが発生しました。" + ex.ToString)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 地方税利用届出（新規）明細テーブルの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks>顧問先削除ファンクションにて使用</remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssELtaxRiyoTodokedeNewMeisai(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        ' Same pattern for M_DssELtaxRiyoTodokedeNewMeisai, the detail table paired with
        ' M_DssELtaxRiyoTodokedeNew, which DeleteDssELtaxRiyoTodokedeNew handles in its own
        ' transaction.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            ' DBへのコネクション作成
            Con = Connection.Create("Pap05DB")
            ' DBオープン
            Con.Open()

            ' トランザクションの開始 '
            Trans = Con.BeginTransaction()

            If (New DataListDac).ExistTable("M_DssELtaxRiyoTodokedeNewMeisai", Con, Trans) Then

                KomonsakiUtilDac.DeleteDssELtaxRiyoTodokedeNewMeisai(userContext.JimushoID, delKomonsakiIDList, Con, Trans)

                Trans.Commit()

            End If
        Catch ex As Exception
            If Not Trans Is Nothing Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(LogLevel.Error, "地方税利用届出（新規）明細テーブル削除処理でエラーが発生しました。" + ex.ToString)
        Finally
            If Not Con Is Nothing Then
                Con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 電子申告履歴(M_DssRireki)の削除を行う。
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="DelKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteDssKomonsakiIDRireki(ByVal UserContext As UserContextData, _
                                            ByVal DelKomonsakiIDList As ArrayList)
        ' Loads DssRirekiLogic from Dss.BusinessLogic.dll by name and calls
        ' KomonsakiIDRirekiDelete once with the whole ID list, passing no connection or
        ' transaction. A load failure ends the Sub after logging; a failure inside the call is not
        ' caught and reaches the caller.
        Dim dllpath As String
        Dim classname As String
        Dim method As String
        Dim dl As Object
        dllpath = "Dss.BusinessLogic.dll"
        classname = "DssRirekiLogic"
        method = "KomonsakiIDRirekiDelete"
        Try
            dl = InstanceUtil.CreateInstance(dllpath, classname)
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, _
                                      "電子申告履歴を削除できる環境にはありません。電子申告履歴内の顧問先番号を削除できませんでした。" + vbCrLf + ex.ToString)
            Exit Sub
        End Try
        If dl Is Nothing = True Then
            Logger.Instance.WriteLine(Library.LogLevel.Debug, _
                                      "電子申告履歴を削除できる環境にはありません。履歴内の顧問先番号を削除できませんでした。")
        Else
            InstanceUtil.ExcuteInstanceMethod(dl, method, UserContext, DelKomonsakiIDList)
        End If

    End Sub

    ''' <summary>
    ''' 顧問先付加情報(M_CmmKomonsakiValue)の削除を行う。
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="DelKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteCmmKomonsakiValue(ByVal UserContext As UserContextData, _
                                        ByVal DelKomonsakiIDList As ArrayList)

        ' Unlike DeleteDssKomonsakiIDRireki, DeleteInfo is called once per ID, with each list
        ' entry turned into a String by NullReplace.NStr. An exception on one ID stops the loop,
        ' and IDs already processed stay processed.
        Dim dllpath As String
        Dim classname As String
        Dim method As String
        Dim dl As Object
        dllpath = "Common2.BusinessLogic.dll"
        classname = "CmmKomonsakiValueBusinessLogic"
        method = "DeleteInfo"
        Try
            dl = InstanceUtil.CreateInstance(dllpath, classname)
        Catch ex As Exception
            Logger.Instance.WriteLine(Library.LogLevel.Debug, _
                                      "顧問先付加情報を変更できる環境にはありません。顧問先付加情報内の顧問先番号を削除できませんでした。" + vbCrLf + ex.ToString)
            Exit Sub
        End Try

        If dl Is Nothing = True Then
            Logger.Instance.WriteLine(Library.LogLevel.Debug, _
                                      "顧問先付加情報を変更できる環境にはありません。顧問先付加情報内の顧問先番号を削除できませんでした。")
        Else
            For i As Integer = 0 To DelKomonsakiIDList.Count - 1
                InstanceUtil.ExcuteInstanceMethod(dl, method, UserContext, NullReplace.NStr(DelKomonsakiIDList(i)))
            Next
        End If

    End Sub
    ''' <summary>
    ''' サブシステムパスワードデータの削除を行う。
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="DelKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteSubSystemPassword( _
        ByVal UserContext As UserContextData, _
        ByVal DelKomonsakiIDList As ArrayList)

        ' All IDs are deleted in one transaction, so one failure rolls back every earlier deletion
        ' in the loop; the error is then logged and swallowed.
        Dim Con As SqlConnection = Nothing     'DB用コネクション
        Dim Dac As New SubsystemPasswordDac          'DAC
        Dim Trans As SqlTransaction = Nothing

        Try
            Con = Connection.Create("Pap05DB")
            Con.Open()
            Trans = Con.BeginTransaction()

            For i As Integer = 0 To DelKomonsakiIDList.Count - 1
                ' Each entry is converted with CStr, which throws on a DBNull entry; that also
                ' rolls back the whole batch.
                Dac.DelSubSystemPassword(UserContext.JimushoID, CStr(DelKomonsakiIDList(i)), "", Con, Trans)
            Next
            Trans.Commit()

        Catch ex As Exception
            '例外が発生したらロールバック'
            If (Trans Is Nothing) = False Then
                Trans.Rollback()
            End If
            Logger.Instance.WriteLine(Library.LogLevel.Error, _
                            "サブシステムパスワード削除処理でエラーが発生しました。" + _
                            ex.ToString)
        Finally
            If (Con Is Nothing) = False Then
                Con.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' 内部IDを指定し環境移行でコピーされる内部IDを取得する
    ''' (移行後の内部ID)
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="StartNaibuID">コピーされる先の内部ID</param>
    ''' <param name="TargetSubSystemID">コピー元の内部IDのサブシステムID</param>
    ''' <returns>コピーされる元の内部ID</returns>
    ''' <remarks>
    ''' 取得自体が3年以上前処理が出来ないなどの過去情報の取得は考慮していません。(移行については現在最後分のみが可能である為)
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Function GetTransferTargetNaibuID( _
            ByVal UserContext As UserContextData, _
            ByVal StartNaibuID As Integer, _
            ByVal TargetSubSystemID As String, _
            ByVal con As SqlConnection, _
            ByVal tran As SqlTransaction _
            ) As Integer


        ' Walks back from StartNaibuID while HasKomonsakiDataUsingTransfer stays True and each
        ' previous ID keeps the same FromJigyoNendo. It returns SourceNaibuID, the last ID it
        ' stepped away from. Example: 30 has FromJigyoNendo 2021-04-01 and its check is True;
        ' previous ID 20 has the same date, so Source becomes 30 and Now 20. The check for 20 is
        ' also True, but previous ID 10 has 2020-04-01, so the loop exits and 30 is returned.
        ' Connection ownership follows GetValidNaibuIDUsingTransfer.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim DbCon As SqlConnection       'でーたばえいすおーぷん用コネクション
        Dim Trans As SqlTransaction
        Dim NowNaibuID As Integer
        Dim NengetsuDate As DataSet

        Dim SourceNaibuID As Integer
        Dim SDate As Date

        NowNaibuID = 0      '現在の内部ID

        Try
            'コネクション＆トランザクション設定
            If (con Is Nothing) = True Then
                DbCon = Connection.Create("Pap05DB")
                DbCon.Open()
            Else
                DbCon = con
            End If
            If (tran Is Nothing) = True Then
                Trans = DbCon.BeginTransaction
            Else
                Trans = tran
            End If

            Try

                NowNaibuID = StartNaibuID
                SourceNaibuID = StartNaibuID

                NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(DbCon, Trans, _
                                UserContext.JimushoID, StartNaibuID, TargetSubSystemID)

                ' Early exits return NowNaibuID, while the normal loop exit returns SourceNaibuID;
                ' before the first step both equal StartNaibuID.
                If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                    Return NowNaibuID
                End If

                ' With no FromJigyoNendo on the start ID there is no date to compare, so the start
                ' ID is returned.
                If NengetsuDate.Tables(0).Rows(0)("FromJigyoNendo") Is DBNull.Value Then
                    Return NowNaibuID
                End If

                SDate = CDate(NengetsuDate.Tables(0).Rows(0)("FromJigyoNendo"))

                Do
                    Dim DataResult As Object
                    Dim TargetNaibuID As Integer

                    If HasKomonsakiDataUsingTransfer(DbCon, Trans, UserContext, NowNaibuID, TargetSubSystemID) = False Then
                        Exit Do
                    End If

                    DataResult = KomonsakiUtilDac.GetZennenNaibuID(DbCon, Trans, UserContext.JimushoID, NowNaibuID)
                    If DataResult Is DBNull.Value Then
                        Exit Do
                    End If

                    TargetNaibuID = CInt(DataResult)
                    If TargetNaibuID = NowNaibuID Then
                        Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException( _
                            "有効な顧問先が取得出来ませんでした。", _
                            New System.Exception("顧問先情報で内部IDと前年度内部IDが一致しています。内部ID = " & CStr(TargetNaibuID)) _
                        )
                    End If

                    NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(DbCon, Trans, UserContext.JimushoID, TargetNaibuID, TargetSubSystemID)
                    ' Inside the loop this early return gives NowNaibuID, which after at least one
                    ' step differs from SourceNaibuID.
                    If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                        Return NowNaibuID
                    End If

                    ' A previous ID without a FromJigyoNendo ends the walk just as a change of
                    ' date does.
                    If NengetsuDate.Tables(0).Rows(0)("FromJigyoNendo") Is DBNull.Value Then
                        Exit Do
                    End If

                    Dim TDate As Date
                    TDate = CDate(NengetsuDate.Tables(0).Rows(0)("FromJigyoNendo"))

                    '事業年度が同じでなければ抜ける'
                    If SDate <> TDate Then
                        Exit Do
                    End If

                    SourceNaibuID = NowNaibuID
                    NowNaibuID = TargetNaibuID
                    SDate = TDate

                Loop

            Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
                Throw ex
            Catch ex As Exception
                Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
            End Try
        Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
            Throw ex
        Catch ex As Exception
            Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
        Finally
            If (tran Is Nothing) = True Then
                If Trans IsNot Nothing Then Trans.Rollback()
            End If
            If (con Is Nothing) = True Then
                If DbCon IsNot Nothing Then DbCon.Close()
            End If
        End Try

        Return SourceNaibuID

    End Function

    ''' <summary>
    ''' 処理対象サブシステムの有効内部ID取得(顧問先コピーをした際の顧問先で使用する内部IDを取得する為)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetValidNaibuIDUsingTransfer2(ByVal UserContext As UserContextData, ByVal SelectedNaibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' The simplest walk-back: no Nendo checks at all, only HasKomonsakiDataUsingTransfer and
        ' the previous-year link. It returns the first ID in the chain whose check is False, or
        ' the last ID before a DBNull link. GetSubSystemKomonDataInfoUsingTransferWithGetValid
        ' calls it on the caller's connection.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim DbCon As SqlConnection       'でーたばえいすおーぷん用コネクション
        Dim Trans As SqlTransaction
        Dim NowNaibuID As Integer

        NowNaibuID = 0      '現在の内部ID

        Try
            'コネクション＆トランザクション設定
            If (con Is Nothing) = True Then
                DbCon = Connection.Create("Pap05DB")
                DbCon.Open()
            Else
                DbCon = con
            End If
            If (tran Is Nothing) = True Then
                Trans = DbCon.BeginTransaction
            Else
                Trans = tran
            End If

            Try
                NowNaibuID = SelectedNaibuID

                Do
                    If HasKomonsakiDataUsingTransfer(DbCon, Trans, UserContext, NowNaibuID, UserContext.SubSystemID) = False Then
                        Exit Do
                    End If

                    Dim DataResult As Object
                    DataResult = KomonsakiUtilDac.GetZennenNaibuID(DbCon, Trans, UserContext.JimushoID, NowNaibuID)
                    If DataResult Is DBNull.Value Then
                        Exit Do
                    End If
                    If CInt(DataResult) = NowNaibuID Then
                        Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException( _
                            "有効な顧問先が取得出来ませんでした。", _
                            New System.Exception("顧問先情報で内部IDと前年度内部IDが一致しています。内部ID = " & CStr(CInt(DataResult))) _
                        )
                    End If

                    NowNaibuID = CInt(DataResult)

                Loop

            Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
                Throw ex
            Catch ex As Exception
                Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
            End Try
        Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
            Throw ex
        Catch ex As Exception
            Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
        Finally
            If (tran Is Nothing) = True Then
                If Trans IsNot Nothing Then Trans.Rollback()
            End If
            If (con Is Nothing) = True Then
                If DbCon IsNot Nothing Then DbCon.Close()
            End If
        End Try

        Return NowNaibuID

    End Function
    ''' <summary>
    ''' 内部IDを指定し環境移行でコピーされる内部IDを取得する(コピー先)
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="StartNaibuID">移行元</param>
    ''' <param name="TargetSubSystemID">コピー対象（コピー先)</param>
    ''' <returns>コピーされる先の内部ID</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetTransferTargetNaibuID2( _
            ByVal UserContext As UserContextData, _
            ByVal StartNaibuID As Integer, _
            ByVal TargetSubSystemID As String, _
            ByVal con As SqlConnection, _
            ByVal tran As SqlTransaction _
            ) As Integer


        ' Same walk as GetValidNaibuIDUsingTransfer, but it returns CopiedNaibuID. Example: the
        ' check for 30 is True and its previous ID is 20, so Copied becomes 30 and Now 20; the
        ' check for 20 is False, so the loop exits and 30 is returned. If the very first check is
        ' False, StartNaibuID is returned.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim DbCon As SqlConnection       'でーたばえいすおーぷん用コネクション
        Dim Trans As SqlTransaction
        Dim NowNaibuID As Integer
        Dim CopiedNaibuID As Integer    '現在の内部ID
        Dim NengetsuDate As DataSet

        CopiedNaibuID = 0      '現在の内部ID

        Try
            'コネクション＆トランザクション設定
            If (con Is Nothing) = True Then
                DbCon = Connection.Create("Pap05DB")
                DbCon.Open()
            Else
                DbCon = con
            End If
            If (tran Is Nothing) = True Then
                Trans = DbCon.BeginTransaction
            Else
                Trans = tran
            End If

            Try

                NowNaibuID = StartNaibuID
                CopiedNaibuID = StartNaibuID

                NengetsuDate = KomonsakiUtilDac.GetSubSystemNendo(DbCon, Trans, _
                                UserContext.JimushoID, StartNaibuID, TargetSubSystemID)

                If NengetsuDate.Tables(0).Rows.Count <= 0 Then
                    Return NowNaibuID
                End If

                Do
                    Dim DataResult As Object

                    If HasKomonsakiDataUsingTransfer(DbCon, Trans, UserContext, NowNaibuID, TargetSubSystemID) = False Then
                        Exit Do
                    End If

                    DataResult = KomonsakiUtilDac.GetZennenNaibuID(DbCon, Trans, UserContext.JimushoID, NowNaibuID)
                    If DataResult Is DBNull.Value Then
                        Exit Do
                    End If
                    If CInt(DataResult) = NowNaibuID Then
                        Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException( _
                            "有効な顧問先が取得出来ませんでした。", _
                            New System.Exception("顧問先情報で内部IDと前年度内部IDが一致しています。内部ID = " & CStr(CInt(DataResult))) _
                        )
                    End If

                    ' CopiedNaibuID trails NowNaibuID by one step, or equals it before the first
                    ' step, so the result is the ID just before the one the walk stopped on.
                    CopiedNaibuID = NowNaibuID
                    NowNaibuID = CInt(DataResult)


                Loop

            Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
                Throw ex
            Catch ex As Exception
                Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
            End Try
        Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
            Throw ex
        Catch ex As Exception
            Throw New Jalnorex.Pap05.Framework.Library.Pap05DBException("有効な内部IDが取得出来ませんでした。", ex)
        Finally
            If (tran Is Nothing) = True Then
                If Trans IsNot Nothing Then Trans.Rollback()
            End If
            If (con Is Nothing) = True Then
                If DbCon IsNot Nothing Then DbCon.Close()
            End If
        End Try

        Return CopiedNaibuID

    End Function
    ''' <summary>
    ''' 顧問先のサブシステムバージョン番号を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <returns>サブシステムバージョン番号</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetSubSystemDataVersion(ByVal userContext As UserContextData, ByVal SubSystemID As String) As Integer
        ' Reads the version for the context's current NaibuID, not a resolved one, which is why
        ' GetSubSystemUserContext calls it again after changing the NaibuID.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Return KomonsakiUtilDac.GetSubSystemDataVersion(userContext.JimushoID, userContext.Komonsaki.NaibuID, SubSystemID, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' 指定された内部IDを元にして内部ID関連情報を取得を行う(顧問先新規登録時にコピーを行う為)
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>取得データセット</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetKomonsakiInfoAllByNaibuID(ByVal userContext As UserContextData) As DataSet
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        ' Only JimushoID and Komonsaki.NaibuID are taken from the context.
        Return KomonsakiUtilDac.GetKomonsakiInfoAllByNaibuID(userContext.JimushoID, userContext.Komonsaki.NaibuID)
    End Function

    ''' <summary>
    ''' 現在の顧問先であれば現在の締め日であれば、決算日を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="NaibuID">取得する内部ID</param>
    ''' <returns>現在の締め月日を取得する</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetShimebi(ByVal userContext As UserContextData, ByVal NaibuID As Integer) As Integer()
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        ' Returns the DAC's array as is; GetSubSystemUserContextbyJigyoNendoisMatch2 reads index 0
        ' as ShimebiMonth and index 1 as ShimebiDay from the same call.
        Return KomonsakiUtilDac.GetShimebi(userContext.JimushoID, NaibuID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' 新バージョンのデータを元に旧バージョンのデータをコンバートする
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト(親)</param>
    ''' <param name="ChildUserContext">ユーザコンテキスト(子)</param>
    ''' <param name="ToVersion">変換するに場合の変換するデータバージョン</param>
    ''' <remarks>移行の場合ここでコメントでデバッグ情報を表示するかが決まり、
    ''' デバッグフラグはすべてを渡さなければならないため間違えないように行わなければならない。</remarks>
    Public Sub ConvertTables( _
        ByVal UserContext As UserContextData, _
        ByVal ChildUserContext() As UserContextData, _
        ByVal ToVersion As Integer _
        )
        'コメントにデバッグ情報を表示するかどうかを判定する
        'テストモードを使用する場合はconfig.xmlに以下のフラグを立てる
        '<add key="ConvertTest" value="Y">
        'データ比較は列名と型情報のみ
        'コメントにデバッグ情報を表示する場合は通る関数内ですべての行がコメントとして表示されるため
        'デバッグでのみ使用のこと
        Dim Con As SqlConnection
        ' Converts the parent context and each child context to ToVersion in one transaction on
        ' its own connection. For each context it reads the table data and passes it to
        ' ConvertController of an assembly named after the subsystem. In test mode it then checks
        ' column types. Finally it writes the result with PutTableData and updates the data
        ' version. Commit comes only after the last context, so a failure rolls back every
        ' context.
        Dim IsTestModeAviable As Boolean

        Try
            IsTestModeAviable = False
            ' Test mode is on only when the ConvertTest setting is exactly Y. It adds a
            ' column-type check on each converted table, which can show a message box.
            If RegUtil.GetSettingString("ConvertTest", Nothing) = "Y" Then
                'テストモードを有効
                IsTestModeAviable = True
                Logger.Instance.WriteLine(LogLevel.Information, "テストモード開始")
            End If

            Con = New SqlConnection
            Con = Connection.Create("Pap05DB")
            Con.Open()
            Dim Trans As SqlTransaction = Con.BeginTransaction()

            Try

                Dim CtrlObject As Object
                ' Assembly and class names are built from the parent's SubSystemID: for Hts they
                ' are Hts.Convert.BusinessLogic.dll and HtsConvertControlLogic. Child contexts go
                ' through the same controller object.
                Dim DllFilePath As String = UserContext.SubSystemID & ".Convert.BusinessLogic.dll"

                CtrlObject = InstanceUtil.CreateInstance( _
                        DllFilePath, _
                        UserContext.SubSystemID & "ConvertControlLogic", _
                        Nothing)


                Dim loopCount As Integer
                ' One pass for the parent plus one per child; Nothing for the children means the
                ' parent only. Example: 2 children give loopCount 3, with index 0 the parent and
                ' indexes 1 and 2 ChildUserContext(0) and (1).
                If (ChildUserContext Is Nothing) = True Then
                    loopCount = 1
                Else
                    loopCount = 1 + ChildUserContext.Length
                End If

                Dim KomonsakiUtilDac As KomonsakiUtilDac
                Dim ToDS As DataSet         '変換用データセット

                KomonsakiUtilDac = New KomonsakiUtilDac()
                Dim BasicConvertKbn As Boolean

                ' Computed once from the parent and used only for index 0; child passes always run
                ' with False.
                BasicConvertKbn = GetConvertKbn(UserContext, UserContext.SubSystemID, ToVersion, Con, Trans)

                '親子に関わらずコンバートする'
                Dim I As Integer
                Dim TargetUserContext As UserContextData        '処理対象ユーザコンテキスト
                Dim DS As DataSet
                For I = 0 To loopCount - 1

                    '基本部のコンバート'
                    '0の場合には最新のコンバート区分を使用する'
                    If I = 0 Then
                        TargetUserContext = UserContext
                    Else
                        '子顧問先のコンバートを行う場合は基本部のデータを上書きしない'
                        TargetUserContext = ChildUserContext(I - 1)
                        BasicConvertKbn = False

                    End If
                    ' For a child, BasicConvertKbn has already been forced to False, so
                    ' GetTableData and the controller receive the same flag value.
                    DS = KomonsakiUtilDac.GetTableData(TargetUserContext, BasicConvertKbn, Con, Trans)

                    ' The argument order is the contract with ConvertController: context, target
                    ' version, basic-conversion flag, source data, connection, transaction.
                    Dim args() As Object = New Object(5) {TargetUserContext, ToVersion, BasicConvertKbn, DS, Con, Trans}
                    ToDS = InstanceUtil. _
                             ExcuteInstanceMethod(CtrlObject, "ConvertController", args)

                    ' A Nothing or table-less result is treated as an error, which rolls back all
                    ' work so far, including contexts converted earlier in this loop.
                    If ToDS Is Nothing OrElse ToDS.Tables.Count = 0 Then
                        Throw New Library.Pap05ArgumentException( _
                            "コンバートされたデータが一件もありませんでした。")
                    End If

                    'テストモード実行時のみ
                    If IsTestModeAviable = True Then
                        Dim CT As DataTable         'チェック対象テーブル
                        Dim J As Integer
                        ' Each converted table is checked separately; mismatches are reported but
                        ' never stop the conversion.
                        For J = 0 To ToDS.Tables.Count - 1
                            CT = ToDS.Tables(J)
                            CompareColums(CT)
                        Next
                    End If

                    KomonsakiUtilDac.PutTableData(TargetUserContext, ToDS, ToVersion, _
                        Con, Trans)

                    ' The version is updated per context after its data is written, still inside
                    ' the shared transaction.
                    KomonsakiUtilDac.UpdateDataVersion(TargetUserContext, ToVersion, Con, Trans, False, 0)

                Next


                ' Con.Close runs here on success and in each inner Catch on failure. The outer
                ' Catch blocks also handle errors raised before the transaction starts, such as a
                ' failure to open the connection.
                Trans.Commit()
                Con.Close()

                If IsTestModeAviable = True Then
                    Logger.Instance.WriteLine(LogLevel.Information, "テストモード終了")
                End If


            Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
                Trans.Rollback()
                Con.Close()
                Throw ex
            Catch ex As Exception
                Trans.Rollback()
                Con.Close()
                Throw New Pap05DBException("テーブルコンバート出力中にエラーが発生しました。", ex)
            End Try

        Catch ex As Jalnorex.Pap05.Framework.Library.Pap05Exception
            Throw ex
        Catch ex As Exception
            Throw New Pap05DBException("テーブルコンバート出力中にエラーが発生しました。", ex)
        End Try

    End Sub

    ''' <summary>
    ''' データセットの各列をチェックする
    ''' </summary>
    ''' <param name="CheckTable">チェックするテーブル</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Private Sub CompareColums(ByVal CheckTable As DataTable)
        'データベースに存在するテーブルの列情報を取得
        '列名からデータベーステーブルとデータセットの列情報を比較する
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        ' Test-mode check. For each column of CheckTable, it compares the column's .NET type with
        ' the type of the same-named column in the SelectDBinfo result for the table of the same
        ' name. Type names are split on the dot and element 1 compared: System.String gives String
        ' and System.Int32 gives Int32. A mismatch shows a message box and logs an error but does
        ' not stop the conversion.
        Dim ColumnCheck As String            '列チェック用
        Dim DBColumnType() As String        'データカラム型
        Dim DSColumnType() As String        'データセット型
        Dim DS As DataSet
        Dim i As Integer

        DS = KomonsakiUtilDac.SelectDBinfo(CheckTable.TableName.ToString, Nothing, Nothing)

        'データセットのテーブルの列数分繰り返し
        For i = 0 To CheckTable.Columns.Count - 1
            ColumnCheck = CheckTable.Columns(i).ColumnName.ToString

            'データセットの列情報を取得してサイズ情報カット
            DSColumnType = CheckTable.Columns(i).DataType.ToString.Split(".")
            'DBの列情報を取得してサイズ情報カット
            DBColumnType = DS.Tables(0).Columns(ColumnCheck).DataType.ToString.Split(".")

            'DS,DBをそれぞれ比較
            If DSColumnType(1) <> DBColumnType(1) Then
                'NGだった場合ポップアップとログを記録
                MsgBox("型指定エラー：" & CheckTable.TableName.ToString & "：" & ColumnCheck & vbCrLf & _
                        "データセット：" & DSColumnType(1) & "　データベース：" & DBColumnType(1), vbCritical + vbMsgBoxSetForeground, "テストモード")

                Logger.Instance.WriteLine(LogLevel.Error, "型指定エラー：" & CheckTable.TableName.ToString & "：" & ColumnCheck & "：" & _
                        "データセット：" & DSColumnType(1) & "　データベース：" & DBColumnType(1))
            End If

        Next


    End Sub
    ''' <summary>
    ''' コンバートをする必要があるかチェックする
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <param name="SubSystemID"></param>
    ''' <param name="ToDataVersion"></param>
    ''' <param name="Con"></param>
    ''' <param name="Trans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Private Function GetConvertKbn(ByVal UserContext As UserContextData, ByVal SubSystemID As String, ByVal ToDataVersion As Integer, ByVal Con As SqlConnection, ByVal Trans As SqlTransaction) As Boolean
        ' Decides the basic-conversion flag that ConvertTables uses for the parent. It collects
        ' the NaibuIDs listed at ToDataVersion, then, for each older version from
        ' GetOldVersionList, that version's NaibuIDs. It returns False if any older set shares an
        ' ID with the target set, otherwise True. For hcs, compared case-insensitively, a
        ' dedicated list query is used. Example: target IDs {10,11}; old version A has {5}, no
        ' overlap; old version B has {11,12}, which intersects in {11}, so False.
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim VersionControlDac As New VersionControlDac
        Dim ToNaibuID As HashSet(Of Integer)
        Dim ToDS As DataSet 'Selectされた顧問先分のデータセット
        Dim FromNaibuID As HashSet(Of Integer)
        Dim FromVersionDs As DataSet        '旧バージョンリスト
        Dim BasicConvertKbn As Boolean
        BasicConvertKbn = False
        If SubSystemID.ToLower = "hcs" Then
            '証憑管理の場合'
            ToDS = KomonsakiUtilDac.GetSubSystemKomonsakiListForHcsConvert(UserContext, SubSystemID, ToDataVersion, Con, Trans)
        Else
            'その他（特定）のサブシステム '
            ToDS = KomonsakiUtilDac.GetSubSystemKomonsakiList(UserContext, SubSystemID, ToDataVersion, Con, Trans)
        End If

        ' No Komonsaki at the target version yet, so True is returned without looking at old
        ' versions.
        If ToDS Is Nothing OrElse ToDS.Tables(0).Rows.Count = 0 Then
            '顧問先がすでにない場合'
            Return True
        End If

        '旧バージョンリストの取得'
        FromVersionDs = VersionControlDac.GetOldVersionList(UserContext, SubSystemID, ToDataVersion, Con, Trans)

        ' An empty target list returns True, but an empty old-version list is an error, because no
        ' version is defined to convert from.
        If FromVersionDs Is Nothing OrElse FromVersionDs.Tables(0).Rows.Count = 0 Then

            Throw New Pap05ArgumentException( _
                "コンバート対象のバージョンが定義されていません。" _
                )
        End If

        ToNaibuID = New HashSet(Of Integer)
        FromNaibuID = New HashSet(Of Integer)

        Dim toRow As DataRow
        Dim fromRow As DataRow

        ' The IDs go into a HashSet, so several rows for the same NaibuID count once.
        For Each toRow In ToDS.Tables(0).Rows()
            '内部IDをHashSetに追加'
            ToNaibuID.Add(NullReplace.NInt(toRow("NaibuID")))
        Next

        'データセットのDisposeメソッドを呼ぶ'
        ToDS.Dispose()
        ToDS = Nothing

        '事業年度台帳からバージョンをチェック'
        Dim I As Integer        'カウンタ変数'
        For I = 0 To FromVersionDs.Tables(0).Rows.Count - 1

            If SubSystemID.ToLower = "hcs" Then
                '証憑管理の場合'
                ToDS = KomonsakiUtilDac.GetSubSystemKomonsakiListForHcsConvert(UserContext, SubSystemID, NullReplace.NInt(FromVersionDs.Tables(0).Rows(I)("DataVersion")), Con, Trans)
            Else
                'その他（特定）のサブシステム '
                ToDS = KomonsakiUtilDac.GetSubSystemKomonsakiList(UserContext, SubSystemID, NullReplace.NInt(FromVersionDs.Tables(0).Rows(I)("DataVersion")), Con, Trans)
            End If

            If (ToDS Is Nothing = False) Then
                If 0 < ToDS.Tables.Count Then
                    ' The set is cleared for each version, and IntersectWith changes FromNaibuID
                    ' in place, leaving ToNaibuID intact for the next version.
                    FromNaibuID.Clear()

                    For Each fromRow In ToDS.Tables(0).Rows()
                        '内部IDをHashSetに追加'
                        FromNaibuID.Add(NullReplace.NInt(fromRow("NaibuID")))
                    Next

                    'データセットのDisposeメソッドを呼ぶ'
                    ToDS.Dispose()
                    ToDS = Nothing

                    FromNaibuID.IntersectWith(ToNaibuID)    '積集合'

                    If 0 < FromNaibuID.Count Then
                        Return False
                    End If

                End If
            End If
        Next


        Return True

    End Function

    ''' <summary>
    ''' サブシステム統括台帳よりサブシステムテーブルのUpdateVersionを取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="tableName">基本テーブル名</param>
    ''' <returns>UpdateVersion</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetUpdateVersion(ByVal UserContext As UserContextData, ByVal TableName As String) As String
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim ret As String
        ret = KomonsakiUtilDac.GetUpdateVersion(UserContext, TableName)
        Return ret
    End Function

    ''' <summary>
    ''' 事業年度の最も新しいデータを有しているサブシステムのユーザコンテキストを生成する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="SubSystemID">部分サブシステムのサブシステムID</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetSubSystemUserContextbyJigyoNendoisMatch(ByVal UserContext As UserContextData, _
                                            ByVal SubSystemID As String) As UserContextData

        ' Overload without a caller connection.
        Return GetSubSystemUserContextbyJigyoNendoisMatch2(UserContext, SubSystemID, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' 事業年度の最も新しいデータを有しているサブシステムのユーザコンテキストを生成する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <param name="SubSystemID">部分サブシステムのサブシステムID</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetSubSystemUserContextbyJigyoNendoisMatch2(ByVal UserContext As UserContextData, _
                                            ByVal SubSystemID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As UserContextData
        ' Searches the group of the context's NaibuID for the entry for SubSystemID that uses the
        ' subsystem, has a JigyoNendo range equal to the context's, and gives False from
        ' HasKomonsakiData2WithConnection. Among such entries it prefers the highest DataVersion,
        ' then the highest NaibuID. Returns a new context for the best match, or Nothing when no
        ' entry qualifies.
        Dim DataVersion As Integer
        Dim FromJigyoNendo As Date
        '番号比較用変数(データバージョン,内部ID)'
        Dim LastedDataVersion As Integer = -1
        Dim LastedNaibuID As Integer = -1
        Dim U As UserContextData = Nothing  '目的のユーザコンテキストのインスタンス'
        Dim glistData As KomonsakiGroupList
        Dim glistClt As KomonsakiGroupListCollection
        Dim dr As DataRow
        Dim ToJigyoNendo As Date

        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        glistClt = GetKomonsakiGroupListWithConnection(UserContext, UserContext.Komonsaki.NaibuID, con, tran)

        For I As Integer = glistClt.Count - 1 To 0 Step -1
            glistData = glistClt.GetKomonsakiGroupListData(I)
            ' Rows(0) is read directly, so the ShoriKbn query must return at least one row for
            ' each group member.
            dr = KomonsakiUtilDac.GetShoriKbn(UserContext.JimushoID, glistData.NaibuID,
                                              SubSystemID, con, tran).Tables(0).Rows(0)
            '処理区分の事前チェック'
            '使用フラグがTrue,開始月度と終了月度に値が入っている'

            If NullReplace.NBool(dr("SubSystemUseFlg")) And IsDate(dr("FromJigyoNendo")) _
                 And IsDate(dr("ToJigyoNendo")) Then
                FromJigyoNendo = CDate(dr("FromJigyoNendo"))
                ToJigyoNendo = CDate(dr("ToJigyoNendo"))
                DataVersion = NullReplace.NInt(dr("DataVersion"))

                '----------------------------------------------------------------------------------
                '膨大な処理の為、最新のバージョンで存在する場合のみ、SQL発行処理を行う'
                '1.バージョンが最も大きい'
                '2.バージョンが同じ場合は内部IDが最も大きい'
                If Not (DataVersion > LastedDataVersion Or _
                    (DataVersion = LastedDataVersion And glistData.NaibuID > LastedNaibuID)) Then
                    Continue For
                End If
                '-----------------------------------------------------------------------------------

                If Format(FromJigyoNendo, "yyyyMMdd") = Format(UserContext.Komonsaki.FromJigyoNendo, "yyyyMMdd") And _
                    Format(ToJigyoNendo, "yyyyMMdd") = Format(UserContext.Komonsaki.ToJigyoNendo, "yyyyMMdd") Then

                    '顧問先データの存在を確認する'
                    If HasKomonsakiData2WithConnection(UserContext, glistData.NaibuID, _
                                                       SubSystemID, DataVersion, con, tran) = True Then
                        '顧問先データがない'
                        Continue For
                    End If

                    'サブシステム内部IDを使用し、ユーザコンテキストの取得を行う'
                    Dim submonD As SubSystemKomonSearchData
                    Dim shimebi() As Integer
                    ' Both reads use the same connection and transaction as the checks above;
                    ' shimebi index 0 is the month and index 1 the day.
                    submonD = KomonsakiUtilDac.GetSubSystemKomonData(UserContext.JimushoID, glistData.NaibuID, SubSystemID, DataVersion, con, tran)
                    shimebi = KomonsakiUtilDac.GetShimebi(UserContext.JimushoID, glistData.NaibuID, con, tran, 0)

                    '雛形となるユーザコンテキストのコピーを作る
                    U = Copy2NewUserContext(UserContext)
                    U.SubSystemID = SubSystemID
                    U.SubSystemVersion = DataVersion
                    U.Komonsaki.NaibuID = submonD.NaibuID
                    U.Komonsaki.FromBasicJigyoNendo = submonD.FromBasicJigyoNendo
                    U.Komonsaki.ToBasicJigyoNendo = submonD.ToBasicJigyoNendo
                    U.Komonsaki.FromJigyoNendo = submonD.FromJigyoNendo
                    U.Komonsaki.ToJigyoNendo = submonD.ToJigyoNendo
                    U.Komonsaki.ShimebiMonth = shimebi(0)
                    U.Komonsaki.ShimebiDay = shimebi(1)

                    LastedDataVersion = DataVersion
                    LastedNaibuID = glistData.NaibuID

                End If
            End If
        Next

        Return U

    End Function
    ''' <summary>
    ''' サブシステムパスワード有効の際に必要な処理年度を取得する関数　KS部分単体のみの為単体サブシステム
    ''' で単体起動した場合のみに適用
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <returns>各サブシステムバージョン年度をユーザコンテキストにしたもの</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetUserContextData(ByVal UserContext As UserContextData) As UserContextData
        ' When GetKomonsakiSubsyStemInfo finds no row, the original instance is returned, not a
        ' copy. Otherwise a copy is returned whose KomonsakiID, Name, basic JigyoNendo range and
        ' Shimebi come from row 0. For the listed SubSystemIDs, its JigyoNendo range and
        ' SubSystemVersion are replaced as well.
        Dim ds As DataSet
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        Dim U As UserContextData

        ds = KomonsakiUtilDac.GetKomonsakiSubsyStemInfo(UserContext)

        If ds.Tables(0).Rows.Count < 1 Then
            Return UserContext
        End If

        U = Copy2NewUserContext(UserContext)
        With U

            With .Komonsaki
                .KomonsakiID = NullReplace.NStr(ds.Tables(0).Rows(0).Item("KomonsakiID"))
                .Name = NullReplace.NStr(ds.Tables(0).Rows(0).Item("KomonsakiName"))

                ' The row's FromJigyoNendo and ToJigyoNendo go to the Basic fields; a DBNull
                ' leaves the copied value in place rather than clearing it.
                If ds.Tables(0).Rows(0).Item("FromJigyoNendo") IsNot DBNull.Value Then
                    .FromBasicJigyoNendo = _
                        CDate(ds.Tables(0).Rows(0).Item("FromJigyoNendo"))
                End If

                If ds.Tables(0).Rows(0).Item("ToJigyoNendo") IsNot DBNull.Value Then
                    .ToBasicJigyoNendo = _
                        CDate(ds.Tables(0).Rows(0).Item("ToJigyoNendo"))
                End If
                .ShimebiMonth = NullReplace.NInt(ds.Tables(0).Rows(0).Item("ShimebiMonth"))
                .ShimebiDay = NullReplace.NInt(ds.Tables(0).Rows(0).Item("ShimebiDay"))

                ' Matches only the exact strings listed; for any other SubSystemID the copy keeps
                ' the template's JigyoNendo range and SubSystemVersion.
                Select Case UserContext.SubSystemID
                    Case "Koj", "Kkt", "Shz", "Hts", "Gsk", "Htt",
                         "Kus", "Jgs", "Nen", "Hcs", "Zai", "Nky", "Szk"
                        'サブシステム管理と内部IDが一致している場合

                        If ds.Tables(0).Rows(0)("SubSystemFromJigyoNendo") Is DBNull.Value = False Then
                            .FromJigyoNendo = CDate(ds.Tables(0).Rows(0)("SubSystemFromJigyoNendo"))
                        End If

                        If ds.Tables(0).Rows(0)("SubSystemToJigyoNendo") Is DBNull.Value = False Then
                            .ToJigyoNendo = CDate(ds.Tables(0).Rows(0)("SubSystemToJigyoNendo"))
                        End If

                        U.SubSystemVersion = NullReplace.NInt(ds.Tables(0).Rows(0)("DataVersion"))

                End Select

            End With

        End With

        Return U
    End Function

    ''' <summary>
    ''' 通年情報を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="KomonsakiID">顧問先ID</param>
    ''' <returns>取得結果</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetTounenKomonsakiInfo(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As DataSet
        Dim KomonsakiUtilDac As New KomonsakiUtilDac

        ' Looks up by KomonsakiID only; IsTounen adds the NaibuID comparison on top of this.
        Return KomonsakiUtilDac.GetTounenKomonsakiInfo(UserContext.JimushoID, KomonsakiID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' 通年かどうか判定する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="NaibuID">判定する内部ID</param>
    ''' <returns>取得結果</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function IsTounen(ByVal UserContext As UserContextData, ByVal NaibuID As Integer) As Boolean
        ' True only when the first row of the Tounen info's table named Table has a NaibuID equal
        ' to the argument; a Nothing DataSet or an empty table gives False. Example: if the
        ' KomonsakiID of 30 has a Tounen row with NaibuID 30, the result is True; with NaibuID 25
        ' it is False.
        Dim ds As DataSet
        Dim KomonsakiID As String

        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        KomonsakiID = KomonsakiUtilDac.GetKomonsakiID(UserContext.JimushoID, NaibuID, Nothing, Nothing, 0)

        ds = KomonsakiUtilDac.GetTounenKomonsakiInfo(UserContext.JimushoID, KomonsakiID, Nothing, Nothing, 0)
        If ds Is Nothing Then
            Return False
        End If

        If ds.Tables("Table").Rows.Count = 0 Then
            Return False
        End If

        ' CInt throws on a DBNull NaibuID, and that exception reaches the caller.
        If CInt(ds.Tables("Table").Rows(0)("NaibuID")) <> NaibuID Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' 税理士情報を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="ZeirishiName">税理士名</param>
    ''' <returns>取得結果</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetZeirishiInfo(ByVal UserContext As UserContextData, ByVal ZeirishiName As String) As DataSet
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        ' Filters by JimushoID and ZeirishiName; IsDaihyoZeirishi calls a one-argument overload of
        ' the same DAC method instead.
        Return KomonsakiUtilDac.GetZeirishiInfo(UserContext.JimushoID, ZeirishiName, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' 事業所全体において同一の顧問先がないか確認する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="KomonsakiID">顧問先番号</param>
    ''' <returns>顧問先一覧</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetDuplicationKomonsaki(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As KomonsakiGroupListCollection
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        ' Nothing is removed from this list here, unlike the copy filtered inside
        ' DuplicateKomonsakiID.
        Return KomonsakiUtilDac.GetDuplicationKomonsaki(UserContext, KomonsakiID)

    End Function

    ''' <summary>
    ''' 顧問先管理台帳より規定値を呼び出す
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト情報</param>
    ''' <returns>顧問先管理台帳情報</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function GetKomonsakiValue(ByVal UserContext As UserContextData) As DataSet
        Dim ds As DataSet
        Dim KomonsakiUtilDac As KomonsakiUtilDac

        ' KomonsakiID comes from the context, so the context must already hold the Komonsaki whose
        ' values are wanted.
        Dim jimushoid As String = UserContext.JimushoID
        Dim komonsakiid As String = UserContext.Komonsaki.KomonsakiID

        KomonsakiUtilDac = New KomonsakiUtilDac
        ds = KomonsakiUtilDac.GetKomonsakiValue(jimushoid, komonsakiid, Nothing, Nothing)

        Return ds

    End Function
    ''' <summary>
    ''' マイナンバー顧問先番号編集（マイナンバーデータベース内の顧問先番号を更新）
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="komonsakiID">顧問先ID（変更したい顧問先番号）</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Sub UpdateMyNumberKomonsakiID(ByVal userContext As UserContextData,
                                         ByVal komonsakiID As String)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim DBDac As New MyNumberUtilDac          'DAC
        ' Uses the separate NMDB database, so this update is not part of any Pap05DB transaction.
        ' An error is rolled back and rethrown to the caller.
        Dim Con As New SqlConnection     'DB用コネクション
        Dim Trans As SqlTransaction

        Try
            'デ-タベースオープン'
            Con = Connection.Create("NMDB")
            Con.Open()

            Trans = Con.BeginTransaction

            DBDac.UpdateMyNumberKomonsakiID(userContext, komonsakiID, Con, Trans)

            Trans.Commit()

        Catch ex As Exception
            'エラー終了
            If Trans IsNot Nothing Then Trans.Rollback()
            Throw ex
        Finally
            If Con IsNot Nothing Then
                Con.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' マイナンバーデータの削除
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="delKomonsakiIDList">削除顧問先IDリスト</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Sub DeleteMyNumber(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
        '----------------------------------------------------------------------
        'DAC宣言
        '----------------------------------------------------------------------
        Dim Dac As New MyNumberUtilDac          'DAC
        ' All IDs are deleted in one NMDB transaction, so one failure rolls back the earlier
        ' deletions. The exception is rethrown, unlike the Pap05DB delete methods above, which
        ' swallow errors.
        Dim con As New SqlConnection     'DB用コネクション
        Dim tran As SqlTransaction

        Try
            'デ-タベースオープン'
            con = Connection.Create("NMDB")
            con.Open()

            tran = con.BeginTransaction

            For i As Integer = 0 To delKomonsakiIDList.Count - 1
                Dac.DeleteMyNumber(userContext, NullReplace.NStr(delKomonsakiIDList(i)), con, tran)
            Next

            tran.Commit()

        Catch ex As Exception
            '例外が発生したらロールバック'
            If tran IsNot Nothing Then tran.Rollback()
            Throw ex
        Finally
            If con IsNot Nothing Then
                con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 優先する顧問先マスタの最終サブシステムの内部IDを取得する。
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="komonsakiID"></param>
    ''' <param name="subsystemID"></param>
    ''' <param name="con"></param>
    ''' <param name="trans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLastNaibuID(ByVal userContext As UserContextData,
                                    ByVal komonsakiID As String,
                                    ByVal subsystemID As String,
                                    Optional ByVal con As SqlConnection = Nothing,
                                    Optional ByVal trans As SqlTransaction = Nothing) As Integer
        ' Finds the current-year record for komonsakiID and takes its NaibuID. It then scans that
        ' NaibuID's group from the last entry to the first. The first entry whose ShoriKbn marks
        ' subsystemID as in use supplies the result, taken from ShoriInfo.NaibuID. Returns 0 when
        ' there is no current-year record or no entry uses the subsystem.
        Dim dac As New KomonsakiUtilDac
        Dim findDs As New DataSet
        Dim retInt As Integer = 0
        Dim glistClt As KomonsakiGroupListCollection
        Dim newConnection As SqlConnection
        Dim newTrans As SqlTransaction
        Dim naibuid As Integer
        Dim uc As New UserContextData

        Try

            ' A transaction is used only together with a caller connection; a transaction passed
            ' without a connection is ignored.
            If con Is Nothing Then
                newConnection = Nothing
                newTrans = Nothing
            Else
                newConnection = con
                newTrans = trans
            End If

            findDs = dac.GetKomonsakiCurrentYearData(userContext, komonsakiID, newConnection, newTrans)

            ' Only the first current-year row is used when several are returned.
            If findDs.Tables(0).Rows.Count < 1 Then

                Return retInt

            Else

                naibuid = NullReplace.NInt(findDs.Tables(0).Rows(0).Item("NaibuID"))

                ' グループ情報取得
                glistClt = GetKomonsakiGroupListWithConnection(userContext, naibuid, newConnection, newTrans)

                ' 最大の内部IDを持つ顧問先を検索
                For i As Integer = glistClt.Count - 1 To 0 Step -1
                    ' 最大のNaibuIDを持つ顧問先を設定
                    uc.Komonsaki.NaibuID = glistClt.GetKomonsakiGroupListData(i).NaibuID

                    ' 顧問先情報取得
                    ' サブシステム使用区分がTrueの場合に処理実行
                    Dim ShoriInfo As ShoriKbnData = ShoriKbnInfo(uc).GetShoriKbnData(subsystemID)
                    If NullReplace.NBool(ShoriInfo.SubSystemUseFlg) = True Then
                        retInt = NullReplace.NInt(ShoriInfo.NaibuID)
                        Exit For            ' 実行後にループ終了
                    End If
                Next

                Return retInt

            End If

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
            Throw ex
        Finally
            dac = Nothing
        End Try

    End Function
    ''' <summary>
    '''  顧問先IDとサブシステムIDを条件にデータを取得します。
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="komonsakiID"></param>
    ''' <param name="subsystemID"></param>
    ''' <param name="con"></param>
    ''' <param name="trans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKomonsakiSubSystemInfo(ByVal userContext As UserContextData,
                                                ByVal komonsakiID As ArrayList,
                                                ByVal subsystemID As ArrayList,
                                                Optional ByVal con As SqlConnection = Nothing,
                                                Optional ByVal trans As SqlTransaction = Nothing) As DataSet

        ' Passes straight through to the DAC with the same connection rule as GetLastNaibuID;
        ' errors are logged at Error level and rethrown.
        Dim dac As New KomonsakiUtilDac
        Dim findDs As New DataSet
        Dim newConnection As SqlConnection
        Dim newTrans As SqlTransaction

        Try

            If con Is Nothing Then
                newConnection = Nothing
                newTrans = Nothing
            Else
                newConnection = con
                newTrans = trans
            End If

            findDs = dac.GetKomonsakiSubsyStemInfo(userContext, komonsakiID, subsystemID, newConnection, newTrans)

            Return findDs

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
            Throw ex
        Finally
            dac = Nothing
        End Try

    End Function

    ''' <summary>
    '''  内部IDとサブシステムIDを条件にデータを取得します。
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="naibuID"></param>
    ''' <param name="subsystemID"></param>
    ''' <param name="con"></param>
    ''' <param name="trans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKomonsakiSubSystemInfoByNaibuID(ByVal userContext As UserContextData,
                                                ByVal naibuID As ArrayList,
                                                ByVal subsystemID As ArrayList,
                                                Optional ByVal con As SqlConnection = Nothing,
                                                Optional ByVal trans As SqlTransaction = Nothing) As DataSet

        ' Same as GetKomonsakiSubSystemInfo but keyed by a NaibuID list.
        ' GetKomonsakiSubSystemInfoByNaibuID2 runs the same DAC query and then rewrites rows.
        Dim dac As New KomonsakiUtilDac
        Dim findDs As New DataSet
        Dim newConnection As SqlConnection
        Dim newTrans As SqlTransaction

        Try

            If con Is Nothing Then
                newConnection = Nothing
                newTrans = Nothing
            Else
                newConnection = con
                newTrans = trans
            End If

            findDs = dac.GetKomonsakiSubSystemInfoByNaibuID(userContext, naibuID, subsystemID, newConnection, newTrans)

            Return findDs

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
            Throw ex
        Finally
            dac = Nothing
        End Try
    End Function

    ''' <summary>
    '''  内部IDとサブシステムIDを条件にデータを取得します。EPAP4用 複製した顧問先の情報を複写元の情報に置換
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="naibuID"></param>
    ''' <param name="subsystemID"></param>
    ''' <param name="con"></param>
    ''' <param name="trans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetKomonsakiSubSystemInfoByNaibuID2(ByVal userContext As UserContextData,
                                                ByVal naibuID As ArrayList,
                                                ByVal subsystemID As ArrayList,
                                                Optional ByVal con As SqlConnection = Nothing,
                                                Optional ByVal trans As SqlTransaction = Nothing) As DataSet

        ' Runs the same query as GetKomonsakiSubSystemInfoByNaibuID. Then, for each row that is
        ' not Cmm, it walks back from the row's NaibuID through ZennenNaibuID links within the
        ' same KomonsakiID and subsystem, until it reaches an ID whose subsystem table holds data.
        ' The row's NaibuID and DataVersion are rewritten to that ID. Only the returned DataSet
        ' changes; nothing is written to the database.
        Dim dac As New KomonsakiUtilDac
        Dim findDs As DataSet
        Dim newConnection As SqlConnection
        Dim newTrans As SqlTransaction
        Dim dsKomons As DataSet         '複製されていない元の顧問先情報'

        Try
            If con Is Nothing Then
                newConnection = Nothing
                newTrans = Nothing
            Else
                newConnection = con
                newTrans = trans
            End If

            findDs = dac.GetKomonsakiSubSystemInfoByNaibuID(userContext, naibuID, subsystemID, newConnection, newTrans)

            If findDs.Tables(0).Rows.Count < 1 Then
                Return findDs
            End If

            Dim alKomonsaki As ArrayList
            ' Maps the requested NaibuIDs to KomonsakiIDs and loads every subsystem row for those
            ' KomonsakiIDs. That is the pool the walk below searches.
            alKomonsaki = dac.GetNaibuIDToKomonsakiID(userContext, naibuID, newConnection, newTrans)
            dsKomons = dac.GetKomonsakiSubsyStemInfo(userContext, alKomonsaki, subsystemID, newConnection, newTrans)

            Dim dr As DataRow
            For Each dr In findDs.Tables(0).Rows
                Dim FromSS As String
                Dim FromV As Integer
                Dim TargetNaibuID As Integer
                Dim FindRow As DataRow()


                FromSS = NullReplace.NStr(dr("SubSystemID"))
                FromV = NullReplace.NInt(dr("DataVersion"))
                TargetNaibuID = NullReplace.NInt(dr("NaibuID"))
                'コピーした顧問先情報とそうでないものを選択する。
                If FromSS = "Cmm" Then
                    Continue For
                End If

                ' Finds this row's KomonsakiID through the pool; a row whose NaibuID and subsystem
                ' are not in the pool is left as it is.
                FindRow = dsKomons.Tables(0).Select("NaibuID = " + TargetNaibuID.ToString + " and SubSystemID = '" + FromSS + "'")

                If FindRow.Length > 0 Then
                    Dim FromKomonsakiID As String
                    Dim TargetKomIDRow As DataRow()
                    FromKomonsakiID = NullReplace.NStr(FindRow(0)("KomonsakiID"))

                    ' All pool rows for that KomonsakiID and subsystem, newest FromJigyoNendo
                    ' first; only the first one whose NaibuID equals TargetNaibuID starts the
                    ' walk.
                    TargetKomIDRow = dsKomons.Tables(0).Select("KomonsakiID = '" + FromKomonsakiID + "' and SubSystemID = '" + FromSS + "'", "FromJigyoNendo DESC")

                    If TargetKomIDRow.Length > 0 Then
                        Dim searchData As Object   '新しいデータから顧問先IDを遡り、複写元の存在する元内部IDを検索'

                        For i As Integer = 0 To TargetKomIDRow.Length - 1
                            If NullReplace.NInt(TargetKomIDRow(i)("NaibuID")) = TargetNaibuID Then
                                searchData = TargetNaibuID
                                Do
                                    If searchData Is DBNull.Value Then
                                        Exit Do
                                    End If
                                    'バージョンの情報を遡る
                                    FindRow = dsKomons.Tables(0).Select("KomonsakiID = '" + FromKomonsakiID + "' and SubSystemID = '" + FromSS + "'and NaibuID = " + NullReplace.NInt(searchData).ToString)
                                    If FindRow.Length = 0 Then
                                        Exit Do
                                    End If
                                    ' FromV is updated from each pool row found, and its final
                                    ' value is the version written back if the row is rewritten.
                                    FromV = NullReplace.NInt(FindRow(0)("DataVersion"))
                                    Dim tblName As String
                                    ' The table name depends on subsystem and version. Hts with
                                    ' version 2019 gives M_HtsBasicInfo2019, Kkt 2019 gives
                                    ' M_KktBase2019, and Koj 2019 gives T_KojBase2019. Shz always
                                    ' gives T_ShzBase2005, and any other subsystem, such as Xyz,
                                    ' gives M_XyzBasicInfo with no version.
                                    Select Case FromSS
                                        Case "Hcs", "Hts", "Nen", "Szk"
                                            tblName = "M_" & FromSS & "BasicInfo" & FromV.ToString

                                        Case "Kkt"
                                            tblName = "M_" & FromSS & "Base" & FromV.ToString
                                        Case "Koj"
                                            tblName = "T_" & FromSS & "Base" & FromV.ToString
                                        Case "Shz"
                                            tblName = "T_" & FromSS & "Base2005"
                                        Case Else
                                            tblName = "M_" & FromSS & "BasicInfo"
                                    End Select

                                    '顧問先データを検索し見つかった場合データバージョンを差し替える'
                                    If dac.ExistTableDataByNaibuID(userContext, tblName, NullReplace.NInt(searchData), Nothing, Nothing) = True Then
                                        Exit Do
                                    End If

                                    '内部IDを再設定し次の顧問先に遡る'
                                    searchData = FindRow(0).Item("ZennenNaibuID")

                                Loop


                                '一致しない場合には内部ID,データベースバージョンの書き換え'
                                If searchData IsNot DBNull.Value AndAlso
                                    TargetNaibuID <> NullReplace.NInt(searchData) Then
                                    dr("NaibuID") = searchData
                                    dr("DataVersion") = FromV

                                End If
                                Exit For
                            End If
                        Next

                    End If

                End If
            Next

            Return findDs

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
            Throw ex
        Finally
            dac = Nothing
        End Try
    End Function

    ''' <summary>
    '''     マイナンバーへ複製 'マイナンバーへのデータ複写を行う為'
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="fromKomonsakiID"></param>
    ''' <param name="toKomonsakiID"></param>
    ''' <remarks></remarks>
    Public Sub CopyMyNumber(ByVal userContext As UserContextData, _
                            ByVal fromKomonsakiID As String, _
                            ByVal toKomonsakiID As String)

        Dim dac As New KomonsakiUtilDac
        ' One DAC call copies from fromKomonsakiID to toKomonsakiID, with no caller connection or
        ' transaction.
        dac.CopyMyNumber(userContext, fromKomonsakiID, toKomonsakiID, Nothing, Nothing)

        dac = Nothing

    End Sub


    ''' <summary>
    '''     マイナンバーへ複製 'マイナンバーへのデータ複写を行う為 1はコピー0は複製しない'
    ''' </summary>
    ''' <param name="numberCopyDatas"></param>
    ''' <remarks></remarks>
    Public Sub CopyMyNumber2(ByVal userContext As UserContextData,
                            ByVal fromKomonsakiID As String,
                            ByVal toKomonsakiID As String,
                            ByVal numberCopyDatas As List(Of FwkNumberCopyData))

        Dim dac As New KomonsakiUtilDac
        ' Same as CopyMyNumber, with numberCopyDatas passed through to the DAC unchanged.
        dac.CopyMyNumber2(userContext, fromKomonsakiID, toKomonsakiID, numberCopyDatas, Nothing, Nothing)

        dac = Nothing

    End Sub

    ''' <summary>
    ''' 代表税理士を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="kanyoZeirishiName">関与税理士名</param>
    ''' <returns>True:代表税理士である場合、False:代表税理士でない場合</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function IsDaihyoZeirishi(userContext As UserContextData, kanyoZeirishiName As String) As Boolean
        ' True when any row of M_CmmZeirishiInfo has Renban 1 and a ZeirishiName equal to
        ' kanyoZeirishiName as decided by Strings.Equals. False when there is no JimushoID or no
        ' row. Field(Of Int32) throws if Renban is DBNull.
        If userContext.JimushoID Is Nothing Then
            Return False
        End If
        Dim dac As New KomonsakiUtilDac
        Dim ds As DataSet = dac.GetZeirishiInfo(userContext.JimushoID)
        ' 表示順1　代表者情報を取得する。　
        ' 取得データが無い場合、デフォルトはFalse
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Dim ret As Boolean

        ret = ds.Tables("M_CmmZeirishiInfo").AsEnumerable().Any(
          Function(r) r.Field(Of Int32)("Renban") = 1 AndAlso Strings.Equals(NullReplace.NStr(r("ZeirishiName")), kanyoZeirishiName))

        ds = Nothing
        Return ret

    End Function

    ''' <summary>
    ''' 登録しようとしている関与税理士ごとに税理士法人判定を行う
    ''' </summary>
    ''' <param name="userContext">処理対象User</param>
    ''' <returns>判定フラグ</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetJimushoName(userContext As UserContextData, kanyoZeirishiName As String) As String

        ' Returns the JimushoName, except when the Jimusho is not a corporation (ZeirishiHoujinKbn
        ' False) and kanyoZeirishiName belongs to the Renban-1 Zeirishi, in which case it returns
        ' empty. It is also empty when the name is blank after RemoveSpace or when the Jimusho
        ' data is not exactly one row. The result is cut with Strings.MidB from position 1 for 40.
        Dim jimushoName As String = String.Empty

        ' 関与税理士名が空の場合、空で返す

        If Strings.RemoveSpace(kanyoZeirishiName).Equals(String.Empty) Then
            Return String.Empty
        End If

        ' 事務所データを呼び出し、区分情報を取得する

        Dim dac As New FwkCmmJimushoInfoDac
        Dim retData = dac.GetData(userContext)
        Dim chkData As Boolean
        If retData Is Nothing OrElse retData.CmmJimushoInfoDs Is Nothing OrElse
            retData.CmmJimushoInfoDs.Tables(0).Rows.Count <> 1 Then
            Return String.Empty
        End If
        ' Assigning the column to a Boolean converts implicitly; a DBNull value throws here.
        chkData = retData.CmmJimushoInfoDs.Tables(0).Rows(0)("ZeirishiHoujinKbn")
        ' 区分による判定
        If chkData = True Then
            '区分が税理士法人である場合
            '事務所名を事務所情報より取得し返却する

            jimushoName = NullReplace.NStr(retData.CmmJimushoInfoDs.Tables(0).Rows(0)("JimushoName"))

        Else
            ' 区分が税理士個人である場合
            ' 代表税理士の場合はString.Emptyとし返却する
            ' 代表税理士でない場合は事務所名を事務所情報より取得し返却する

            If IsDaihyoZeirishi(userContext, kanyoZeirishiName) = True Then
                ' 代表税理士
                jimushoName = String.Empty
            Else
                ' 代表税理士ではない

                jimushoName = NullReplace.NStr(retData.CmmJimushoInfoDs.Tables(0).Rows(0)("JimushoName"))
            End If

        End If
        retData = Nothing
        Return Strings.MidB(jimushoName, 1, 40)

    End Function

    ''' <summary>
    ''' 登録しようとしている関与税理士ごとに税理士名を返す
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="kanyoZeirishiName">関与税理士</param>
    ''' <returns>関与税理士名</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetZeirishiName(userContext As UserContextData, kanyoZeirishiName As String, ByVal kanyoZeirishiKataGaki As String, ByVal isChokusetsuJyunin As Boolean) As String

        ' Builds KataGaki, a full-width space and the name, or just the name when KataGaki is
        ' blank after RemoveSpace. The fixed suffix is appended when isChokusetsuJyunin is True,
        ' and a blank name gives an empty result. Example: with KataGaki K, name N and direct
        ' engagement, the result is K, full-width space, N, then the suffix. userContext is not
        ' used. Strings.MidB cuts the result from position 1 for 40.
        Dim zeirishiName As String = String.Empty

        ' 関与税理士名が空の場合、空で返す
        If String.IsNullOrEmpty(kanyoZeirishiName) OrElse String.IsNullOrEmpty(Strings.RemoveSpace(kanyoZeirishiName)) Then
            zeirishiName = String.Empty
        Else
            If String.IsNullOrEmpty(kanyoZeirishiKataGaki) OrElse String.IsNullOrEmpty(Strings.RemoveSpace(kanyoZeirishiKataGaki)) Then
                If isChokusetsuJyunin Then
                    zeirishiName = kanyoZeirishiName & "（直接受任）"
                Else
                    zeirishiName = kanyoZeirishiName
                End If
            Else
                If isChokusetsuJyunin Then
                    zeirishiName = kanyoZeirishiKataGaki & "　" & kanyoZeirishiName & "（直接受任）"
                Else
                    zeirishiName = kanyoZeirishiKataGaki & "　" & kanyoZeirishiName
                End If
            End If
        End If

        Return Strings.MidB(zeirishiName, 1, 40)

    End Function

    ''' <summary>
    ''' 登録しようとしている関与税理士ごとに事務所名を返す
    ''' </summary>
    ''' <param name="userContext">処理対象User</param>
    ''' <returns>判定フラグ</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetKomonsakiJimushoName(ByVal userContext As UserContextData) As String

        ' Reads the KanyoZeirishi settings and the Komonsaki info for the context's NaibuID. When
        ' JimushoNameOutputKbn is set, the stored JimushoNameOutput is returned as it is;
        ' otherwise GetJimushoName derives the name from the Komonsaki's KanyoZeirishi. Both
        ' tables must have a row 0, or the access throws.
        Dim jimushoName As String = String.Empty

        Dim kanyoZeirishiKanriDs As DataSet
        Dim komonsakiKanyoZeirishiDs As DataSet
        Dim dao As New KomonsakiUtilDac
        kanyoZeirishiKanriDs = dao.GetKanyoZeirishiInfo(userContext.JimushoID, userContext.Komonsaki.NaibuID)
        komonsakiKanyoZeirishiDs = dao.GetKomonsakiInfoAllByNaibuID(userContext.JimushoID, userContext.Komonsaki.NaibuID)


        Dim jimushoNameOutputKbn As Boolean = CBool(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("JimushoNameOutputKbn"))
        If jimushoNameOutputKbn Then
            jimushoName = NullReplace.NStr(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("JimushoNameOutput"))
        Else
            jimushoName = GetJimushoName(userContext, NullReplace.NStr(komonsakiKanyoZeirishiDs.Tables("KomonsakiInfo").Rows(0)("KanyoZeirishi")))
        End If

        dao = Nothing
        kanyoZeirishiKanriDs.Dispose()
        komonsakiKanyoZeirishiDs.Dispose()

        Return jimushoName

    End Function

    ''' <summary>
    ''' 登録しようとしている関与税理士ごとに税理士名を返す
    ''' </summary>
    ''' <param name="userContext">処理対象User</param>
    ''' <returns>税理士名</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetKomonsakiZeirishiName(ByVal userContext As UserContextData) As String

        ' Same structure as GetKomonsakiJimushoName: a stored ZeirishiNameOutput wins when
        ' ZeirishiNameOutputKbn is set. Otherwise GetZeirishiName builds the name from
        ' KanyoZeirishi, ZeirishiKatagaki and ZeirishiChokujyu.
        Dim zeirishiName As String = String.Empty

        Dim kanyoZeirishiKanriDs As DataSet
        Dim komonsakiKanyoZeirishiDs As DataSet
        Dim dao As New KomonsakiUtilDac
        kanyoZeirishiKanriDs = dao.GetKanyoZeirishiInfo(userContext.JimushoID, userContext.Komonsaki.NaibuID)
        komonsakiKanyoZeirishiDs = dao.GetKomonsakiInfoAllByNaibuID(userContext.JimushoID, userContext.Komonsaki.NaibuID)


        Dim ZeirishiNameOutputKbn As Boolean = CBool(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("ZeirishiNameOutputKbn"))
        If ZeirishiNameOutputKbn Then
            zeirishiName = NullReplace.NStr(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("ZeirishiNameOutput"))
        Else
            zeirishiName = GetZeirishiName(userContext, NullReplace.NStr(komonsakiKanyoZeirishiDs.Tables("KomonsakiInfo").Rows(0)("KanyoZeirishi")), NullReplace.NStr(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("ZeirishiKatagaki")), CBool(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("ZeirishiChokujyu")))
        End If


        dao = Nothing
        kanyoZeirishiKanriDs.Dispose()
        komonsakiKanyoZeirishiDs.Dispose()

        Return zeirishiName

    End Function

    ''' <summary>
    ''' ＤＳＳ用代理人名を返す
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="jimushoName">事務所名</param>
    ''' <param name="zeirishiName">税理士名</param>
    ''' <returns>代理人名</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetDssZeirishiName(ByVal userContext As UserContextData, ByVal jimushoName As String, ByVal zeirishiName As String) As String

        ' Converts the text to full-width with StrConv and keeps the first 30 characters. A blank
        ' Zeirishi name gives the Jimusho name only, and a blank Jimusho name gives the Zeirishi
        ' name only. When both are present the result is the Jimusho name, a full-width slash and
        ' the Zeirishi name; for J and Z that is the wide form of J／Z. userContext is not used.
        If String.IsNullOrEmpty(zeirishiName) OrElse String.IsNullOrEmpty(Strings.RemoveSpace(zeirishiName)) Then
            Return Left(StrConv(jimushoName, vbWide), 30)
        Else
            If String.IsNullOrEmpty(jimushoName) OrElse String.IsNullOrEmpty(Strings.RemoveSpace(jimushoName)) Then
                Return Left(StrConv(zeirishiName, vbWide), 30)
            Else
                Return Left(StrConv(jimushoName & "／" & zeirishiName, vbWide), 30)
            End If
        End If

    End Function

    ''' <summary>
    ''' 登録しようとしているDSS用代理人名称を返す
    ''' </summary>
    ''' <param name="userContext">処理対象User</param>
    ''' <returns>代理人名称</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetKomonsakiDssZeirishiName(ByVal userContext As UserContextData) As String

        ' A stored DssZeirishiNameOutput wins when its flag is set. Otherwise the helpers build
        ' the Jimusho and Zeirishi names, each reading its own data again, and GetDssZeirishiName
        ' joins them.
        Dim kanyoZeirishiKanriDs As DataSet
        Dim dss_zeirishi_name As String = String.Empty

        Dim dao As New KomonsakiUtilDac
        kanyoZeirishiKanriDs = dao.GetKanyoZeirishiInfo(userContext.JimushoID, userContext.Komonsaki.NaibuID)

        Dim dssZeirishiNameOutputKbn As Boolean = CBool(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("DssZeirishiNameOutputKbn"))
        If dssZeirishiNameOutputKbn Then
            dss_zeirishi_name = NullReplace.NStr(kanyoZeirishiKanriDs.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("DssZeirishiNameOutput"))
        Else
            dss_zeirishi_name = GetDssZeirishiName(userContext, GetKomonsakiJimushoName(userContext), GetKomonsakiZeirishiName(userContext))
        End If

        kanyoZeirishiKanriDs.Dispose()

        Return dss_zeirishi_name

    End Function

    ''' <summary>
    ''' 納税者等への依頼書等への表示税理士名の取得
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <returns>関与税理士名</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetZeirishiNameForZeimuDairi(ByVal userContext As UserContextData) As String
        ' When ZeirishiChokujyu is set, the Komonsaki-level name from GetKomonsakiZeirishiName is
        ' used. Otherwise the Jimusho decides: a corporation gives its JimushoName, and an
        ' individual gives the fixed prefix followed by the Jimusho's ZeirishiName.
        Dim zeirishiName As String = String.Empty
        Dim fwkkomonsakiutildac = New KomonsakiUtilDac
        Dim kanyoZeirishiInfos = fwkkomonsakiutildac.GetKanyoZeirishiInfo(userContext.JimushoID, userContext.Komonsaki.NaibuID)
        Dim zeirishiChokujyu = CBool(kanyoZeirishiInfos.Tables("M_CmmKomonsakiKanyoZeirishiInfo").Rows(0)("ZeirishiChokujyu"))
        If zeirishiChokujyu Then
            zeirishiName = GetKomonsakiZeirishiName(userContext)
        Else
            Dim zeirishiHoujinKbn As Boolean
            Dim jimushoInfoData = New FwkCmmJimushoInfoDac().GetData(userContext)
            zeirishiHoujinKbn = CBool(jimushoInfoData.CmmJimushoInfoDs.Tables(0).Rows(0)("ZeirishiHoujinKbn"))

            If zeirishiHoujinKbn Then
                zeirishiName = NullReplace.NStr(jimushoInfoData.CmmJimushoInfoDs.Tables(0).Rows(0)("JimushoName"))
            Else
                zeirishiName = "税理士　" & NullReplace.NStr(jimushoInfoData.CmmJimushoInfoDs.Tables(0).Rows(0)("ZeirishiName"))
            End If
            jimushoInfoData = Nothing
        End If
        kanyoZeirishiInfos = Nothing

        Return zeirishiName

    End Function


    ''' <summary>
    ''' 税理士法第三十二条依頼書への表示税理士名を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <returns>関与税理士名</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Shared Function GetZeirishiNameForZeirishiho332(ByVal userContext As UserContextData) As String
        ' Uses only the Jimusho data and ignores the Komonsaki's KanyoZeirishi settings. A
        ' corporation gives JimushoName; otherwise the fixed prefix is followed by ZeirishiName,
        ' matching the non-direct branch of GetZeirishiNameForZeimuDairi.
        Dim zeirishiName As String = String.Empty
        Dim thisJimushoInfo As DataSet = New FwkCmmJimushoInfoDac().GetData(userContext).CmmJimushoInfoDs
        Dim zeirishiHoujinKbn As Boolean
        zeirishiHoujinKbn = CBool(thisJimushoInfo.Tables(0).Rows(0)("ZeirishiHoujinKbn"))
        If zeirishiHoujinKbn Then
            zeirishiName = NullReplace.NStr(thisJimushoInfo.Tables(0).Rows(0)("JimushoName"))
        Else
            zeirishiName = "税理士　" & NullReplace.NStr(thisJimushoInfo.Tables(0).Rows(0)("ZeirishiName"))
        End If
        thisJimushoInfo.Dispose()

        Return zeirishiName

    End Function


End Class
