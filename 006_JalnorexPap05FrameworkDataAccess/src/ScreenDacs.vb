''' <summary>画面のヘルプ (M_FwkHelpInfo)。コントロールの行がなければ画面 (ControlID "") の行を使い、どちらもなければ Nothing。</summary>
Public Class HelpDac

    Public Function GetHelpData(ByVal uc As UserContextData, ByVal helpID As String, ByVal controlID As String) As HelpData
        ' The control's own row and the screen row ('') are both fetched. Sorting ControlID
        ' descending puts '' last, so row 0 is the control row when both exist. A Nothing
        ' controlID becomes '' and finds only the screen row.
        Dim table As DataTable = Fill("Pap05DB", "HelpInfo", "SELECT IsSystem, HelpNamespace, HelpContext FROM M_FwkHelpInfo WHERE HelpID = @H AND ControlID IN (@C, '') ORDER BY ControlID DESC",
                                      Nothing, Nothing, "@H", helpID, "@C", If(controlID, "")).Tables(0)
        If table.Rows.Count = 0 Then Return Nothing
        ' Only row 0 is used, so a control row takes precedence over the screen row.
        Return New HelpData With {.IsSystem = NBool(table.Rows(0)("IsSystem")), .HelpNamespace = NStr(table.Rows(0)("HelpNamespace")),
                                  .Helpcontext = NStr(table.Rows(0)("HelpContext"))}
    End Function

End Class

''' <summary>ガイド。ガイドはビュー名 (列 NarrowName, NarrowCode, Code, Name) で読む。</summary>
Public Class GuideDac

    Public Function GetGuideDataSet(ByVal guideViewName As String) As DataSet
        ' A view name cannot be a SQL parameter. The name is wrapped in brackets with each ']'
        ' doubled, which is T-SQL's quoting rule for identifiers.
        Return Fill("Pap05DB", guideViewName, "SELECT * FROM [" & guideViewName.Replace("]", "]]") & "]", Nothing, Nothing)
    End Function

    Public Function GetGuideData(ByVal guideViewName As String, ByVal isNarrow As Boolean) As GuideResultData
        ' GuideView is always filled. NarrowList stays Nothing unless isNarrow is True.
        Dim result As New GuideResultData With {.GuideView = GetGuideDataSet(guideViewName)}
        If isNarrow Then
            result.NarrowList = New DataSet
            ' ToTable with distinct True keeps each NarrowName and NarrowCode pair once. Example:
            ' guide rows with narrow codes A, A and B give two "Narrow" rows. This requires the
            ' view to have both columns.
            result.NarrowList.Tables.Add(result.GuideView.Tables(0).DefaultView.ToTable("Narrow", True, "NarrowName", "NarrowCode"))
        End If
        Return result
    End Function

End Class

''' <summary>画面の固定ガイド (M_FwkFixGuide。列0 コントロール名、列1 ガイド文)</summary>
Public Class FixGuideDac

    Public Function GetFixGuide(ByVal subSystemID As String, ByVal dataVersion As Integer, ByVal formID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                Optional ByVal timeout As Integer = 0) As DataSet
        ' Rows stored with DataVersion 0 are returned for every requested version, alongside the
        ' rows for dataVersion itself. With no ORDER BY, both can come back for one control in any
        ' order.
        Return Fill("Pap05DB", "FixGuide", "SELECT ControlName, GuideText FROM M_FwkFixGuide WHERE SubSystemID = @S AND DataVersion IN (0, @V) AND FormID = @F", con, tran,
                    "@S", subSystemID, "@V", dataVersion, "@F", formID)
    End Function

End Class

''' <summary>名前で開く画面とロジックのクラス情報 (M_FwkClassInfo。ClassKbn "UI" / "BL")</summary>
Public Class ClassInfoDac

    Private Shared Function GetClassInfo(ByVal kbn As String) As ClassInfoData()
        ' Sorting by ClassName and then SubSystemVersion puts the versions of one class next to
        ' each other, in ascending order.
        Dim table As DataTable = Fill("Pap05DB", "ClassInfo", "SELECT * FROM M_FwkClassInfo WHERE ClassKbn = @K ORDER BY ClassName, SubSystemVersion", Nothing, Nothing, "@K", kbn).Tables(0)
        Return (From row As DataRow In table.Rows
                Select New ClassInfoData With {.ClassName = NStr(row("ClassName")), .SubSystemVersion = NInt(row("SubSystemVersion")),
                                               .AssemblyFile = NStr(row("AssemblyFile")), .IsSystem = NBool(row("IsSystem"))}).ToArray()
    End Function

    Public Function GetUIClassInfoData() As ClassInfoData()
        Return GetClassInfo("UI")
    End Function

    Public Function GetBLClassInfoData() As ClassInfoData()
        Return GetClassInfo("BL")
    End Function

End Class

''' <summary>ツリーのチェック状態 (T_FwkTreeBase。事務所・顧問先・画面クラスごと)</summary>
Public Class TreeBaseDac

    Public Function GetCheckState(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal uiClassName As String) As TreeBaseData()
        ' Each row is keyed by office, client (NaibuID) and screen class.
        Dim table As DataTable = Fill("Pap05DB", "TreeBase", "SELECT NodeKey, CheckState FROM T_FwkTreeBase WHERE JimushoID = @J AND NaibuID = @N AND UIClassName = @C", Nothing, Nothing,
                                      "@J", jimushoID, "@N", naibuID, "@C", uiClassName).Tables(0)
        ' Any nonzero CheckState reads as checked, matching the 1 or 0 that SetCheckState stores.
        Return (From row As DataRow In table.Rows Select New TreeBaseData With {.NodeKey = NStr(row("NodeKey")), .NodeChecked = NInt(row("CheckState")) <> 0}).ToArray()
    End Function

    Public Sub DeleteCheckState(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal uiClassName As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Clears every node of the screen so that SetCheckState can insert a fresh set.
        Exec("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE JimushoID = @J AND NaibuID = @N AND UIClassName = @C", con, tran, "@J", jimushoID, "@N", naibuID, "@C", uiClassName)
    End Sub

    Public Sub SetCheckState(ByVal jimushoID As String, ByVal userID As String, ByVal naibuID As Integer, ByVal uiClassName As String, ByVal nodes() As TreeBaseData,
                             ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Each node is a plain INSERT with no delete. Re-saving needs DeleteCheckState first, on
        ' the same con and tran, or the earlier rows for the screen stay.
        For Each node As TreeBaseData In nodes
            Exec("Pap05DB", "INSERT INTO T_FwkTreeBase (JimushoID, NaibuID, UIClassName, NodeKey, CheckState, UserID) VALUES (@J, @N, @C, @K, @S, @U)", con, tran,
                 "@J", jimushoID, "@N", naibuID, "@C", uiClassName, "@K", node.NodeKey, "@S", If(node.NodeChecked, 1, 0), "@U", userID)
        Next
    End Sub

End Class

''' <summary>機能許可の表示管理 (M_FwkKinoKyokaDispManageInfo)。IchijiHihyojiFlg は一時的な非表示。</summary>
Public Class FwkKinoKyokaDispManageInfoDac

    ''' <summary>
    ''' This clause names one control's row by the full key: office, user, subsystem, three
    ''' revisions, form node and control. DeleteKinoKyokaDispManageInfo appends it.
    ''' </summary>
    Private Const Where As String = " WHERE JimushoID = @J AND UserID = @U AND SubSystemID = @S AND Revision1 = @R1 AND Revision2 = @R2 AND Revision3 = @R3 AND FormNodeID = @F AND ControlName = @C"

    Public Function GetKinoKyokaDispManageInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                               Optional ByVal timeout As Integer = 0) As DataSet
        ' Returns every row for the user, both temporarily and permanently hidden.
        Return Fill("Pap05DB", "M_FwkKinoKyokaDispManageInfo", "SELECT * FROM M_FwkKinoKyokaDispManageInfo WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID)
    End Function

    Public Function DeleteKinoKyokaDispManageInfo(ByVal jimushoID As String, ByVal userID As String, ByVal subSystemID As String, ByVal revision1 As Integer, ByVal revision2 As Integer,
                                                  ByVal revision3 As Integer, ByVal formNodeID As String, ByVal controlName As String, ByVal con As SqlConnection,
                                                  ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' Removes exactly one control's row, using the shared Where clause.
        Return Exec("Pap05DB", "DELETE FROM M_FwkKinoKyokaDispManageInfo" & Where, con, tran, "@J", jimushoID, "@U", userID, "@S", subSystemID,
                    "@R1", revision1, "@R2", revision2, "@R3", revision3, "@F", formNodeID, "@C", controlName)
    End Function

    Public Function SetKinoKyokaDispManageInfo(ByVal jimushoID As String, ByVal userID As String, ByVal subSystemID As String, ByVal revision1 As Integer, ByVal revision2 As Integer,
                                               ByVal revision3 As Integer, ByVal formNodeID As String, ByVal controlName As String, ByVal ichijiHihyojiFlg As Boolean,
                                               ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' A plain INSERT with no existence check. Replacing a row means calling
        ' DeleteKinoKyokaDispManageInfo first.
        Return Exec("Pap05DB", "INSERT INTO M_FwkKinoKyokaDispManageInfo (JimushoID, UserID, SubSystemID, Revision1, Revision2, Revision3, FormNodeID, ControlName, IchijiHihyojiFlg)" &
                    " VALUES (@J, @U, @S, @R1, @R2, @R3, @F, @C, @I)", con, tran, "@J", jimushoID, "@U", userID, "@S", subSystemID,
                    "@R1", revision1, "@R2", revision2, "@R3", revision3, "@F", formNodeID, "@C", controlName, "@I", ichijiHihyojiFlg)
    End Function

    Public Function DeleteKinoKyokaDispManageInfoByIchiji(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                                          Optional ByVal timeout As Integer = 0) As Integer
        ' Clears only the rows flagged as temporary hides. Rows with IchijiHihyojiFlg 0 remain.
        Return Exec("Pap05DB", "DELETE FROM M_FwkKinoKyokaDispManageInfo WHERE JimushoID = @J AND UserID = @U AND IchijiHihyojiFlg = 1", con, tran, "@J", jimushoID, "@U", userID)
    End Function

End Class

''' <summary>改正案内のスプラッシュ。表示しないと決めたユーザとデータバージョンを T_FwkKaiseiSplash に持つ。</summary>
Public Class KaiseiSplashDac

    Public Function IsDisplaySplash(ByVal uc As UserContextData, ByVal dataVersion As Integer) As Boolean
        ' The splash shows unless a suppression row exists for this office, user, subsystem and
        ' data version. A new data version therefore shows it again.
        Return Not Exists("Pap05DB", "SELECT 1 FROM T_FwkKaiseiSplash WHERE JimushoID = @J AND UserID = @U AND SubSystemID = @S AND DataVersion = @V", Nothing, Nothing,
                          "@J", uc.JimushoID, "@U", uc.User.UserID, "@S", uc.SubSystemID, "@V", dataVersion)
    End Function

    Public Sub SetNotDisplaySplash(ByVal uc As UserContextData, ByVal dataVersion As Integer)
        ' Checking first avoids inserting the same suppression row twice when the user dismisses
        ' the splash again.
        If IsDisplaySplash(uc, dataVersion) Then
            Exec("Pap05DB", "INSERT INTO T_FwkKaiseiSplash (JimushoID, UserID, SubSystemID, DataVersion) VALUES (@J, @U, @S, @V)", Nothing, Nothing,
                 "@J", uc.JimushoID, "@U", uc.User.UserID, "@S", uc.SubSystemID, "@V", dataVersion)
        End If
    End Sub

    ''' <summary>サブシステムのデータバージョンのリビジョン (表0: Revision)</summary>
    Public Function GetSplashInfo(ByVal uc As UserContextData, ByVal dataVersion As Integer) As DataSet
        ' Reads from T_FwkVersionControl, not the splash table. DisplayVersion comes back
        ' alongside Revision.
        Return Fill("Pap05DB", "SplashInfo", "SELECT Revision, DisplayVersion FROM T_FwkVersionControl WHERE JimushoID = @J AND SubSystemID = @S AND DataVersion = @V", Nothing, Nothing,
                    "@J", uc.JimushoID, "@S", uc.SubSystemID, "@V", dataVersion)
    End Function

End Class

''' <summary>事務所のフォルダ設定 (M_CmmJimushoInfo の列 columnName。例: ExportFolderPath)</summary>
Public Class FolderSettingDac

    Public Function GetFolderPath(ByVal uc As UserContextData, ByVal columnName As String, Optional ByVal con As SqlConnection = Nothing,
                                  Optional ByVal tran As SqlTransaction = Nothing) As String
        ' A column name cannot be a parameter, so it goes into the SQL text in brackets; only the
        ' office ID is a parameter.
        Return NStr(Scalar("Pap05DB", "SELECT [" & columnName & "] FROM M_CmmJimushoInfo WHERE JimushoID = @J", con, tran, "@J", uc.JimushoID))
    End Function

    Public Sub SetFolderPath(ByVal uc As UserContextData, ByVal columnName As String, ByVal folderPath As String)
        ' Update only. With no M_CmmJimushoInfo row for the office, nothing is written and there
        ' is no insert branch.
        Exec("Pap05DB", "UPDATE M_CmmJimushoInfo SET [" & columnName & "] = @P WHERE JimushoID = @J", Nothing, Nothing, "@P", folderPath, "@J", uc.JimushoID)
    End Sub

End Class
