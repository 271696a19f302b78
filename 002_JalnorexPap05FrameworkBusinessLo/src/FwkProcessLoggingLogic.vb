' Creates and stores process log records. GetStartLogInfo makes a new record stamped with the
' database server time and a freshly numbered LogNumber, and links it to the calling log's number
' when one is given. EntryLog and its array variants hand records to ProcessLoggingDac.
' EntryLogArray2 builds its own records through GetStartLogInfo before storing them. DeleteOldLog
' passes a day count to the DAC for removal.
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' プロセス操作履歴情報B/L
''' </summary>
''' <history>
'''    PAP05-2304  ログ管理テーブルに出力するユーザ名を変更[C] 2014/06/02
''' </history>
<ClassVersionAttribute("11.10.0")> _
Public Class FwkProcessLoggingLogic

    ''' <summary>
    ''' プロセスログ管理情報を生成し開始日時を付与する
    ''' </summary>
    Public Function GetStartLogInfo(ByVal UserContext As Jalnorex.Pap05.Framework.Data.UserContextData _
                        , ByVal CallLogData As Jalnorex.Pap05.Framework.Data.ProcessLoggingData) As Jalnorex.Pap05.Framework.Data.ProcessLoggingData

        Dim DataAccess As New DataAccess.ProcessLoggingDac
        Dim Saiban As New DataAccess.SaibanDac
        Dim Log As New Data.ProcessLoggingData

        ' The start time comes from the database server, not the local clock.
        Log.StartTime = DataAccess.GetServerDate()
        Log.LogNumber = Saiban.GetLogNumber(UserContext, "LogNumber")
        ' Without a calling log the record gets CallLogNumber 0, and otherwise it points to the
        ' caller's LogNumber.
        If CallLogData Is Nothing Then
            Log.CallLogNumber = 0
        Else
            Log.CallLogNumber = CallLogData.LogNumber
        End If

        Return Log
    End Function

    ''' <summary>
    ''' プロセスログをデータベースに登録する
    ''' </summary>
    ''' <param name="Context">ユーザーコンテキスト</param>
    ''' <param name="LoggingData">ログ登録をするプロセスログ管理情報</param>
    ''' <param name="ClassName">クラス名</param>
    Public Sub EntryLog(ByVal Context As Jalnorex.Pap05.Framework.Data.UserContextData _
                        , ByVal LoggingData As Jalnorex.Pap05.Framework.Data.ProcessLoggingData, ByVal ClassName As String)

        'EntryLog処理
        Dim DataAccess As New DataAccess.ProcessLoggingDac

        DataAccess.EntryLog(Context, LoggingData, ClassName)

    End Sub

    Public Sub EntryLogArray(ByVal Context() As Jalnorex.Pap05.Framework.Data.UserContextData _
                , ByVal LoggingData() As Jalnorex.Pap05.Framework.Data.ProcessLoggingData, ByVal ClassName() As String)

        'EntryLogArray処理
        Dim DataAccess As New DataAccess.ProcessLoggingDac

        ' The three arrays are forwarded as given, with no length check here.
        DataAccess.EntryLogArray(Context, LoggingData, ClassName)

    End Sub


    ''' <summary>
    ''' ログを複数登録する標準的なメソッド
    ''' </summary>
    ''' <param name="ClassName">クラス名の配列</param>
    Public Sub EntryLogArray2(ByVal userContext As Jalnorex.Pap05.Framework.Data.UserContextData, ByVal Context() As Jalnorex.Pap05.Framework.Data.UserContextData _
                , ByVal ClassName() As String)

        'EntryLogArray処理
        Dim DataAccess As New DataAccess.ProcessLoggingDac


        ' One record per context is created here, each with its own number and start time and
        ' CallLogNumber 0, instead of taking records from the caller.
        Dim lst As New List(Of Data.ProcessLoggingData)


        For i As Integer = 0 To Context.Length - 1

            lst.Add(GetStartLogInfo(Context(i), Nothing))
        Next

        DataAccess.EntryLogArray2(Context, lst.ToArray, ClassName)

    End Sub
    ''' <summary>
    ''' プロセスログの削除を行う
    ''' </summary>
    Public Sub DeleteOldLog(ByVal UserContext As Jalnorex.Pap05.Framework.Data.UserContextData _
                            , ByVal DeleteDay As Integer)

        Dim DataAccess As New DataAccess.ProcessLoggingDac

        ' DeleteDay is forwarded unchanged, and any selection by age is done in the DAC.
        DataAccess.DeleteOldLog(UserContext, DeleteDay)

    End Sub

End Class
