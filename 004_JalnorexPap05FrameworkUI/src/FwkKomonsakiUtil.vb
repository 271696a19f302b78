' Static helpers that hand a user context to FwkKomonsakiUtilLogicGW for subsystem context
' updates, data-conversion checks, module update checks and name lookups. The three ConvertTable
' methods follow one flow. The gateway is asked whether conversion is needed for the main context
' and, in two of them, for its child contexts. The user confirms, a progress dialog appears when a
' parent form is given, and ConvertTables runs. The version the gateway returned is then stored in
' the parent form's context. IsUpdate loads a subsystem's menu form from its UI assembly, reads
' that form's update-check list and tests each entry against the database.
' FwkHojinNumberDataHolder carries the search keys and the chosen result of a corporate-number
' lookup.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' Holds no state; each method creates its own gateway object and returns what the gateway
''' produces.
''' </summary>
Public Class FwkKomonsakiUtil

    ''' <summary>
    ''' サブシステムユーザーコンテキストを更新して返す
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <param name="SubSystemName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateContextBySubSystem(ByVal UserContext As UserContextData, ByVal SubSystemName As String) As UserContextData
        ' Changes and returns the same UserContext object that was passed in, so the caller's
        ' object is updated even if the return value is ignored.
        Dim gw As New FwkKomonsakiUtilLogicGW
        Dim sskomon As SubSystemKomonSearchData

        ' Set before the gateway calls so that they run against the new subsystem. This happens
        ' for every name, including names outside the list below.
        UserContext.SubSystemID = SubSystemName

        Select Case SubSystemName
            ' Only these thirteen subsystem codes refresh the version and Komonsaki fields; any
            ' other name leaves them as they were.
            Case "Zai", "Hts", "Kus", "Jgs", "Gsk", "Hcs", "Nen", "Kkt", "Koj", "Shz", "Htt", "Nky", "Szk"
                ' The DataVersion of this subsystem's processing record becomes the context's
                ' SubSystemVersion.
                UserContext.SubSystemVersion = gw.ShoriKbnInfo(UserContext).GetShoriKbnData(SubSystemName).DataVersion

                sskomon = gw.GetSubSystemKomonDataInfo(UserContext)

                ' Copies NaibuID, both From/To year ranges and the Shimebi month and day from the
                ' subsystem record into the context's Komonsaki object.
                UserContext.Komonsaki.NaibuID = sskomon.NaibuID
                UserContext.Komonsaki.FromBasicJigyoNendo = sskomon.FromBasicJigyoNendo
                UserContext.Komonsaki.ToBasicJigyoNendo = sskomon.ToBasicJigyoNendo
                UserContext.Komonsaki.FromJigyoNendo = sskomon.FromJigyoNendo
                UserContext.Komonsaki.ToJigyoNendo = sskomon.ToJigyoNendo
                UserContext.Komonsaki.ShimebiMonth = sskomon.ShimebiMonth
                UserContext.Komonsaki.ShimebiDay = sskomon.ShimebiDay
            Case Else
        End Select
        Return UserContext
    End Function

    Public Shared Function GetValidSubSystemNaibuID(ByVal UserContext As UserContextData, ByVal SelectedNaibuID As Integer) As Integer
        ' Pass-through; which ID counts as valid is decided entirely by the gateway.
        Dim gw As New FwkKomonsakiUtilLogicGW
        Return (gw.GetValidNaibuID(UserContext, SelectedNaibuID))
    End Function

    ''' <summary>
    ''' コンバート
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertTable(ByVal UserContext As UserContextData, ByVal ParentForm As FormBase) As Boolean
        ' The main context and every child context are checked in turn. The first one the gateway
        ' reports as 0 (no conversion needed) ends the method with False before any prompt.
        ' Otherwise IsDataConvert keeps the value from the last context checked, and that value is
        ' passed to ConvertTables and stored on the form. Example: main 5 and two children 5 and 6
        ' gives 6.
        Dim IsDataConvert As Integer = False
        Dim isfrmProgress As Boolean = False
        Dim frmProgress As New JalnorexProgressDialog
        Dim i As Integer
        Dim gw As New FwkKomonsakiUtilLogicGW

        Try
            'コンバート
            Dim kmns As UserContextData() = gw.GetChildUserContext(UserContext)
            Dim usrCntxt As UserContextData
            Dim rowCount As Integer
            i = 0
            ' Slot 0 is always the main context, and slots 1 to n map to kmns(i - 1). Example:
            ' three children give rowCount 4; no children give rowCount 1, so only the main
            ' context is checked.
            If kmns Is Nothing Then
                rowCount = 1
            Else
                rowCount = kmns.Length + 1
            End If
            For i = 0 To rowCount - 1
                Dim isMainCompany As Boolean
                If i = 0 Then
                    usrCntxt = UserContext
                    isMainCompany = True
                Else
                    usrCntxt = kmns(i - 1)
                    isMainCompany = False
                End If
                'コンバートが必要かどうか.VersionUp
                IsDataConvert = gw.IsDataConvert(usrCntxt, usrCntxt.Komonsaki.KomonsakiID, usrCntxt.Komonsaki.NaibuID, usrCntxt.SubSystemID, isMainCompany)

                If IsDataConvert = 0 Then
                    Return (False)
                End If
            Next

            ' Reached only when every context needs conversion. Answering No shows an
            ' informational message and returns False without converting.
            Dim result As DialogResult = UIUtil.ShowInfomationMessage("データを最新プログラムで使用可能にするため、変換処理をおこないます。よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Information, False)

            If result = Windows.Forms.DialogResult.Yes Then
                ' With no parent form, no progress dialog is shown and no form's SubSystemVersion
                ' is updated, but the conversion still runs.
                If (Not ParentForm Is Nothing) Then
                    'ダイアログを表示
                    frmProgress.UseTimer = True
                    frmProgress.Maximum = 10
                    frmProgress.Minimum = 1
                    frmProgress.Message = "データコンバート中..."
                    frmProgress.Show(ParentForm)
                    isfrmProgress = True
                End If
                Dim tog As New FwkKomonsakiUtilLogicGW
                ' The main context and all children are converted in one gateway call, with the
                ' target version taken from the loop above.
                tog.ConvertTables(UserContext, kmns, IsDataConvert)

                'コンバートが成功したので、画面のSubSystemVersionを更新する
                If (Not ParentForm Is Nothing) Then
                    ParentForm.UserContext.SubSystemVersion = IsDataConvert
                End If

                Return (True)
            Else
                Dim ans As DialogResult = UIUtil.ShowInfomationMessage("旧バージョンのプログラムで処理を開始します。", MessageBoxButtons.OK, MessageBoxIcon.Information, False)
                Return (False)
            End If
        Catch ex As Exception
            ' Any failure, including one raised by the gateway during the check or the conversion,
            ' is wrapped in Pap05Exception.
            Throw New Pap05Exception("コンバートエラーが発生しました。", ex)
        Finally
            ' The dialog is closed only if it was shown. DoEvents lets pending window messages,
            ' such as the close, run before control returns to the caller.
            If isfrmProgress Then
                frmProgress.Close()
            End If
            Windows.Forms.Application.DoEvents()
        End Try
    End Function
    ''' <summary>
    ''' コンバート
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertTable2(ByVal UserContext As UserContextData, ByVal ParentForm As FormBase) As Boolean
        ' Converts the main context only. A failure in the conversion check is shown to the user
        ' and returns False, while a failure during conversion is thrown as in ConvertTable.
        Dim isfrmProgress As Boolean = False
        Dim frmProgress As New JalnorexProgressDialog
        Dim gw As New FwkKomonsakiUtilLogicGW
        'コンバートが必要かどうか.VersionUp
        Dim IsDataConvert As Integer
        Try
            IsDataConvert = gw.IsDataConvert2(UserContext, UserContext.Komonsaki.NaibuID, UserContext.SubSystemID)
            'コンバートが必要かどうか.VersionUp
            If IsDataConvert = 0 Then
                Return (False)
            End If
        Catch ex As Exception
            ' JoinExceptionMsg adds every inner exception's message, so the user sees the full
            ' cause chain.
            UIUtil.ShowErrorMessage("データコンバート判定処理に失敗しました。" & vbCrLf & JoinExceptionMsg(ex), MessageBoxButtons.OK,
                                    MessageBoxIcon.Error, False)
            Return (False)
        End Try

        Try
            Dim msg As String = "データを最新プログラムで使用可能にするため、変換処理をおこないます。よろしいですか？"
            ' For subsystem "Hts" a caution is added to the prompt. When SubSystemVersion is 2018,
            ' an extra line about the layout change is added as well.
            If UserContext.SubSystemID = "Hts" Then
                Select Case UserContext.SubSystemVersion
                    Case 2018
                        msg = "データを最新プログラムで使用可能にするため、変換処理をおこないます。よろしいですか？" & vbCrLf &
                              vbCrLf &
                              "※ご注意※" & vbCrLf &
                              "【Ver.31】では、大幅に様式が変更されました。" & vbCrLf &
                              "事前に入力したデータを、変更前の様式で確認したい場合は、[いいえ]を選択し出力してください。"
                    Case Else
                        msg = "データを最新プログラムで使用可能にするため、変換処理をおこないます。よろしいですか？" &
                              vbCrLf &
                              vbCrLf &
                              "※ご注意※" & vbCrLf &
                              "事前に入力したデータを、変更前の様式で確認したい場合は、[いいえ]を選択し出力してください。"
                End Select
            End If
            Dim result As DialogResult = UIUtil.ShowInfomationMessage(msg, MessageBoxButtons.YesNo, MessageBoxIcon.Information, False)
            If result = DialogResult.Yes Then
                If Not ParentForm Is Nothing Then
                    'ダイアログを表示
                    frmProgress.UseTimer = True
                    frmProgress.Maximum = 10
                    frmProgress.Minimum = 1
                    frmProgress.Message = "データコンバート中..."
                    ' Unlike ConvertTable, the progress dialog is shown without an owner form
                    ' here.
                    frmProgress.Show()
                    isfrmProgress = True
                End If
                Dim tog As New FwkKomonsakiUtilLogicGW
                ' Nothing is passed for the child contexts, so the gateway converts only the main
                ' context.
                tog.ConvertTables(UserContext, Nothing, IsDataConvert)

                'コンバートが成功したので、画面のSubSystemVersionを更新する
                If Not ParentForm Is Nothing Then
                    ParentForm.UserContext.SubSystemVersion = IsDataConvert
                End If

                Return (True)
            Else
                UIUtil.ShowInfomationMessage("旧バージョンのプログラムで処理を開始します。", MessageBoxButtons.OK,
                                             MessageBoxIcon.Information, False)
                Return (False)
            End If
        Catch ex As Exception
            Throw New Pap05Exception("コンバートエラーが発生しました。", ex)
        Finally
            If isfrmProgress Then
                frmProgress.Close()
            End If
            Windows.Forms.Application.DoEvents()
        End Try
    End Function
    ''' <summary>
    ''' コンバート
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertTable3(ByVal UserContext As UserContextData, ByVal ParentForm As FormBase, ByVal ShowMessage As Boolean) As Boolean
        ' Conversion starts only when the main record's ParentKbn flag is set. Child contexts are
        ' filtered before checking, and ShowMessage controls whether the user is asked.
        Dim IsDataConvert As Integer = False
        Dim isfrmProgress As Boolean = False
        Dim frmProgress As New JalnorexProgressDialog
        Dim i As Integer
        Dim gw As New FwkKomonsakiUtilLogicGW

        Try
            Dim ds As DataSet = gw.GetKomonsakiInfoAllByNaibuID(UserContext)
            ' An empty result or a false ParentKbn in the first row returns False with no prompt
            ' and no conversion.
            If ds.Tables(0).Rows.Count < 1 OrElse _
               Not NullReplace.NBool(ds.Tables(0).Rows(0)("ParentKbn")) Then
                Return (False)
            End If

            'コンバート
            Dim kmns As UserContextData() = gw.GetChildUserContext(UserContext)
            Dim usrCntxt As UserContextData
            Dim rowCount As Integer
            If kmns Is Nothing Then
                rowCount = 1
            Else
                rowCount = kmns.Length + 1

                Dim ary As UserContextData() = Nothing
                Dim cnt As Integer = 0

                ' Keeps only children whose processing record has SubSystemUseFlg set for their
                ' own subsystem. Example: four children with two flagged leave kmns holding those
                ' two and rowCount 3. With none flagged, kmns becomes Nothing and rowCount 1. With
                ' all flagged, kmns is left unchanged.
                For i = 0 To kmns.Length - 1
                    If gw.ShoriKbnInfo(kmns(i)).GetShoriKbnData(kmns(i).SubSystemID).SubSystemUseFlg Then
                        ' ReDim Preserve grows the array by one for each match, so ary stays
                        ' Nothing when no child matches.
                        ReDim Preserve ary(cnt)
                        ary(cnt) = kmns(i)
                        cnt += 1
                    End If
                Next

                If ary Is Nothing Then
                    kmns = Nothing
                    rowCount = 1
                Else
                    If ary.Length <> kmns.Length Then
                        kmns = ary
                        rowCount = cnt + 1
                    End If
                End If
            End If

            For i = 0 To rowCount - 1
                If i = 0 Then
                    usrCntxt = UserContext
                Else
                    usrCntxt = kmns(i - 1)
                End If
                'コンバートが必要かどうか.VersionUp
                IsDataConvert = gw.IsDataConvert2(usrCntxt, usrCntxt.Komonsaki.NaibuID, usrCntxt.SubSystemID)

                If IsDataConvert = 0 Then
                    Return (False)
                End If
            Next

            Dim result As DialogResult

            ' When ShowMessage is False the prompt is skipped and the code continues as if the
            ' user had answered Yes.
            If ShowMessage Then
                result = UIUtil.ShowInfomationMessage("データを最新プログラムで使用可能にするため、変換処理をおこないます。よろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Information, False)
            Else
                result = Windows.Forms.DialogResult.Yes
            End If

            If result = Windows.Forms.DialogResult.Yes Then
                If (Not ParentForm Is Nothing) Then
                    'ダイアログを表示
                    frmProgress.UseTimer = True
                    frmProgress.Maximum = 10
                    frmProgress.Minimum = 1
                    frmProgress.Message = "データコンバート中..."
                    frmProgress.Show()
                    isfrmProgress = True
                End If
                Dim tog As New FwkKomonsakiUtilLogicGW
                ' The filtered kmns goes to the gateway, so children without the use flag are not
                ' converted.
                tog.ConvertTables(UserContext, kmns, IsDataConvert)

                'コンバートが成功したので、画面のSubSystemVersionを更新する
                If (Not ParentForm Is Nothing) Then
                    ParentForm.UserContext.SubSystemVersion = IsDataConvert
                End If

                Return (True)
            Else
                Dim ans As DialogResult = UIUtil.ShowInfomationMessage("旧バージョンのプログラムで処理を開始します。", MessageBoxButtons.OK, MessageBoxIcon.Information, False)
                Return (False)
            End If
        Catch ex As Exception
            Throw New Pap05Exception("コンバートエラーが発生しました。", ex)
        Finally
            If isfrmProgress Then
                frmProgress.Close()
            End If
            Windows.Forms.Application.DoEvents()
        End Try
    End Function
    ''' <summary>
    ''' コンバート
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertTable3(ByVal UserContext As UserContextData, ByVal ParentForm As FormBase) As Boolean
        ' The two-argument overload always asks the user before converting.
        Return (ConvertTable3(UserContext, ParentForm, True))
    End Function
    ''' <summary>
    ''' Walks the InnerException chain and puts one message per line. Example: outer "A" with inner
    ''' "B" gives "A", a line break, then "B". The caller's reference is not affected, because the
    ''' parameter is ByVal.
    ''' </summary>
    Private Shared Function JoinExceptionMsg(ByVal ex As Exception) As String
        Dim msg As String = ex.Message
        Do While (Not ex.InnerException Is Nothing)
            msg = msg & vbCrLf & ex.InnerException.Message
            ex = ex.InnerException
        Loop
        Return (msg)
    End Function

    ''' <summary>
    ''' アップデートされたモジュールがあるかを返す
    ''' </summary>
    ''' <param name="user"></param>
    ''' <param name="NaibuID"></param>
    ''' <param name="SubSystemID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsUpdate(ByVal user As UserContextData, ByVal NaibuID As Integer, ByVal SubSystemID As String, Optional ByVal DataVersion As Integer = 0) As Boolean
        ' Returns True only when every update-check entry of the subsystem's menu form passes. Any
        ' exception is logged and gives False, and the Finally disposes the form created here.
        Dim frm As MenuBase = Nothing
        Try
            Dim name As String
            Dim HajimeBiBasicSubSystemJigyoNendo As Date
            Dim SusumuBiBasicSubSystemJigyoNendo As Date

            Dim UpDataResult As New ArrayList
            ' DataVersion 0 loads SubSystemID & ".UI.dll". Otherwise the version is appended, so
            ' "Gsk" with 7 gives "Gsk.UI7.dll" and the form "frmGskMenu". Only "Gsk" at version 0
            ' picks the Menu or MenuKojin form by Komonsaki.Kubun.
            If DataVersion = 0 Then
                name = SubSystemID & ".UI.dll"
                If SubSystemID = "Gsk" Then
                    If user.Komonsaki.Kubun = 0 Then
                        frm = DirectCast(InstanceUtil.CreateInstance(name, "frm" & SubSystemID & "Menu"), MenuBase)
                    Else
                        frm = DirectCast(InstanceUtil.CreateInstance(name, "frm" & SubSystemID & "MenuKojin"), MenuBase)
                    End If
                Else
                    frm = DirectCast(InstanceUtil.CreateInstance(name, "frm" & SubSystemID & "Menu"), MenuBase)
                End If
            Else
                name = SubSystemID & ".UI" & NullReplace.NStr(DataVersion) & ".dll"
                frm = DirectCast(InstanceUtil.CreateInstance(name, "frm" & SubSystemID & "Menu"), MenuBase)
            End If

            ' The list comes from the menu form itself, so each subsystem's UI assembly defines
            ' which tables are checked.
            Dim UpdataCheckInfoList As MenuBase.UpdateCheckInfosCollect = frm.UpdateCheckInfos

            Dim tgk As New FwkKomonsakiUtilLogicGW

            Dim databasename As String
            Dim tableName As String

            For Each info As MenuBase.UpDataCheckInfo In UpdataCheckInfoList

                ' With a non-zero DataVersion the same version number is appended to the table
                ' name, the same way as the assembly name.
                If DataVersion <> 0 Then
                    databasename = info.CheckTableName & NullReplace.NStr(DataVersion)
                Else
                    databasename = info.CheckTableName
                End If

                ' SubSystemID and NaibuID are set on the object returned by Copy2NewUserContext
                ' instead of on user, and the gateway queries run with that object.
                Dim newUserContext As UserContextData = FormController.Instance.Copy2NewUserContext(user)
                newUserContext.SubSystemID = SubSystemID
                newUserContext.Komonsaki.NaibuID = NaibuID

                tableName = tgk.GetUpdateVersion(newUserContext, databasename)

                ' The start and end years are fetched fresh for each entry, because the context
                ' object is rebuilt on every pass.
                HajimeBiBasicSubSystemJigyoNendo = tgk.GetSubSystemKomonDataInfo(newUserContext).FromJigyoNendo
                SusumuBiBasicSubSystemJigyoNendo = tgk.GetSubSystemKomonDataInfo(newUserContext).ToJigyoNendo

                ' An entry passes when it has no UpdateVersion, or when the version read from the
                ' database is at least UpdateVersion, compared as decimals. Example: required
                ' "3.1" against stored "3.2" passes.
                If (NullReplace.NStr(info.UpdateVersion) = "") OrElse _
                   (NullReplace.NDec(info.UpdateVersion) <= NullReplace.NDec(tableName)) Then
                    UpDataResult.Add(True)
                    Continue For
                End If

                ' Otherwise the entry is judged by date. A missing JudgeJigyoNendo or an empty
                ' check type fails the whole call at once.
                If info.JudgeJigyoNendo = Nothing Or info.CheckJigyoNendoType.Equals(Microsoft.VisualBasic.VariantType.Empty) Then
                    Return False
                Else
                    ' Type '0' compares the start of the year range and '1' compares the end. The
                    ' entry passes only if that date is strictly earlier than JudgeJigyoNendo. An
                    ' equal or later date, or any other type, returns False for the whole call.
                    If info.CheckJigyoNendoType = "0"c Then
                        '事業年度開始日
                        If HajimeBiBasicSubSystemJigyoNendo < info.JudgeJigyoNendo Then
                            UpDataResult.Add(True)
                            Continue For
                        Else
                            Return False
                        End If
                    ElseIf info.CheckJigyoNendoType = "1"c Then
                        '事業年度終了日
                        If SusumuBiBasicSubSystemJigyoNendo < info.JudgeJigyoNendo Then
                            UpDataResult.Add(True)
                            Continue For
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            Next

            ' True only when every entry added a True. Each entry either adds one True or
            ' returns False above. An empty list gives 0 = 0, so True.
            If UpDataResult.Count = UpdataCheckInfoList.Count Then
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
            Return (False)
        Finally
            If Not frm Is Nothing Then
                frm.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 指定されたサブシステムの事業年度がマッチするユーザーコンテキストデータを返す。
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <param name="SubSystemID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSubSystemUserContextbyJigyoNendoisMatch(ByVal UserContext As UserContextData, ByVal SubSystemID As String) As UserContextData
        Dim gw As New FwkKomonsakiUtilLogicGW
        ' Pass-through; how the matching year is chosen is decided by the gateway.
        Return (gw.GetSubSystemUserContextbyJigyoNendoisMatch(UserContext, SubSystemID))
    End Function

    Public Shared Function GetUserContextData(ByVal UserContext As UserContextData) As UserContextData
        Dim gw As New FwkKomonsakiUtilLogicGW
        Return (gw.GetUserContextData(UserContext))
    End Function

    Public Shared Function IsTounen(ByVal UserContext As UserContextData, ByVal NaibuID As Integer) As Boolean
        Dim gw As New FwkKomonsakiUtilLogicGW
        ' Pass-through to the gateway for the given NaibuID rather than the context's own.
        Return (gw.IsTounen(UserContext, NaibuID))
    End Function

    ''' <summary>
    ''' 関与税理士が代表者であるかを返す
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="kanyoZeirishiName">関与税理士名(氏名)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsDaihyoZeirishi(ByVal userContext As UserContextData, _
                                            ByVal kanyoZeirishiName As String) As Boolean

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' The result comes from the gateway, with the name passed unchanged.
        Return gw.IsDaihyoZeirishi(userContext, kanyoZeirishiName)

    End Function

    ''' <summary>
    ''' 事務所名を返す
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="kanyoZeirishiName">関与税理士名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetJimushoName(ByVal userContext As UserContextData, _
                                          ByVal kanyoZeirishiName As String) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' Same pass-through pattern as the other name helpers: no checks or formatting happen
        ' here.
        Return gw.GetJimushoName(userContext, kanyoZeirishiName)

    End Function

    ''' <summary>
    ''' 税理士名
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="kanyoZeirishiName">関与税理士名</param>
    ''' <param name="kanyoZeirishiKataGaki">関与税理士肩書き</param>
    ''' <param name="isChokusetsuJyunin">直接受任か</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetZeirishiName(ByVal userContext As UserContextData, _
                                           ByVal kanyoZeirishiName As String, _
                                           ByVal kanyoZeirishiKataGaki As String, _
                                           ByVal isChokusetsuJyunin As Boolean) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' Both the title and the isChokusetsuJyunin flag are passed to the gateway, which builds
        ' the returned name.
        Return gw.GetZeirishiName(userContext, kanyoZeirishiName, kanyoZeirishiKataGaki, isChokusetsuJyunin)

    End Function

    ''' <summary>
    ''' 事務所名(汎用)
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetKomonsakiJimushoName(ByVal userContext As UserContextData) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' The name is taken from the context alone, with no caller-supplied name.
        Return gw.GetKomonsakiJimushoName(userContext)

    End Function

    ''' <summary>
    ''' 税理士名(汎用)
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetKomonsakiZeirishiName(ByVal userContext As UserContextData) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        Return gw.GetKomonsakiZeirishiName(userContext)

    End Function

    ''' <summary>
    ''' ＤＳＳの場合の税理士名を返す
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="jimushoName"></param>
    ''' <param name="zeirishiName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDssZeirishiName(ByVal userContext As UserContextData, _
                                              ByVal jimushoName As String, _
                                              ByVal zeirishiName As String) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' The gateway combines jimushoName and zeirishiName; this method adds nothing.
        Return gw.GetDssZeirishiName(userContext, jimushoName, zeirishiName)

    End Function

    ''' <summary>
    ''' ＤＳＳの場合の税理士名(汎用)
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetKomonsakiDssZeirishiName(ByVal userContext As UserContextData) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' The context-only form of GetDssZeirishiName.
        Return gw.GetKomonsakiDssZeirishiName(userContext)

    End Function

    ''' <summary>
    ''' 税務代理用の税理士名
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetZeirishiNameForZeimuDairi(ByVal userContext As UserContextData) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' Pass-through; the formatting is entirely the gateway's.
        Return gw.GetZeirishiNameForZeimuDairi(userContext)

    End Function

    ''' <summary>
    ''' 税理士法33条の2用の税理士名称を返す
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetZeirishiNameForZeirishiho332(ByVal userContext As UserContextData) As String

        Dim gw As New FwkKomonsakiUtilLogicGW

        ' Pass-through; the wording of the name comes from the gateway.
        Return gw.GetZeirishiNameForZeirishiho332(userContext)

    End Function

End Class

''' <summary>
''' 法人番号を検索するためのデータを保持するクラス。
''' </summary>
''' <remarks></remarks>
<ClassVersionAttribute("12.0.0")> _
Public Class FwkHojinNumberDataHolder
    Inherits DataHolder

    ''' <summary>
    ''' 検索キー用：会社名
    ''' </summary>
    ''' <remarks></remarks>
    Private _KeyCompanyName As String

    ''' <summary>
    ''' The Key properties are the search inputs; the Select properties receive the result the user
    ''' chose.
    ''' </summary>
    Public Property KeyCompanyName() As String
        Get
            Return _KeyCompanyName
        End Get
        Set(ByVal value As String)
            _KeyCompanyName = value
        End Set
    End Property

    ''' <summary>
    ''' 検索キー用：住所
    ''' </summary>
    ''' <remarks></remarks>
    Private _KeyAddress As String

    Public Property KeyAddress() As String
        Get
            Return _KeyAddress
        End Get
        Set(ByVal value As String)
            _KeyAddress = value
        End Set
    End Property

    ''' <summary>
    ''' データの自動更新が必要か否かを表す。
    ''' </summary>
    ''' <remarks></remarks>
    Private _IsNeedUpdate As Boolean

    Public Property IsNeedUpdate() As Boolean
        Get
            Return _IsNeedUpdate
        End Get
        Set(ByVal value As Boolean)
            _IsNeedUpdate = value
        End Set
    End Property


    ''' <summary>
    ''' 該当の付番情報から選択された会社の法人番号
    ''' </summary>
    ''' <remarks></remarks>
    Private _SelectHojinNumber As String

    Public Property SelectHojinNumber() As String
        Get
            Return _SelectHojinNumber
        End Get
        Set(ByVal value As String)
            _SelectHojinNumber = value
        End Set
    End Property

    ''' <summary>
    ''' 該当の付番情報から選択された会社名
    ''' </summary>
    ''' <remarks></remarks>
    Private _SelectCompanyName As String

    Public Property SelectCompanyName() As String
        Get
            Return _SelectCompanyName
        End Get
        Set(ByVal value As String)
            _SelectCompanyName = value
        End Set
    End Property

    ''' <summary>
    ''' 該当の付番情報から選択された法人の住所
    ''' </summary>
    ''' <remarks></remarks>
    Private _SelectAddress As String

    Public Property SelectAddress() As String
        Get
            Return _SelectAddress
        End Get
        Set(ByVal value As String)
            _SelectAddress = value
        End Set
    End Property


    ''' <summary>
    ''' Every string starts as String.Empty rather than Nothing, so the getters return empty strings
    ''' before any value is set; IsNeedUpdate starts as False.
    ''' </summary>
    Public Sub New()

        _KeyCompanyName = String.Empty
        _KeyAddress = String.Empty

        _IsNeedUpdate = False

        _SelectHojinNumber = String.Empty
        _SelectCompanyName = String.Empty
        _SelectAddress = String.Empty

    End Sub

    Public Sub New(ByVal keyCompanyNameValue As String, _
                   ByVal keyAddressValue As String)

        ' Chains to the parameterless constructor so the Select fields and the flag get their
        ' defaults, then sets the two keys through their properties; passing Nothing leaves that
        ' key as Nothing.
        Me.New()

        KeyCompanyName = keyCompanyNameValue
        KeyAddress = keyAddressValue
    End Sub
End Class
