' Handles the Yurikago link: per-user login info, the system master's office link flag and info,
' journal data prepared for auto update, per-client link records and the URL of the number linkage
' service. Most methods build a DAC, pass the office ID from the user context and return its
' result unchanged. The two auto-update journal methods instead open their own connection and
' transaction and run two DAC calls in order on it, committing only if both succeed.
' SetKomonsakiRenkeiKbn does a lookup per element to choose between insert and update.
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data

Imports Microsoft.VisualBasic

''' <summary>
''' ゆりかご関連ロジッククラス
''' </summary>
''' <remarks>ユーザーマスタ、システムマスタに関する処理を行うロジッククラス</remarks>
Public Class FwkYurikagoLogic
    Inherits BusinessLogicBase

    ''' <summary>
    ''' ゆりかご情報（ログインID、パスワード）を取得します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="UserID">ユーザーID</param>
    ''' <returns>ゆりかご情報クラス</returns>
    ''' <remarks>該当ユーザーにゆりかご情報が設定されていない場合は空のゆりかご情報クラスを返します。</remarks>
    ''' <UpdateInfo date="2005/11/15">Create by Base Programming Support Tool</UpdateInfo>
    Public Function GetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String) As YurikagoLoginData
        Dim UserInfoDac As New UserInfoDac
        ' Returns what GetYurikagoLoginInfo yields for the given UserID in the office; this method
        ' adds no check for the empty case described above.
        Return UserInfoDac.GetYurikagoLoginInfo(UserContext.JimushoID, UserID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' ゆりかご情報（ログインID、パスワード）を設定します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="UserID">ユーザーID</param>
    ''' <param name="YurikagoData">ゆりかご情報クラス</param>
    ''' <UpdateInfo date="2005/11/15">Create by Base Programming Support Tool</UpdateInfo>
    Public Sub SetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal YurikagoData As YurikagoLoginData)
        Dim UserInfoDac As New UserInfoDac
        ' Hands the whole YurikagoLoginData to the DAC for the given user, with no validation
        ' here.
        UserInfoDac.SetYurikagoLoginInfo(UserContext.JimushoID, UserID, YurikagoData, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    '''  システムマスタ情報を取得します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <UpdateInfo date="2005/11/15">Create by Base Programming Support Tool</UpdateInfo>
    Public Function GetSystemInfo(ByVal UserContext As UserContextData) As System.Data.DataSet
        Dim SystemInfoDac As New SystemInfoDac
        ' Returns the system master DataSet for the office as the DAC builds it.
        Return SystemInfoDac.GetSystemInfo(UserContext.JimushoID, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' システムマスタ事務所連携区分を設定します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="JimushoRenkeiKbn">事務所連携利用区分（True:利用あり、False:利用なし）</param>
    ''' <UpdateInfo date="2005/11/15">Create by Base Programming Support Tool</UpdateInfo>
    Public Sub SetJimushoRenkeiKbn(ByVal UserContext As UserContextData, ByVal JimushoRenkeiKbn As FwkConst.JimushoRenkeiKbn)
        Dim SystemInfoDac As New SystemInfoDac
        ' The FwkConst enum value goes to the DAC unconverted.
        SystemInfoDac.SetJimushoRenkeiKbn(UserContext.JimushoID, JimushoRenkeiKbn, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' システムマスタ事務所連携情報を設定します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="YurikagoLoginData">ゆりかご情報（ログインID、パスワード）</param>
    ''' <UpdateInfo date="2005/11/08">Create by Base Programming Support Tool</UpdateInfo>
    Public Sub SetJimushoRenkeiInfo(ByVal UserContext As UserContextData, ByVal YurikagoLoginData As YurikagoLoginData)
        Dim SystemInfoDac As New SystemInfoDac
        ' Keyed by the office only, unlike SetLoginSetting, which also takes a user ID.
        SystemInfoDac.SetJimushoRenkeiInfo(UserContext.JimushoID, YurikagoLoginData, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' ゆりかご更新仕訳情報を取得します。
    ''' </summary>
    ''' <returns>更新仕分け情報のデータセット</returns>
    Public Function GetJournalForAutoUpdate(ByVal UserContext As UserContextData) As System.Data.DataSet

        Dim JournalDac As New YurikagoJournalDac
        ' The connection is opened and the transaction begun before Try, so the Catch and Finally
        ' cover the DAC calls and the commit.
        Dim con As System.Data.SqlClient.SqlConnection = Connection.Create("Pap05DB")
        con.Open()
        Dim trn As System.Data.SqlClient.SqlTransaction = con.BeginTransaction()

        Try

            ' The set step must precede the read on the same con and trn, so the read sees the
            ' changes this transaction has just made.
            JournalDac.SetJournalForAutoUpdate(UserContext.JimushoID, con, trn, 0)
            Dim ds As DataSet = JournalDac.GetJournalForAutoUpdate(UserContext.JimushoID, con, trn, 0)

            trn.Commit()
            ' The DataSet is returned after the commit; it is filled and disconnected, so
            ' disposing con in Finally leaves it usable.
            Return ds

        Catch ex As Exception
            ' On any failure both steps are rolled back and the exception goes back to the caller.
            trn.Rollback()
            Throw ex
        Finally
            ' Disposing the connection closes it on both the success and the failure paths.
            con.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' ゆりかご更新仕訳をクリアします
    ''' </summary>
    Public Sub ClearJournalForAutoUpdate(ByVal UserContext As UserContextData)

        Dim JournalDac As New YurikagoJournalDac
        Dim con As System.Data.SqlClient.SqlConnection = Connection.Create("Pap05DB")
        con.Open()
        Dim trn As System.Data.SqlClient.SqlTransaction = con.BeginTransaction()

        Try

            ' Journal rows and the identity are cleared in this order within one transaction, so
            ' either both resets apply or neither does.
            JournalDac.ClearJournalForAutoUpdate(UserContext.JimushoID, con, trn, 0)
            JournalDac.ClearIdentity(UserContext.JimushoID, con, trn, 0)

            trn.Commit()

        Catch ex As Exception
            trn.Rollback()
            Throw ex
        Finally
            con.Dispose()
        End Try

        '2011/11/29 仕訳オートコントロールテーブルのリセットは別のインターフェースで実行されているため不要

    End Sub

    ''' <summary>
    ''' ゆりかご仕訳を更新します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="KomonsakiID">顧問先コード</param>
    Public Sub ClearJournal(ByVal UserContext As UserContextData, ByVal KomonsakiID As String)

        Dim JournalDac As New YurikagoJournalDac
        ' Runs without a shared transaction: Nothing goes where the two auto-update methods above
        ' pass con and trn, and the call is scoped by office and KomonsakiID.
        JournalDac.ClearJournal(UserContext.JimushoID, KomonsakiID, Nothing, Nothing, 0)

        '2011/11/29 仕訳オートコントロールテーブルのリセットは別のインターフェースから実行されているため不要
        '2012/06/08 第3世代実データバージョンアップ時、仕訳オートコントロールテーブルのリセットは必要（DBA.mdt)
        '2012/07/03 2012/06/08に実施したものを戻す（消し忘れでした）

    End Sub

    ''' <summary>
    ''' 顧問先連携情報が登録されているかを返します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="KomonsakiID">顧問先ID</param>
    Public Function GetKomonsakiRenkeiInfo(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As System.Data.DataSet

        Dim KomonsakiRenkeiDac As New KomonsakiRenkeiDac
        ' Returns the raw DataSet; GetKomonsakiRenkeiStatus below runs the same query and maps it
        ' to a status.
        Return KomonsakiRenkeiDac.GetKomonsakiRenkeiInfo(UserContext.JimushoID, KomonsakiID, Nothing, Nothing, 0)

    End Function

    ''' <summary>
    ''' 顧問先連携ステータスを返します
    ''' </summary>
    Public Function GetKomonsakiRenkeiStatus(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As FwkConst.KomonsakiRenkeiStatus

        Dim KomonsakiRenkeiDac As New KomonsakiRenkeiDac
        Dim ds As System.Data.DataSet = KomonsakiRenkeiDac.GetKomonsakiRenkeiInfo(UserContext.JimushoID, KomonsakiID, Nothing, Nothing, 0)

        ' Only the first row is read. A status of "1" maps to Komplete, while "0", any other text
        ' or a DBNull status maps to NoNyuryoku. No row at all yields -1 through the enum return
        ' type.
        If ds.Tables(0).Rows.Count > 0 Then
            Dim KomonsakiRenkeiStatus As String = ds.Tables(0).Rows(0).Item("KomonsakiRenkeiStatus").ToString
            If KomonsakiRenkeiStatus = "0" Then
                Return FwkConst.KomonsakiRenkeiStatus.NoNyuryoku
            ElseIf KomonsakiRenkeiStatus = "1" Then
                Return FwkConst.KomonsakiRenkeiStatus.Komplete
            Else
                'その他　
                Return FwkConst.KomonsakiRenkeiStatus.NoNyuryoku
            End If
        Else
            ' データがない
            Return -1
        End If

    End Function

    ''' <summary>
    ''' 顧問先連携情報の一覧を返します。
    ''' </summary>
    Public Function GetKomonsakiRenkeiList(ByVal UserContext As UserContextData) As System.Data.DataSet

        Dim KomonsakiRenkeiDac As New KomonsakiRenkeiDac
        Return KomonsakiRenkeiDac.GetKomonsakiRenkeiList(UserContext.JimushoID, Nothing, Nothing, 0)

    End Function

    ''' <summary>
    ''' Upserts each element of UpdateData in array order; an empty array writes nothing.
    ''' </summary>
    Public Sub SetKomonsakiRenkeiKbn(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal UpdateData() As KomonsakiRenkeiData)

        Dim KomonsakiRenkeiDac As New KomonsakiRenkeiDac
        Dim flag As Boolean = False
        Dim ds As System.Data.DataSet = Nothing

        For i As Integer = 0 To UpdateData.Length - 1
            flag = False
            ' The lookup and the write for each element are separate calls with no shared
            ' transaction; the key is the office ID from UserContext plus the element's
            ' KomonsakiID.
            ds = KomonsakiRenkeiDac.GetKomonsakiRenkeiInfo(UserContext.JimushoID, UpdateData(i).KomonsakiID, Nothing, Nothing, 0)

            If ds.Tables(0).Rows.Count > 0 Then
                flag = True
            End If

            ' No row found means insert, and an existing row means update.
            Select Case flag
                Case False
                    ' 未設定の場合はINSERT
                    Dim data As KomonsakiRenkeiData = UpdateData(i)
                    KomonsakiRenkeiDac.InsertKomonsakiRenkeiKbn(UserContext.JimushoID, data, Nothing, Nothing, 0)
                Case True
                    ' 設定済の場合はUPDATE
                    Dim data As KomonsakiRenkeiData = UpdateData(i)
                    KomonsakiRenkeiDac.SetKomonsakiRenkeiKbn(UserContext.JimushoID, data, Nothing, Nothing, 0)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' 顧問先連携情報を物理削除します。
    ''' </summary>
    Public Sub DeleteKomonsakiRenkeiKbn(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal KomonsakiID As String)

        Dim KomonsakiRenkeiDac As New KomonsakiRenkeiDac
        ' The office ID used for the delete comes from UserContext, together with the given
        ' KomonsakiID.
        KomonsakiRenkeiDac.DeleteKomonsakiRenkeiKbn(UserContext.JimushoID, KomonsakiID, Nothing, Nothing, 0)

    End Sub

    ''' <summary>
    ''' 個人番号との連携サービスのURLを取得します。
    ''' </summary>
    ''' <param name="usercontext">ユーザコンテキスト</param>
    ''' <returns>URL文字列</returns>
    ''' <remarks>該当URLの個人番号が設定されていない場合は連携サービスの標準URLを返します。</remarks>
    Public Function GetNumberHokankoURL(ByVal usercontext As UserContextData) As String
        Dim wacNumber As New MyNumberUtilDac
        ' Only the office ID is passed; any fallback to the standard URL described above happens
        ' outside this method.
        Return wacNumber.GetNumberHokankoURL(usercontext.JimushoID)
    End Function
    ''' <summary>
    ''' 個人番号との連携サービスのURLを設定します
    ''' </summary>
    ''' <param name="usercontext">ユーザコンテキスト</param>
    ''' <param name="serviceURL">サービスURL</param>
    Public Sub SetNumberHokankoURL(ByVal usercontext As UserContextData, ByVal serviceURL As String)
        Dim wacNumber As New MyNumberUtilDac
        ' Passes the whole user context rather than just the office ID, with Nothing in the last
        ' two arguments.
        wacNumber.SetNumberHokankoURL(usercontext, serviceURL, Nothing, Nothing)
    End Sub

End Class
