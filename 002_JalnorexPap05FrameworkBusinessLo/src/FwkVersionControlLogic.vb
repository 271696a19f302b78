' Turns the version history stored for a subsystem into version data. GetSubSystemVersionHistory
' copies each row's DataVersion, Revision and DisplayVersion into a collection, returning Nothing
' rather than an empty collection when nothing is stored. GetMatchDataVersion picks the data
' version that applies to a fiscal year. Some subsystem IDs get a fixed answer without a database
' read. The rest compare a fiscal-year date with each row's convert judge date and take the first
' row that qualifies, giving -1 when none does.
Imports System
Imports System.Runtime.InteropServices
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Data

Imports Microsoft.VisualBasic

Public Class FwkVersionControlLogic
    Inherits BusinessLogicBase

    ''' <summary>
    ''' サブシステムバージョン情報を取得します
    ''' </summary>
    Public Function GetSubSystemVersionHistory(ByVal UserContext As UserContextData _
                                 , ByVal SubSystemID As String) _
                          As VersionControlDataCollection

        Dim DataAccess As New VersionControlDac
        Dim ResultData As New VersionControlDataCollection
        Dim dsSSVer As System.Data.DataSet
        dsSSVer = DataAccess.GetSubSystemVersionHistory(UserContext.JimushoID, SubSystemID)

        ' Callers receive Nothing here, so they must allow for a missing collection; only the
        ' first table is read.
        If dsSSVer Is Nothing OrElse dsSSVer.Tables(0).Rows.Count = 0 Then
            Return Nothing
        End If
        For i As Integer = 0 To dsSSVer.Tables(0).Rows.Count - 1
            Dim wdataRow As New VersionControlData
            With dsSSVer.Tables(0).Rows(i)
                wdataRow.DataVersion = NullReplace.NInt(.Item("DataVersion")) 'データバージョン
                wdataRow.Revision = NullReplace.NStr(.Item("Revision")) 'リビジョン
                wdataRow.DisplayVersion = NullReplace.NStr(.Item("DisplayVersion")) '表示バージョン
            End With
            ResultData.Add(wdataRow)

        Next

        Return ResultData

    End Function

    ''' <summary>
    ''' 指定したサブシステムバージョン最大値より現在のバーション値を取得する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <param name="FromJigyoNendo">事業年度開始日</param>
    ''' <param name="ToJigyoNendo">事業年度終了日</param>
    ''' <returns>該当するバージョン情報</returns>
    ''' <remarks>
    ''' 事業年度期間を比較し、より適している (事業年度開始日が該当する)、コンバート判定日より前の
    ''' データのバージョン情報が存在する場合、そのデータバージョンを使用するようにする。
    ''' この設定は、データバージョンを変更しない、追加項目のみの場合である。
    ''' </remarks>
    Public Function GetMatchDataVersion(ByVal UserContext As UserContextData, ByVal SubSystemID As String _
    , ByVal FromJigyoNendo As Date, ByVal ToJigyoNendo As Date) As Integer

        Dim dsSSVer As System.Data.DataSet
        Dim wtgtJigyo As DateTime 'コンバート判定日と比較する事業年度キー項目
        Dim retVer As Integer = -1

        Dim obj As New VersionControlDac 'データアクセス

        dsSSVer = Nothing
        Try
            ' A missing or empty SubSystemID fails before any lookup, and the Catch below logs and
            ' rethrows that error.
            If SubSystemID Is Nothing OrElse SubSystemID.Length <= 0 Then
                Throw New Pap05ArgumentException("サブシステムID指定エラー")
            ElseIf SubSystemID.ToUpper = "HTS" Then
                If IsDate(ToJigyoNendo) = False Then  'HTS以外は下の判定へ
                    Throw New Pap05ArgumentException("事業年度指定エラー")
                End If
            Else
                If IsDate(FromJigyoNendo) = False Then
                    Throw New Pap05ArgumentException("事業年度指定エラー")
                End If
            End If

            ' GSK, HTT, JGS, KUS, NKY and ZAI always yield 0 and SHZ yields 2005, all without a
            ' database call; Exit Try still runs the Finally.
            Select Case SubSystemID.ToUpper
                Case "GSK", "HTT", "JGS", "KUS", "NKY", "ZAI"
                    retVer = 0
                    Exit Try
                Case "SHZ" '証票方式変換を1999/1/1に行ったため、判定の必要なし
                    retVer = 2005
                    Exit Try
            End Select

            'HTS以外は　配列番号を指定したサブシステムの事業年度開始日とする
            If SubSystemID.ToUpper = "HTS" Then
                wtgtJigyo = ToJigyoNendo
            Else
                wtgtJigyo = FromJigyoNendo
            End If

            dsSSVer = obj.GetSubSystemVersionHistoryAll(UserContext.JimushoID, SubSystemID)
            If dsSSVer Is Nothing OrElse dsSSVer.Tables(0).Rows.Count < 1 Then
                Exit Try
            End If

            'コンバート判定日の若い順にソートされているため、先頭のレコードから比較を行う。
            Dim i As Integer
            ' The first qualifying row wins, so the result depends on the order in which the DAC
            ' returns the rows; with no qualifying row retVer stays -1.
            For i = 0 To dsSSVer.Tables(0).Rows.Count - 1

                'K041379 EVINSAI、EVINSJは、If i < dsSSVer.Tables(0).Rows.Count Then に入らないため
                If (SubSystemID.ToUpper = "KKT" Or SubSystemID.ToUpper = "KOJ") _
                     AndAlso NullReplace.NInt(dsSSVer.Tables(0).Rows(i)("DataVersion")) = 2006 Then
                    ' For KKT or KOJ rows with DataVersion 2006, the judge date is overwritten
                    ' only in this in-memory DataSet, so the comparison below uses the value set
                    ' here.
                    dsSSVer.Tables(0).Rows(i)("ConvertJudgeDate") = "2006/01/01 0:00:00" 'DBは2006/02/01 0:00:00となっているが
                End If

                With dsSSVer.Tables(0).Rows(i)
                    ' A null judge date selects its row at once. Otherwise dates are compared as
                    ' yyyyMMdd strings, which order the same as the days themselves and ignore the
                    ' time. A judge day later than the target day skips the row, while an equal or
                    ' earlier one selects its DataVersion.
                    If .Item("ConvertJudgeDate") Is DBNull.Value Then
                        '判定日が無い場合は初期状態のため判定する必要はない
                        retVer = NullReplace.NInt(dsSSVer.Tables(0).Rows.Item(i).Item("DataVersion"))
                        Exit For
                    ElseIf Format(wtgtJigyo, "yyyyMMdd") < Format(CDate(dsSSVer.Tables(0).Rows.Item(i).Item("ConvertJudgeDate")), "yyyyMMdd") Then
                        '判定日 > 事業年度開始日のため、対象データは無い
                        Continue For
                    Else
                        retVer = NullReplace.NInt(dsSSVer.Tables(0).Rows.Item(i).Item("DataVersion"))
                        Exit For
                    End If
                End With
            Next
        Catch ex As Exception
            ' Every failure, including the argument errors above, is logged at Fatal level and
            ' rethrown.
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString)
            Throw ex
        Finally
            obj = Nothing
            ' The DataSet is disposed on every path; in the short-circuit cases it is still
            ' Nothing and the check skips it.
            If dsSSVer IsNot Nothing Then
                dsSSVer.Dispose()
            End If
        End Try
        Return retVer
    End Function

End Class
