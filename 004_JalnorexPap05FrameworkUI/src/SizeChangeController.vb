' Scales a WinForms form or control tree up by one of three font-size steps (Standard 1.0, Middle
' 1.125, Large 1.25). The chosen step is stored through Library.RegUtil and is capped by what fits
' on the screen. LoadFontSize reads the saved step and limits it with GetExpansionLimits, which
' test-scales a throwaway form against monitor bounds. FormExpansion then applies the step: it
' lists every control in a DataSet, pauses sheet redraw and control auto-sizing, scales the
' target, rescales leaf fonts and sheet cell sizes, applies per-form CSV overrides, and restores
' the paused state. The pause and restore helpers share static lists, so they must run as a pair
' within one call.
Imports Jalnorex.Pap05.Framework.Data
Imports Infragistics.Win
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports Infragistics.Win.Misc
Imports System.Drawing
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data.DataList
Imports MyLib = Jalnorex.Pap05.Framework.Library.Math
Imports CsvLoader = Framework.Library.CSV

''' <summary>
''' フォントサイズ変更処理を行うクラス
''' </summary>
''' <remarks></remarks>
<ClassVersionAttribute("11.0.0")> _
Public Class SizeChangeController

    ''' <summary>フォントサイズ拡大率</summary>
    Private Shared m_Magnification As Single = 1

    ''' <summary>フォントサイズ拡大率の取得関数</summary>
    Public Shared ReadOnly Property Magnification() As Single
        Get
            ' Holds the factor from the most recent FormExpansion call: 1, 1.125 or 1.25. It is
            ' shared by every form in the process, not kept per form.
            Return m_Magnification
        End Get
    End Property

    Private Shared m_IsUISizeDemo As Boolean = False

    ''' <summary>UISizeDemoオブジェクト獲得フラッグ</summary>
    Public Shared ReadOnly Property IsUISizeDemo() As Boolean
        Get
            ' The setting is read again on every access, with no caching. A missing value counts
            ' as "N", and surrounding spaces and letter case are ignored, so " y " also returns
            ' True.
            Dim UISizeDemo As String = Library.RegUtil.GetSettingString("UISizeDemo", Nothing)
            If UISizeDemo Is Nothing Then
                UISizeDemo = "N"
            Else
                UISizeDemo = UISizeDemo.Trim.ToUpper()
            End If

            ' Only the exact value "Y" after trimming turns the flag on; anything else, including
            ' an empty string, gives False.
            If UISizeDemo = "Y" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>フォントサイズを保存する処理</summary>
    ''' <remarks></remarks>
    Public Shared Sub SaveFontSize(ByVal t As ExpansionType)
        ' A value outside the three enum members leaves this empty string, and the empty string is
        ' still written to the setting.
        Dim FontSizeValue As String = String.Empty
        Select Case t
            Case ExpansionType.Standard
                FontSizeValue = "S"
            Case ExpansionType.Middle
                FontSizeValue = "M"
            Case ExpansionType.Large
                FontSizeValue = "L"
        End Select
        ' LoadFontSize reads this "FontSize" key from the "SystemInfo" section back and maps "S",
        ' "M" and "L" to the enum.
        Library.RegUtil.SaveSettingString("FontSize", FontSizeValue, "SystemInfo")
    End Sub

    ''' <summary>フォントサイズを読み込む処理</summary>
    ''' <returns>読み込まれたフォントサイズ</returns>
    ''' <remarks></remarks>
    Public Shared Function LoadFontSize() As ExpansionType
        ' Without a form, the screen check falls back to the widest monitor.
        Return LoadFontSize(Nothing)
    End Function
    ''' <summary>フォントサイズを読み込む処理</summary>
    ''' <returns>読み込まれたフォントサイズ</returns>
    ''' <remarks></remarks>
    Public Shared Function LoadFontSize(form As Form) As ExpansionType

        '拡大処理が不要な条件かを判断し、拡大処理が不要であればNULLを返す。

        ' 設定初期値
        Dim fontSize As ExpansionType = ExpansionType.Standard

        ' The stored letter is upper-cased but not trimmed, so " L" falls through to Standard.
        Dim FontSizeReg As String = Library.RegUtil.GetSettingString("FontSize", "SystemInfo")

        If (FontSizeReg Is Nothing) Then
            ' Nothing converts to the enum's default, Standard (0), so a missing setting cannot be
            ' told apart from a saved "S".
            Return Nothing
        End If

        ' 取得した文字列を大文字にする。
        Dim CheckString As String = FontSizeReg.ToUpper()

        ' 大文字の値からフォントサイズを設定する。
        If (CheckString = "L") Then
            fontSize = ExpansionType.Large
        ElseIf (CheckString = "M") Then
            fontSize = ExpansionType.Middle
        End If
        ' The saved step is capped by what a 1024x730 window can show at that step on the relevant
        ' monitor.
        Dim expansionLimit As ExpansionType
        If form Is Nothing Then
            ' With no form, GetExpansionLimits measures against the widest attached monitor.
            expansionLimit = SizeChangeController.GetExpansionLimits(1024, 730)
        Else
            ' With a form, the monitor nearest to it is used, so the cap can differ between forms
            ' on different screens.
            expansionLimit = SizeChangeController.GetExpansionLimits(1024, 730, MonitorController.GetNearestMonitor(form))
        End If

        ' The cap only lowers the saved choice and never raises it. For example, a saved Large
        ' with a Middle limit becomes Middle, and a saved Middle with a Large limit stays Middle.
        Select Case expansionLimit
            Case ExpansionType.Middle
                If (fontSize = ExpansionType.Large) Then fontSize = ExpansionType.Middle
            Case ExpansionType.Standard
                If (fontSize <> ExpansionType.Standard) Then fontSize = ExpansionType.Standard
        End Select
        Return fontSize
    End Function

    ''' <summary>指定されたフォームが画面に収まるフォントサイズを返す処理</summary>
    ''' <param name="fm">対象のフォーム</param>
    ''' <returns>指定フォームが画面におさまるその時点において表示できるフォントサイズ(規定値に達していても一番上の選択値を返す)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetExpansionLimits(ByVal fm As Form) As ExpansionType
        ' Passing Nothing as the screen makes the core overload pick the widest monitor.
        Return GetExpansionLimits(fm.Width, fm.Height, Nothing)
    End Function
    ''' <summary>フォームと画面解像度を元に指定されたフォントサイズで表示可能かどうかを返す処理</summary>
    ''' <returns>指定フォームが使用中の画面におさまるその時点において表示できるフォントサイズ(規定値に達していても一番上の選択値を返す)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetExpansionLimits(ByVal fm As Form, ByVal currentScreen As Screen) As ExpansionType
        Return GetExpansionLimits(fm.Width, fm.Height, currentScreen)
    End Function

    ''' <summary>指定されたサイズが画面に収まるフォントサイズを返す処理</summary>
    ''' <returns>指定サイズが画面におさまるその時点において表示できるフォントサイズ(規定値に達していても一番上の選択値を返す)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetExpansionLimits(ByVal width As Integer, ByVal height As Integer) As ExpansionType
        ' Used by LoadFontSize with the fixed 1024x730 reference size.
        Return GetExpansionLimits(width, height, Nothing)
    End Function

    ''' <summary>指定されたサイズと画面解像度を元に指定されたフォントサイズで表示可能かどうかを返す処理</summary>
    ''' <returns>指定フォームが使用中の画面におさまるその時点において表示できるフォントサイズ(規定値に達していても一番上の選択値を返す)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetExpansionLimits(ByVal width As Integer, ByVal height As Integer, ByVal currentScreen As Screen) As ExpansionType

        '現在のディスプレイのサイズ
        Dim targetArea As Rectangle = New Rectangle(0, 0, 0, 0)

        ' Without a screen, the widest monitor is picked by width alone, and its height comes
        ' along with it. Bounds include the taskbar area, because the working area is not used.
        If (currentScreen Is Nothing) Then

            'フォームの幅が一番大きいディスプレイを使用する
            For Each s As Screen In Screen.AllScreens
                If (targetArea.Width < s.Bounds.Width) Then
                    targetArea = s.Bounds
                End If
            Next

        Else
            targetArea = currentScreen.Bounds
        End If

        '条件デフォルト以下

        Dim expansionValues As Single() = New Single() {1.25F, 1.125F, 1.0F}
        ' The two arrays run in parallel from the largest factor to the smallest, so the first
        ' factor that fits is the largest one that fits.
        Dim expansionTypes As ExpansionType() = New ExpansionType() {ExpansionType.Large, ExpansionType.Middle, ExpansionType.Standard}

        For expansion As Integer = 0 To expansionValues.Length - 1
            ' A new throwaway Form is measured on each pass and disposed in Finally, so the
            ' caller's form is never resized here.
            Dim frm As New Form()
            Try
                '画面が収まる確認（大きいものから）
                frm.Size = New Size(width, height)

                ' Form.Scale multiplies the outer size. For example, 1024x730 at 1.25 becomes
                ' about 1280x912.
                frm.Scale(expansionValues(expansion))

                ' ClientSize excludes borders and title bar, so it is smaller than the scaled
                ' outer size. On a 1024x768 screen with 1024x730 input, 1.25 (1280 wide) and 1.125
                ' (1152 wide) fail, and 1.0 fits because the client width is under 1024.
                If frm.ClientSize.Width <= targetArea.Width And frm.ClientSize.Height <= targetArea.Height Then
                    '一番大きなサイズのフォントサイズが入る

                    Return expansionTypes(expansion)
                End If
            Finally
                ' Runs on both the Return path and the loop path, so each test form is released.
                If Not frm Is Nothing Then frm.Dispose()
            End Try
        Next

        '何もあてはまらなければスタンダードのフォントサイズ
        Return expansionTypes(2)
    End Function

    ''' <summary>フォントサイズを設定する処理</summary>
    ''' <remarks></remarks>
    Public Shared Sub FormExpansion(ByVal Target As Control, ByVal userContext As UserContextData)
        ' Defaults to adjusting the window size afterwards.
        FormExpansion(Target, userContext, True)
    End Sub
    Public Shared Sub FormExpansion(ByVal Target As Control, ByVal userContext As UserContextData, ByVal isAdjustWindowSize As Boolean)
        Dim ctrlExpansion As Jalnorex.Pap05.Framework.UI.SizeChangeController.ExpansionType
        ' A FormBase target locates its own monitor. Any other control uses its containing form,
        ' and if it has none, FindForm gives Nothing and the widest monitor is used.
        If TypeOf Target Is FormBase Then
            ctrlExpansion = SizeChangeController.LoadFontSize(CType(Target, Form))
        Else
            ctrlExpansion = SizeChangeController.LoadFontSize(Target.FindForm)
        End If
        ' The step passed on is already capped by the screen check in LoadFontSize.
        FormExpansion(Target, userContext, ctrlExpansion, isAdjustWindowSize)

    End Sub

    ''' <summary>フォントサイズを設定する処理</summary>
    ''' <remarks></remarks>
    Public Shared Sub FormExpansion(ByVal Target As Control, ByVal userContext As UserContextData, ByVal expansion As ExpansionType)
        ' Defaults to adjusting the window size afterwards.
        FormExpansion(Target, userContext, expansion, True)
    End Sub
    ''' <summary>フォントサイズを設定する処理</summary>
    ''' <remarks></remarks>
    Public Shared Sub FormExpansion(ByVal Target As Control, ByVal userContext As UserContextData, ByVal expansion As ExpansionType, ByVal isAdjustWindowSize As Boolean)
        ' CtrlMode is the letter matched against the SizeKbn column of the per-form CSV in
        ' IndividualSetting.
        Dim CtrlMode As String
        Select Case expansion
            Case ExpansionType.Large
                m_Magnification = 1.25
                CtrlMode = "L"
            Case ExpansionType.Middle
                m_Magnification = 1.125
                CtrlMode = "M"
            Case ExpansionType.Standard
                m_Magnification = 1
                ' Standard returns before touching any control. Controls already enlarged by an
                ' earlier call are not shrunk back, and only Magnification is reset to 1.
                Exit Sub
        End Select

        ' The table lists every control in the target's tree with its name, instance and short
        ' type name. The helpers below query it by Type or Name instead of walking the tree again.
        Dim ContList As DataSet = New DataSet()
        ContList.Tables.Add("ContTable")
        ContList.Tables("ContTable").Columns.Add("Name", GetType(String))
        ContList.Tables("ContTable").Columns.Add("Instance", GetType(Object))
        ContList.Tables("ContTable").Columns.Add("Type", GetType(String))

        ' Tracks whether scaleChangeControlOff has saved its state, so the Catch block only
        ' restores lists that were filled in this call.
        Dim isControlOff As Boolean = False
        Try
            'コントロール一覧作成
            CreateControlList(Target, ContList)

            '再描画前処理
            changeRedraw(ContList, False)

            '値変更の不具合を防止するため
            scaleChangeControlOff(ContList, m_Magnification)
            ' Set right after the pause, so any failure from here on puts the saved AutoSize flags
            ' back.
            isControlOff = True


            ' A default Size of (0,0) means "no override"; it is replaced only when the current
            ' form is larger than its scaled design size.
            Dim newClientSize As New Size()

            If TypeOf Target Is FormBase Then
                Dim targetForm As FormBase = CType(Target, FormBase)

                ' A temporary FormBase measures the scaled design size without disturbing the
                ' target.
                Using w As New FormBase()
                    w.Size = targetForm.DesignSize
                    w.Scale(m_Magnification)

                    ' Each dimension takes the larger of the current size and the scaled design
                    ' size. For example, a 1000x700 design at 1.25 gives 1250x875; a current
                    ' 1300x800 form then yields 1300x875.
                    If w.Width < targetForm.Width OrElse w.Height < targetForm.Height Then
                        newClientSize = New Size(
                            IIf(w.Width < targetForm.Width, targetForm.Width, w.Width),
                            IIf(w.Height < targetForm.Height, targetForm.Height, w.Height))
                    End If
                End Using
                ' The form is reset to its design size first, so Scale starts from the designed
                ' layout rather than from a size the user resized to.
                targetForm.Size = targetForm.DesignSize
                targetForm = Nothing
            End If

            'スケールチェンジ
            Target.Scale(m_Magnification)

            ' Compares against (0,0), so the enlarged size from above is applied only when it was
            ' computed.
            If newClientSize <> Nothing Then
                Target.Size = newClientSize
            End If

            '一般コントロールリサイズ
            sizeChangeCtrls(Target, m_Magnification)


            ' Runs after the general font pass and Target.Scale, so sheet cell sizes and the fixed
            ' bar heights set there are not scaled a second time.
            IndividualSetting_Auto(ContList, m_Magnification)

            '専用代替処理
            IndividualSetting(Target, userContext, CtrlMode, ContList)

            '値変更不具合防止設定の解除
            scaleChangeControlRestore(ContList)
            ' Cleared once the restore has run, so the Catch block does not restore twice.
            isControlOff = False

            '再描画
            changeRedraw(ContList, True)

            'メインフォームはウィンドウのサイズを調整
            If isAdjustWindowSize AndAlso TypeOf Target Is FormBase Then
                ' Only FormBase targets have their window size adjusted, and only when the caller
                ' asked for it.
                FormBase.AdjustWindowSize(CType(Target, FormBase))
            End If

            'フォントサイズ変更済を設定する
            If TypeOf Target Is FormBase Then
                Dim frmb As FormBase = CType(Target, FormBase)
                ' Reached only when every step above has succeeded; a failure leaves the flag
                ' untouched.
                frmb.IsExpansioned = True
            End If

            '見た目切替処理用にTargetを再描画させる
            Target.Refresh()

        Catch ex As Exception
            ' Undoes the pause only if it actually ran, then re-enables sheet redraw so sheets do
            ' not stay frozen after the error.
            If isControlOff Then scaleChangeControlRestore(ContList)
            changeRedraw(ContList, True)
            ' The original failure is kept as the inner exception.
            Throw New Exception("フォントサイズ連動処理でエラーが発生しました。", ex)
        Finally
            If ContList IsNot Nothing Then
                ' Disposing the DataSet releases only the table; the listed controls themselves
                ' are unaffected.
                ContList.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' コントロールリストを作成する処理
    ''' </summary>
    ''' <param name="cont">コントロール</param>
    ''' <param name="ContList">データセット</param>
    ''' <remarks></remarks>
    Private Shared Sub CreateControlList(ByVal cont As Control, ByVal ContList As DataSet)

        ' このコントロール情報の追加
        If Not cont Is Nothing Then
            ' Rows are added in pre-order, the root control first and then each child subtree, so
            ' the table covers the whole tree.
            Dim newRow As DataRow = ContList.Tables("ContTable").NewRow
            newRow("Name") = cont.Name
            newRow("Instance") = cont
            ' Only the short type name is stored. The Select filters elsewhere match it exactly,
            ' so a subclass with a different name is not picked up by them.
            newRow("Type") = cont.GetType().Name
            ContList.Tables("ContTable").Rows.Add(newRow)
        End If

        ' 子コントロールの再帰的呼び出し
        For Each c As Control In cont.Controls
            ' Recursion goes through every level of nested containers.
            CreateControlList(c, ContList)
        Next

    End Sub

    ''' <summary>
    ''' Applies hand-tuned bounds, fonts and sheet row or column sizes from a CSV named after the
    ''' form's type. The values are absolute and overwrite the automatic scaling done earlier in
    ''' FormExpansion.
    ''' </summary>
    Private Shared Sub IndividualSetting(ByVal Target As Control, ByVal userContext As UserContextData, ByVal SizeKbn As String, ByVal ContList As DataSet)
        Dim LoginIsFwk As Boolean = False
        Dim ForceIsFwk As Boolean = False
        'サブシステムIDがFWKならOK
        If Object.Equals(userContext.SubSystemID, "Fwk") Then
            ' The comparison is case-sensitive, so only "Fwk" sets this flag.
            LoginIsFwk = True
        End If
        'バージョンが0ならOK
        If userContext.SubSystemVersion = 0 Then
            ForceIsFwk = True
        End If

        ' 調整ファイルの取得
        Dim csvFilePath As String = String.Empty
        ' Both flags and the subsystem ID and version decide which folder the adjustment CSV is
        ' read from.
        csvFilePath = Library.PathInfo.GetCrfFilePath(LoginIsFwk, userContext.SubSystemID, userContext.SubSystemVersion, ForceIsFwk)


        'そのマシンにフレームワークをインストールしていないときはロードしない
        If Not AccessController.Instance.isCloud() Then
            'クラウドのときはcrfがないので、ファイルダウンロードの処理を通してあげる必要あり
            If Not IO.Directory.Exists(csvFilePath) Then Exit Sub
        End If

        ' Forms and the two tree page types use their own type name for the CSV file, and the name
        ' is joined to the folder path with no separator added.
        If TypeOf Target Is Form Or _
           TypeOf Target Is TreePageBase Or _
           TypeOf Target Is TreePageBase2 Then

            csvFilePath = csvFilePath + Target.GetType().Name + ".csv"
        Else
            ' A control with no containing form keeps the bare folder path. File.Exists is false
            ' for a folder, so the method exits below.
            Dim pfm As Form = Target.FindForm
            If pfm Is Nothing Then
            Else
                csvFilePath = csvFilePath + Target.FindForm.GetType().Name + ".csv"
            End If
        End If

        ' In the cloud case the folder check above is skipped; the file's existence is checked
        ' remotely and the file is then downloaded.
        If AccessController.Instance.isCloud Then
            Dim cloudUtil As New Library.CloudUtil
            Dim fileRet As Boolean = cloudUtil.CloudFileExists(csvFilePath)
            If Not fileRet Then
                Exit Sub
            End If
            ' From here on the local path returned by the download is used.
            csvFilePath = cloudUtil.FileDownload(csvFilePath)
        End If
        If Not IO.File.Exists(csvFilePath) Then Exit Sub

        '個別設定ファイルロード
        Dim CsvUtility As New CsvLoader.CsvUtility()
        Dim csvFormat As New CsvLoader.CsvFormat()

        ' A failed load is reported through Result rather than by an exception.
        Dim csvResult As CsvLoader.CsvLoadResultData = CsvUtility.LoadCsv(csvFilePath, True, csvFormat)

        If csvResult.Result = False Then Exit Sub


        ' Columns are renamed by position. The CSV must have at least nine columns, or the indexer
        ' throws and FormExpansion wraps the error.
        csvResult.CsvData.Columns(0).ColumnName = "SizeKbn"
        csvResult.CsvData.Columns(1).ColumnName = "Name"
        csvResult.CsvData.Columns(2).ColumnName = "RowOrColumn"
        csvResult.CsvData.Columns(3).ColumnName = "Index"
        csvResult.CsvData.Columns(4).ColumnName = "LocationX"
        csvResult.CsvData.Columns(5).ColumnName = "LocationY"
        csvResult.CsvData.Columns(6).ColumnName = "Width"
        csvResult.CsvData.Columns(7).ColumnName = "Height"
        csvResult.CsvData.Columns(8).ColumnName = "FontSize"

        ' Keeps only rows for the current step letter ("L" or "M"), so one CSV can hold settings
        ' for both steps.
        Dim ResultRows() As DataRow = csvResult.CsvData.Select("SizeKbn = '" + SizeKbn + "'")

        Dim targetRows() As DataRow

        For Each ResultRow As DataRow In ResultRows

            ' Looks up the control by its Name in the control table; when several controls share a
            ' name, the first one in tree order is used.
            targetRows = ContList.Tables("ContTable").Select("Name = '" + CType(ResultRow("Name"), String) + "'")

            If targetRows Is Nothing OrElse targetRows.Length <= 0 Then
                '存在しない場合　次へ
            Else
                Dim targetCont As Control = CType(targetRows(0)("Instance"), Control)

                ' An empty RowOrColumn means the row targets the control's own bounds and font
                ' instead of a sheet row or column.
                If Object.Equals(ResultRow("RowOrColumn"), "") Then
                    '行列による指定がなければ個別サイズ指定

                    '変化しない場合のために初期値設定
                    Dim xLoc As Integer = targetCont.Location.X
                    ' Each bound starts from the current, already scaled value, so a non-numeric
                    ' CSV field leaves that bound unchanged.
                    Dim yLoc As Integer = targetCont.Location.Y
                    Dim xSize As Integer = targetCont.Width
                    Dim ySize As Integer = targetCont.Height

                    ' A numeric value replaces the bound outright as an absolute pixel value; it
                    ' is not multiplied by the magnification.
                    If IsNumeric(ResultRow("LocationX")) = True Then xLoc = CType(ResultRow("LocationX"), Integer)
                    If IsNumeric(ResultRow("LocationY")) = True Then yLoc = CType(ResultRow("LocationY"), Integer)
                    If IsNumeric(ResultRow("Width")) = True Then xSize = CType(ResultRow("Width"), Integer)
                    If IsNumeric(ResultRow("Height")) = True Then ySize = CType(ResultRow("Height"), Integer)

                    targetCont.SetBounds(xLoc, yLoc, xSize, ySize)

                    '通常フォント、多行フォントそのものの変更はこれで対応
                    If IsNumeric(ResultRow("FontSize")) = True Then
                        ' Only the size changes; the font's family, style and unit are kept.
                        targetCont.Font = New Font(targetCont.Font.FontFamily, CType(ResultRow("FontSize"), Single), targetCont.Font.Style, targetCont.Font.Unit)
                    End If

                ElseIf IsNumeric(ResultRow("Index")) = True Then
                    '行列による指定があればシート用リサイズ（単行）
                    If TypeOf targetCont Is JalnorexMultiRowSheet Or _
                       TypeOf targetCont Is JalnorexMultiRowSheetEx Then
                        ' MultiRowSheet changes are made on a cloned template, which is assigned
                        ' back to the sheet after the Select Case.
                        Dim targetSht As MultiRowSheet = CType(targetCont, MultiRowSheet)
                        Dim tempTemp As Template = CType(targetSht.Template.Clone, Template)

                        Select Case CStr(ResultRow("RowOrColumn"))
                            Case "R"
                                ' Index and the size fields are converted implicitly from the CSV
                                ' text. For a multi-row sheet, "R" and "C" refer to template cell
                                ' rows and columns, not to data records.
                                Dim workRow As Integer = ResultRow("Index")
                                If IsNumeric(ResultRow("Height")) = True Then
                                    tempTemp.Cells.SetRowHeight(workRow, ResultRow("Height"))
                                End If
                                '単行のフォントサイズを設定
                                If IsNumeric(ResultRow("FontSize")) = True Then
                                    ' Sets the font of every cell in that template row; cells are
                                    ' indexed as (column, row).
                                    For i As Integer = 0 To tempTemp.Cells.MaxColumns - 1
                                        Dim textFont As Font = tempTemp.Cells(i, workRow).Font
                                        tempTemp.Cells(i, workRow).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                        textFont = Nothing
                                    Next
                                End If
                            Case "C"
                                Dim workColumn As Integer = ResultRow("Index")
                                If IsNumeric(ResultRow("Width")) = True Then
                                    tempTemp.Cells.SetColumnWidth(workColumn, ResultRow("Width"))
                                End If
                                If IsNumeric(ResultRow("FontSize")) = True Then
                                    ' Sets the font of every cell down that template column.
                                    For i As Integer = 0 To tempTemp.Cells.MaxRows - 1
                                        Dim textFont As Font = tempTemp.Cells(workColumn, i).Font
                                        tempTemp.Cells(workColumn, i).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                        textFont = Nothing
                                    Next
                                End If
                            Case "RH"
                                Dim workColumn As Integer = ResultRow("Index")
                                If IsNumeric(ResultRow("Width")) = True Then
                                    ' For "RH", Index selects a row-header column, and its width
                                    ' changes.
                                    tempTemp.RowHeaders.SetColumnWidth(workColumn, ResultRow("Width"))
                                End If
                                If IsNumeric(ResultRow("FontSize")) = True Then
                                    For i As Integer = 0 To tempTemp.RowHeaders.MaxRows - 1
                                        Dim textFont As Font = tempTemp.RowHeaders(workColumn, i).Font
                                        tempTemp.RowHeaders(workColumn, i).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                        textFont = Nothing
                                    Next
                                End If
                            Case "CH"
                                Dim workRow As Integer = ResultRow("Index")
                                If IsNumeric(ResultRow("Height")) = True Then
                                    ' For "CH", Index selects a column-header row, and its height
                                    ' changes.
                                    tempTemp.ColumnHeaders.SetRowHeight(workRow, ResultRow("Height"))
                                End If
                                If IsNumeric(ResultRow("FontSize")) = True Then
                                    For i As Integer = 0 To tempTemp.ColumnHeaders.MaxColumns - 1
                                        Dim textFont As Font = tempTemp.ColumnHeaders(i, workRow).Font
                                        tempTemp.ColumnHeaders(i, workRow).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                        textFont = Nothing
                                    Next
                                End If
                            Case Else
                                ' An unknown code ends the loop over all remaining CSV rows, and
                                ' the clone for this row is not assigned back.
                                Exit For
                        End Select

                        ' MaxMRows is read before the template swap and written back afterwards,
                        ' so the row count in effect before the swap is kept.
                        Dim ssize As Integer = targetSht.MaxMRows
                        targetSht.Template = tempTemp
                        targetSht.MaxMRows = ssize

                    ElseIf TypeOf targetCont Is JalnorexSheet Or _
                           TypeOf targetCont Is JalnorexSheetEx Then
                        ' A plain Sheet is edited in place through its Rows, Columns and header
                        ' collections, with no template clone.
                        Dim targetSht As Sheet = CType(targetCont, Sheet)
                        Select Case CStr(ResultRow("RowOrColumn"))
                            Case "R"
                                Dim workRow As Integer = ResultRow("Index")
                                If IsNumeric(ResultRow("Height")) = True Then
                                    targetSht.Rows(workRow).Height = ResultRow("Height")
                                End If
                                For i As Integer = 0 To targetSht.MaxColumns - 1
                                    If IsNumeric(ResultRow("FontSize")) = True Then
                                        Dim textFont As Font = targetSht.Rows(workRow).Font
                                        targetSht.Rows(workRow).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                        textFont = Nothing
                                    End If
                                Next
                            Case "C"
                                Dim workColumn As Integer = ResultRow("Index")
                                If IsNumeric(ResultRow("Width")) = True Then
                                    targetSht.Columns(workColumn).Width = ResultRow("Width")
                                End If
                                For i As Integer = 0 To targetSht.MaxRows - 1
                                    If IsNumeric(ResultRow("FontSize")) = True Then
                                        Dim textFont As Font = targetSht.Columns(workColumn).Font
                                        targetSht.Columns(workColumn).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                        textFont = Nothing
                                    End If
                                Next
                            Case "RH"
                                Dim workColumn As Integer = ResultRow("Index")
                                ' For a plain Sheet, header entries take only a font size; the
                                ' Width and Height fields are ignored.
                                If IsNumeric(ResultRow("FontSize")) = True Then
                                    Dim textFont As Font = targetSht.RowHeaders(workColumn).Font
                                    targetSht.RowHeaders(workColumn).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                    textFont = Nothing
                                End If
                            Case "CH"
                                Dim workRow As Integer = ResultRow("Index")
                                If IsNumeric(ResultRow("FontSize")) = True Then
                                    Dim textFont As Font = targetSht.ColumnHeaders(workRow).Font
                                    targetSht.ColumnHeaders(workRow).Font = New Font(textFont.FontFamily, CType(ResultRow("FontSize"), Single), textFont.Style, textFont.Unit)
                                    textFont = Nothing
                                End If
                        End Select
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Runs the fixed-size and sheet-geometry adjustments that the general font pass skips or
    ''' cannot handle, for each control listed in the table.
    ''' </summary>
    Private Shared Sub IndividualSetting_Auto(ByVal ContList As DataSet, ByVal newScale As Single)
        Dim cont As Control
        For Each r As DataRow In ContList.Tables("ContTable").Rows

            cont = CType(r("Instance"), Control)

            'FunctionControlの場合のみ、処理を追加
            If TypeOf cont Is JalnorexFunctionControl Then
                'ターゲットの幅を今のままに、
                '高さを36とした状態を計算し、何倍にすればその高さになるかをコントロールに
                '適用する
                'サイズにバグがありバージョンアップ後常時表示　数分待ちます等が出る為

                cont.Scale(1, CType(36 / cont.Height, Single))

            End If

            ' Like JalnorexFunctionControl above, the height is forced to 36 and the width is
            ' unchanged. For example, a height of 30 gives a factor of 36 / 30 = 1.2.
            If TypeOf cont Is JalnorexHeaderControl Then

                cont.Scale(1, CType(36 / cont.Height, Single))

            End If

            If TypeOf cont Is JalnorexStatusBar Then
                ' Status bars get a fixed height of 24, whatever the step.
                cont.Height = 24

            End If


            ' Cell geometry is rescaled here because sizeChangeCtrls changes only sheet fonts.
            If TypeOf cont Is JalnorexSheet Or _
               TypeOf cont Is JalnorexSheetEx Then
                Dim targetSht As Sheet = CType(cont, Sheet)
                Dim startLoc As Integer
                startLoc = 0

                Dim ch As Integer
                Dim gc As Integer
                Dim rh As Integer
                Dim rw As Integer
                Dim colWidth As Integer
                Dim rowHeight As Integer

                ' Each edge is placed at its scaled cumulative position, and widths are taken as
                ' differences between edges. This keeps the sheet's total size close to the exact
                ' scaled total.
                For ch = 0 To targetSht.ColumnHeaders.MaxRows - 1
                    rowHeight = targetSht.ColumnHeaders.GetRow(ch).Height
                    targetSht.ColumnHeaders.GetRow(ch).Height = CellSize(rowHeight, startLoc, newScale)
                    ' startLoc advances by the original size, not the scaled one, so each edge is
                    ' computed from unscaled positions.
                    startLoc = startLoc + rowHeight
                Next

                ' Each axis starts again at position 0, because headers and data areas are laid
                ' out separately.
                startLoc = 0
                For gc = 0 To targetSht.Rows.Count - 1
                    rowHeight = targetSht.Rows(gc).Height
                    targetSht.Rows(gc).Height = CellSize(rowHeight, startLoc, newScale)
                    startLoc = startLoc + rowHeight
                Next

                startLoc = 0
                For rh = 0 To targetSht.RowHeaders.MaxColumns - 1
                    colWidth = targetSht.RowHeaders.GetColumn(rh).Width
                    targetSht.RowHeaders.GetColumn(rh).Width = CellSize(colWidth, startLoc, newScale)
                    startLoc = startLoc + colWidth
                Next

                startLoc = 0
                For rw = 0 To targetSht.Columns.Count - 1
                    colWidth = targetSht.Columns(rw).Width
                    targetSht.Columns(rw).Width = CellSize(colWidth, startLoc, newScale)
                    startLoc = startLoc + colWidth
                Next

            End If

            If TypeOf cont Is JalnorexMultiRowSheet Or _
               TypeOf cont Is JalnorexMultiRowSheetEx Then
                Dim targetSht As MultiRowSheet = CType(cont, MultiRowSheet)
                ' The clone gets the same cumulative rescaling and is then assigned back to the
                ' sheet.
                Dim tempTemp As Template = CType(targetSht.Template.Clone, Template)
                Dim startLoc As Integer
                startLoc = 0

                Dim ch As Integer
                Dim gc As Integer

                Dim rh As Integer
                Dim rw As Integer

                Dim colWidth As Integer
                Dim rowHeight As Integer

                For ch = 0 To tempTemp.ColumnHeaders.MaxRows - 1
                    rowHeight = tempTemp.ColumnHeaders.GetRowHeight(ch)
                    tempTemp.ColumnHeaders.SetRowHeight(ch, CellSize(rowHeight, startLoc, newScale))
                    startLoc = startLoc + rowHeight
                Next

                startLoc = 0
                ' Row heights here come from the row-header section of the template; column widths
                ' come from the column-header section further down.
                For gc = 0 To tempTemp.RowHeaders.MaxRows - 1
                    rowHeight = tempTemp.RowHeaders.GetRowHeight(gc)
                    tempTemp.RowHeaders.SetRowHeight(gc, CellSize(rowHeight, startLoc, newScale))
                    startLoc = startLoc + rowHeight
                Next

                startLoc = 0
                For rh = 0 To tempTemp.RowHeaders.MaxColumns - 1
                    colWidth = tempTemp.RowHeaders.GetColumnWidth(rh)
                    tempTemp.RowHeaders.SetColumnWidth(rh, CellSize(colWidth, startLoc, newScale))
                    startLoc = startLoc + colWidth
                Next

                startLoc = 0
                For rw = 0 To tempTemp.ColumnHeaders.MaxColumns - 1
                    colWidth = tempTemp.ColumnHeaders.GetColumnWidth(rw)
                    tempTemp.ColumnHeaders.SetColumnWidth(rw, CellSize(colWidth, startLoc, newScale))
                    startLoc = startLoc + colWidth
                Next

                ' MaxMRows is saved and put back around the template assignment, as in
                ' IndividualSetting.
                Dim ssize As Integer = targetSht.MaxMRows
                targetSht.Template = tempTemp
                targetSht.MaxMRows = ssize

            End If

        Next

    End Sub

    ''' <summary>
    ''' 再描画計算の停止および再開を行う処理
    ''' </summary>
    ''' <param name="ContList"></param>
    ''' <param name="switch"></param>
    ''' <remarks></remarks>
    Private Shared Sub changeRedraw(ByVal ContList As DataSet, ByVal switch As Boolean)
        ' Turns drawing of every sheet-type control off (False) or back on (True). FormExpansion
        ' calls it with False before the changes and with True afterwards, including on error.
        Dim cont As Control

        'リサイズ
        For Each r As DataRow In ContList.Tables("ContTable").Rows
            cont = CType(r("Instance"), Control)
            If TypeOf cont Is JalnorexSheet Or TypeOf cont Is JalnorexSheetEx Then
                Dim targetSht As Sheet = CType(cont, Sheet)
                targetSht.Redraw = switch
            ElseIf TypeOf cont Is JalnorexMultiRowSheet Or TypeOf cont Is JalnorexMultiRowSheetEx Then
                Dim targetSht As MultiRowSheet = CType(cont, MultiRowSheet)
                targetSht.Redraw = switch
            End If

        Next

    End Sub

    ''' <summary>
    ''' Walks the control tree and scales fonts on leaf controls only. Containers keep their own
    ''' font and just pass the walk down to their children.
    ''' </summary>
    Private Shared Sub sizeChangeCtrls(ByVal cont As Control, ByVal newFontScale As Single)

        'リサイズ処理
        If TypeOf cont Is JalnorexFunctionControl Or _
           TypeOf cont Is JalnorexHeaderControl Or _
           TypeOf cont Is JalnorexStatusBar Then
            ' Exits before the recursion at the end, so controls inside these three bars are left
            ' alone; IndividualSetting_Auto sizes the bars instead.
            Exit Sub
        Else
            'コントロール処理
            'リサイズ処理

            Dim targetComboEditor As ComboBoxEditor
            Dim targetSupircombo As SuperiorComboEditor

            Dim notChildren As Boolean = False


            ' A control counts as a leaf when it has no child controls. Only leaves have their
            ' font and editor widths changed here.
            If cont.Controls Is Nothing Then
                notChildren = True
            ElseIf cont.Controls.Count = 0 Then
                notChildren = True
            End If


            If notChildren Then
                'できる限りフォントはコントロールに個別設定
                If TypeOf cont Is JalnorexSheet Or TypeOf cont Is JalnorexSheetEx Then
                    'シートはより詳細なフォント設定をした上でサイズそのものの設定も行う（はみだし！）
                    Dim targetSpd As Sheet = CType(cont, Sheet)

                    Dim cRow As Integer
                    Dim cCol As Integer

                    With targetSpd

                        'フォント設定
                        For cRow = 0 To .ColumnHeaders.MaxRows - 1
                            For cCol = 0 To .ColumnHeaders.MaxColumns - 1
                                ' Each header cell font is scaled and rounded down to two
                                ' decimals. For example, 9pt at 1.125 is 10.125, which becomes
                                ' 10.12, and 9pt at 1.25 becomes 11.25.
                                .ColumnHeaders(cCol, cRow).Font = New Font(.ColumnHeaders(cCol, cRow).Font.FontFamily, _
                                                                           CType(MyLib.RoundDown(CDec(.ColumnHeaders(cCol, cRow).Font.Size) * CDec(newFontScale), 2), Single), _
                                                                           .ColumnHeaders(cCol, cRow).Font.Style)
                            Next
                        Next

                        For cRow = 0 To .RowHeaders.MaxRows - 1
                            For cCol = 0 To .RowHeaders.MaxColumns - 1
                                .RowHeaders(cCol, cRow).Font = New Font(.RowHeaders(cCol, cRow).Font.FontFamily, _
                                                                        CType(MyLib.RoundDown(CDec(.RowHeaders(cCol, cRow).Font.Size) * CDec(newFontScale), 2), Single), _
                                                                        .RowHeaders(cCol, cRow).Font.Style)
                            Next
                        Next

                        For cRow = 0 To .MaxRows - 1
                            For cCol = 0 To .MaxColumns - 1

                                ' Data cells are scaled the same way as the header cells.
                                .Item(cCol, cRow).Font = New Font(.Item(cCol, cRow).Font.FontFamily, _
                                                                CType(MyLib.RoundDown(CDec(.Item(cCol, cRow).Font.Size) * CDec(newFontScale), 2), Single), _
                                                                .Item(cCol, cRow).Font.Style)

                                If TypeOf .Item(cCol, cRow).Editor Is ComboBoxEditor Then
                                    targetComboEditor = CType(.Item(cCol, cRow).Editor, ComboBoxEditor)

                                    ' Only positive widths are scaled, rounded up; 0 and negative
                                    ' values are left as they are. For example, 85 at 1.125 is
                                    ' 95.625, which becomes 96.
                                    If targetComboEditor.DropDownWidth > 0 Then
                                        targetComboEditor.DropDownWidth = CType(Math.Ceiling(targetComboEditor.DropDownWidth * newFontScale), _
                                                                                Integer)
                                    End If
                                    ' The changed editor is assigned back to the cell.
                                    .Item(cCol, cRow).Editor = targetComboEditor
                                    'サイズ変更時に文字位置が合わなくなるのを防ぐため
                                    'アレンジコンボのフォントサイズに追従
                                End If

                                If TypeOf .Item(cCol, cRow).Editor Is SuperiorComboEditor Then
                                    targetSupircombo = CType(.Item(cCol, cRow).Editor, SuperiorComboEditor)

                                    If targetSupircombo.DropDownWidth > 0 Then
                                        targetSupircombo.DropDownWidth = CType(Math.Ceiling(targetSupircombo.DropDownWidth * newFontScale), _
                                                                                Integer)
                                    End If

                                    ' The item height follows the cell font that was just scaled,
                                    ' so the drop-down list rows match the new text size.
                                    targetSupircombo.ItemHeight = .Item(cCol, cRow).Font.Height
                                    .Item(cCol, cRow).Editor = targetSupircombo
                                End If

                            Next
                        Next
                    End With

                ElseIf TypeOf cont Is JalnorexMultiRowSheet Or _
                   TypeOf cont Is JalnorexMultiRowSheetEx Then
                    'シートはより詳細なフォント設定をした上でサイズそのものの設定も行う（はみだし！）
                    Dim targetSpd As MultiRowSheet = CType(cont, MultiRowSheet)
                    ' MultiRowSheet fonts are changed on a cloned template, which is assigned back
                    ' after the loops.
                    Dim tempTemp As Template = CType(targetSpd.Template.Clone, Template)

                    Dim cRow As Integer
                    Dim cCol As Integer


                    'フォント設定
                    With tempTemp
                        For cRow = 0 To .ColumnHeaders.MaxRows - 1
                            For cCol = 0 To .ColumnHeaders.MaxColumns - 1
                                .ColumnHeaders(cCol, cRow).Font = New Font(.ColumnHeaders(cCol, cRow).Font.FontFamily, _
                                                                           CType(MyLib.RoundDown(CDec(.ColumnHeaders(cCol, cRow).Font.Size) * CDec(newFontScale), 2), Single), _
                                                                           .ColumnHeaders(cCol, cRow).Font.Style)
                            Next
                        Next

                        For cRow = 0 To .RowHeaders.MaxRows - 1
                            For cCol = 0 To .RowHeaders.MaxColumns - 1
                                .RowHeaders(cCol, cRow).Font = New Font(.RowHeaders(cCol, cRow).Font.FontFamily, _
                                                                        CType(MyLib.RoundDown(CDec(.RowHeaders(cCol, cRow).Font.Size) * CDec(newFontScale), 2), Single), _
                                                                        .RowHeaders(cCol, cRow).Font.Style)
                            Next
                        Next


                        For cRow = 0 To .Cells.MaxRows - 1
                            For cCol = 0 To .Cells.MaxColumns - 1
                                .Cells(cCol, cRow).Font = New Font(.Cells(cCol, cRow).Font.FontFamily, _
                                                                CType(MyLib.RoundDown(CDec(.Cells(cCol, cRow).Font.Size) * CDec(newFontScale), 2), Single), _
                                                                .Cells(cCol, cRow).Font.Style)

                                'サイズ変更時に文字位置が合わなくなるのを防ぐため
                                'アレンジコンボのフォントサイズに追従
                                If TypeOf .Cells(cCol, cRow).Editor Is ComboBoxEditor Then
                                    targetComboEditor = CType(.Cells(cCol, cRow).Editor, ComboBoxEditor)
                                    If targetComboEditor.DropDownWidth > 0 Then
                                        targetComboEditor.DropDownWidth = CType(Math.Ceiling(targetComboEditor.DropDownWidth * newFontScale), _
                                                                                Integer)
                                    End If
                                    .Cells(cCol, cRow).Editor = targetComboEditor
                                End If

                                If TypeOf .Cells(cCol, cRow).Editor Is SuperiorComboEditor Then
                                    targetSupircombo = CType(.Cells(cCol, cRow).Editor, SuperiorComboEditor)

                                    If targetSupircombo.DropDownWidth > 0 Then
                                        targetSupircombo.DropDownWidth = CType(Math.Ceiling(targetSupircombo.DropDownWidth * newFontScale), _
                                                                                Integer)
                                    End If

                                    targetSupircombo.ItemHeight = .Cells(cCol, cRow).Font.Height
                                    .Cells(cCol, cRow).Editor = targetSupircombo

                                End If
                            Next
                        Next
                    End With

                    ' The row count is kept around the template assignment, as elsewhere in this
                    ' class.
                    Dim sssize As Integer = targetSpd.MaxMRows
                    targetSpd.Template = tempTemp
                    targetSpd.MaxMRows = sssize

                ElseIf TypeOf cont Is WorkBook Then
                    'まずはタブから
                    Dim targerWorkBook As WorkBook = CType(cont, WorkBook)

                    ' The tab font is based on the workbook's Font, not on its current TabFont.
                    ' The sheets inside the workbook keep their fonts here.
                    targerWorkBook.TabFont = New Font(targerWorkBook.Font.FontFamily, _
                                                    CType(MyLib.RoundDown(CDec(targerWorkBook.Font.Size) * CDec(newFontScale), 2), Single), _
                                                    targerWorkBook.Font.Style)
                    'シートも影響を受けるため、SSシートと同じ処理を行うべきだが
                    'かなり複雑になるため、とりあえずタブのみにしている
                Else
                    'リサイズ処理
                    'コントロールのフォントのみ対応
                    cont.Font = New Font(cont.Font.FontFamily, _
                                         CType(MyLib.RoundDown(CDec(cont.Font.Size) * CDec(newFontScale), 2), Single), _
                                         cont.Font.Style)

                    'Buttonの場合にImageがのったままでは対応されないはずなので個別の処理が必要
                    If cont.GetType().Name = "JalnorexButtonForUserControl" Then

                        ' The image size is scaled only when an image is set, so button images
                        ' grow with the text. For example, 16x16 at 1.25 becomes 20x20.
                        If CType(cont, JalnorexButtonForUserControl).Appearance.Image IsNot Nothing Then
                            CType(cont, JalnorexButtonForUserControl).ImageSize = New Size(CType(CType(cont, JalnorexButtonForUserControl).ImageSize.Width * newFontScale, Single), CType(CType(cont, JalnorexButtonForUserControl).ImageSize.Height * newFontScale, Single))
                        End If

                    End If

                    If cont.GetType().Name = "SingleLineTextBox" AndAlso _
                        cont.Parent IsNot Nothing AndAlso _
                        cont.Parent.GetType().Name = "JalnorexMultiLineTextBox" Then

                        ' Keeps the multi-line box at least 2 pixels wider than its inner
                        ' single-line box after the font change. For example, a 202-wide child
                        ' inside a 203-wide parent makes the parent 204.
                        If cont.Parent.Width - cont.Width < 2 Then
                            cont.Parent.Width = cont.Width + 2
                        End If

                    End If

                End If

            End If
        End If

        ' Recursion runs for every control that was not skipped above, so the whole subtree is
        ' visited.
        For Each c As Control In cont.Controls
            sizeChangeCtrls(c, newFontScale)
        Next

    End Sub

    ''' <summary>
    ''' Converts one cell size to its scaled size from its start position, so rounding errors do not
    ''' pile up across a row or column.
    ''' </summary>
    Private Shared Function CellSize(ByVal contSize As Integer, ByVal myLocation As Integer, ByVal magn As Single) As Integer

        ' A zero size stays zero, so hidden rows or columns remain hidden.
        If contSize = 0 Then Return 0

        ' The implicit conversion to Integer rounds half to even. For sizes 18 and 18 at 1.125,
        ' the first cell spans 0 to round(20.75) = 21, giving width 21. The second spans 21 to
        ' round(41.0) = 41, giving width 20. The total, 41, stays close to the exact 40.5.
        Dim work1 As Integer = myLocation * magn + 0.5F
        Dim work2 As Integer = (myLocation + contSize) * magn + 0.5F - work1

        Return work2


    End Function

    ' サイズ変更時の停止処理
    Private Shared Sub scaleChangeControlOff(ByVal contList As DataSet, ByVal scale As Single)

        ' 日付エディターを拡大率に応じて補正する
        aryDateTimeEditor2AutoSize.Clear()
        ' AutoSize values are saved in Name order. scaleChangeControlRestore runs the same query
        ' and sort on the same table and reads the list back by position, so the two calls must
        ' stay paired.
        Dim targetRows() As DataRow = contList.Tables(0).Select("Type = 'JalnorexDateTimeEditor2'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexDateTimeEditor2 = CType(targetRow("Instance"), JalnorexDateTimeEditor2)
            ' The shared list is cleared first, so only controls of the current call are kept. A
            ' second FormExpansion between pause and restore would overwrite it.
            aryDateTimeEditor2AutoSize.Add(target.AutoSize)
            target.AutoSize = False
            ' The four drop-down widths are scaled with rounding up and are not put back on
            ' restore, so the wider lists remain. For example, 85 at 1.25 is 106.25, which becomes
            ' 107.
            target.cmbEra.DropDownWidth = CType(Math.Ceiling(target.cmbEra.DropDownWidth * scale), Integer)
            target.cmbYear.DropDownWidth = CType(Math.Ceiling(target.cmbYear.DropDownWidth * scale), Integer)
            target.cmbMonth.DropDownWidth = CType(Math.Ceiling(target.cmbMonth.DropDownWidth * scale), Integer)
            target.cmbDay.DropDownWidth = CType(Math.Ceiling(target.cmbDay.DropDownWidth * scale), Integer)
        Next

        ' 日付エディターを拡大率に応じて補正する
        aryResultDateTimeEditor2AutoSize.Clear()
        targetRows = contList.Tables(0).Select("Type = 'JalnorexResultDateTimeEditor2'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexResultDateTimeEditor2 = CType(targetRow("Instance"), JalnorexResultDateTimeEditor2)
            aryResultDateTimeEditor2AutoSize.Add(target.AutoSize)
            target.AutoSize = False
            target.cmbEra.DropDownWidth = CType(Math.Ceiling(target.cmbEra.DropDownWidth * scale), Integer)
            target.cmbYear.DropDownWidth = CType(Math.Ceiling(target.cmbYear.DropDownWidth * scale), Integer)
            target.cmbMonth.DropDownWidth = CType(Math.Ceiling(target.cmbMonth.DropDownWidth * scale), Integer)
            target.cmbDay.DropDownWidth = CType(Math.Ceiling(target.cmbDay.DropDownWidth * scale), Integer)
        Next

        ' 日付エディター3を拡大率に応じて補正する
        aryDateTimeEditor3AutoSize.Clear()
        targetRows = contList.Tables(0).Select("Type = 'JalnorexDateTimeEditor3'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexDateTimeEditor3 = CType(targetRow("Instance"), JalnorexDateTimeEditor3)
            aryDateTimeEditor3AutoSize.Add(target.AutoSize)
            target.AutoSize = False
            target.cmbEra.DropDownWidth = CType(Math.Ceiling(target.cmbEra.DropDownWidth * scale), Integer)
            target.cmbYear.DropDownWidth = CType(Math.Ceiling(target.cmbYear.DropDownWidth * scale), Integer)
            target.cmbMonth.DropDownWidth = CType(Math.Ceiling(target.cmbMonth.DropDownWidth * scale), Integer)
            target.cmbDay.DropDownWidth = CType(Math.Ceiling(target.cmbDay.DropDownWidth * scale), Integer)
        Next

        ' 日付エディター3を拡大率に応じて補正する
        aryResultDateTimeEditor3AutoSize.Clear()
        targetRows = contList.Tables(0).Select("Type = 'JalnorexResultDateTimeEditor3'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexResultDateTimeEditor3 = CType(targetRow("Instance"), JalnorexResultDateTimeEditor3)
            aryResultDateTimeEditor3AutoSize.Add(target.AutoSize)
            target.AutoSize = False
            target.cmbEra.DropDownWidth = CType(Math.Ceiling(target.cmbEra.DropDownWidth * scale), Integer)
            target.cmbYear.DropDownWidth = CType(Math.Ceiling(target.cmbYear.DropDownWidth * scale), Integer)
            target.cmbMonth.DropDownWidth = CType(Math.Ceiling(target.cmbMonth.DropDownWidth * scale), Integer)
            target.cmbDay.DropDownWidth = CType(Math.Ceiling(target.cmbDay.DropDownWidth * scale), Integer)
        Next

        ' 改行追従テキストボックスを拡大率に応じて補正する
        aryMultiLineTextBoxAutoSize.Clear()
        targetRows = contList.Tables(0).Select("Type = 'JalnorexMultiLineTextBox'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexMultiLineTextBox = CType(targetRow("Instance"), JalnorexMultiLineTextBox)
            ' The previous IsScaleChanging value is saved, then the flag is set True for the
            ' duration of the scaling.
            aryMultiLineTextBoxAutoSize.Add(target.IsScaleChanging)
            target.IsScaleChanging = True
        Next

        ' 電話番号テキストボックスを拡大率に応じて補正する
        ' (自動リサイズ機能により拡大・縮小時の処理が特殊なため停止)
        aryTelEditorAutoSize.Clear()
        targetRows = contList.Tables(0).Select("Type = 'JalnorexTelEditor'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexTelEditor = CType(targetRow("Instance"), JalnorexTelEditor)
            ' AutoFitResize is switched off during scaling, and its earlier value is saved for the
            ' restore.
            aryTelEditorAutoSize.Add(target.AutoFitResize)
            target.AutoFitResize = False
        Next

        'コンボエディタを拡大率に応じて補正する
        targetRows = contList.Tables(0).Select("Type = 'JalnorexComboEditor'")
        ' Plain combo editors only have their drop-down width widened, rounded up; no state is
        ' saved for them, because nothing needs to be restored.
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexComboEditor = CType(targetRow("Instance"), JalnorexComboEditor)
            target.DropDownWidth = CType(Math.Ceiling(target.DropDownWidth * scale), Integer)
        Next
    End Sub
    ''' <summary>
    ''' Puts back the flags that scaleChangeControlOff saved. It must be given the same control
    ''' table so that each sorted query yields the same rows in the same order as when the lists
    ''' were filled.
    ''' </summary>
    Private Shared Sub scaleChangeControlRestore(ByVal contList As DataSet)

        ' 日付エディターの停止処理を解除する
        Dim index As Integer = 0
        Dim targetRows() As DataRow = contList.Tables(0).Select("Type = 'JalnorexDateTimeEditor2'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexDateTimeEditor2 = CType(targetRow("Instance"), JalnorexDateTimeEditor2)
            ' The index lines up with the order in which scaleChangeControlOff added entries for
            ' this type.
            target.AutoSize = CBool(aryDateTimeEditor2AutoSize(index))
            index += 1
        Next

        ' 日付エディターの停止処理を解除する
        index = 0
        targetRows = contList.Tables(0).Select("Type = 'JalnorexResultDateTimeEditor2'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexResultDateTimeEditor2 = CType(targetRow("Instance"), JalnorexResultDateTimeEditor2)
            target.AutoSize = CBool(aryResultDateTimeEditor2AutoSize(index))
            index += 1
        Next

        ' 日付エディターの停止処理を解除する
        index = 0
        targetRows = contList.Tables(0).Select("Type = 'JalnorexDateTimeEditor3'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexDateTimeEditor3 = CType(targetRow("Instance"), JalnorexDateTimeEditor3)
            target.AutoSize = CBool(aryDateTimeEditor3AutoSize(index))
            index += 1
        Next

        ' 日付エディターの停止処理を解除する
        index = 0
        targetRows = contList.Tables(0).Select("Type = 'JalnorexResultDateTimeEditor3'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexResultDateTimeEditor3 = CType(targetRow("Instance"), JalnorexResultDateTimeEditor3)
            target.AutoSize = CBool(aryResultDateTimeEditor3AutoSize(index))
            index += 1
        Next

        ' 改行追従テキストボックスの停止処理を解除する
        index = 0
        targetRows = contList.Tables(0).Select("Type = 'JalnorexMultiLineTextBox'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexMultiLineTextBox = CType(targetRow("Instance"), JalnorexMultiLineTextBox)
            ' Restores the IsScaleChanging value saved before scaling instead of simply setting it
            ' to False.
            target.IsScaleChanging = CBool(aryMultiLineTextBoxAutoSize(index))
            index += 1
        Next

        ' 電話番号テキストボックスの停止処理を解除する
        index = 0
        targetRows = contList.Tables(0).Select("Type = 'JalnorexTelEditor'", "Name ASC")
        For Each targetRow As DataRow In targetRows
            Dim target As JalnorexTelEditor = CType(targetRow("Instance"), JalnorexTelEditor)
            ' The last restore step; combo editor widths are not restored, so their scaled widths
            ' remain.
            target.AutoFitResize = CBool(aryTelEditorAutoSize(index))
            index += 1
        Next
    End Sub

    ' 日付エディターのサイズ変更時位置ずれ補正情報を保持する一覧
    Private Shared aryDateTimeEditor2AutoSize As New ArrayList
    ' 日付エディターのサイズ変更時位置ずれ補正情報を保持する一覧
    Private Shared aryResultDateTimeEditor2AutoSize As New ArrayList
    ' 日付エディター3のサイズ変更時位置ずれ補正情報を保持する一覧
    Private Shared aryDateTimeEditor3AutoSize As New ArrayList
    ' 日付エディター3のサイズ変更時位置ずれ補正情報を保持する一覧
    Private Shared aryResultDateTimeEditor3AutoSize As New ArrayList
    ' 改行追従テキストボックスのサイズ変更時位置ずれ補正情報を保持する一覧
    Private Shared aryMultiLineTextBoxAutoSize As New ArrayList
    ' 電話番号テキストボックスのサイズ変更時位置ずれ補正情報を保持する一覧
    Private Shared aryTelEditorAutoSize As New ArrayList

    ''' <summary>フォントサイズ区分を表す列挙子</summary>
    Public Enum ExpansionType
        ''' <summary>スタンダード</summary>
        Standard = 0
        ''' <summary>ミドル</summary>
        Middle = 1
        ''' <summary>ラージ</summary>
        Large = 2
    End Enum
End Class
