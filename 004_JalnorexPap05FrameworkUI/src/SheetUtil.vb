' Validates and converts Japanese-era dates that are typed into four separate cells of one grid
' row: era text, year, month and day. DateCheckBySheet reads the cells and asks DateCheck or
' DateCheckEx which part fails. It empties that part and every finer part, lets a fully blank
' group pass, and otherwise puts one cell error on the group unless NewPosition lies inside the
' same group. DateConvertBySheet reads the same cells, turns the era text into a number through
' EraChangeNumber or EraChangeNumberEx, and builds a Western-calendar Date through DateUtil,
' reporting success in a SheetUtilResultData. Both have overloads for single-row and multi-row
' sheets in plain and Ex forms, and a position of -1 means the part has no column and is taken
' from DeafultValue.
Imports Jalnorex.Pap05.Framework.Library
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' Holds only Shared functions and no fields, so calls share no state. Every method creates its own
''' DateUtil, and the overloads of each public function differ in the sheet type, in the extra
''' MRowNumber index on multi-row sheets, and in the era matcher used.
''' </summary>
Public Class SheetUtil

    ''' <summary>
    ''' Returns the column that was marked in error, or -1 when the date is valid, the group is
    ''' entirely blank, or NewPosition is one of the group's own cells on the same row. Cell texts
    ''' are changed in place before that decision, so a failing check can empty cells and still
    ''' return -1. Callers get one of the four position values or -1, never any other column number.
    ''' </summary>
    Public Shared Function DateCheckBySheet(ByVal Sheet As JalnorexSheet, _
                                            ByVal EraPosition As Integer, _
                                            ByVal YearPosition As Integer, _
                                            ByVal MonthPosition As Integer, _
                                            ByVal DayPosition As Integer, _
                                            ByVal RowNumber As Integer, _
                                            ByVal NewPosition As GrapeCity.Win.ElTabelle.Position, _
                                            Optional ByVal DeafultValue As Date = #1/1/1900#) As Integer
        ''日付チェック 日付が入力されれば通過　空白も通過　但しどこか一部が入力されていればエラー
        ''エラーの場合は項目のチェックを行う
        ''エラーの場合はエラーを表示　入力があった項目を空白にする
        Dim Err As Integer = -1
        Dim dtUtil As New DateUtil
        Dim numberEditor As New GrapeCity.Win.ElTabelle.Editors.NumberEditor

        ' Exceptions from reading or writing cells are caught below and only shown in a message
        ' box, so they do not reach the caller and no cell error is set on that path.
        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                ' With no era column, the era comes from DeafultValue as converted by
                ' ToJapaneseEra. That keeps a complete four-part date for DateCheck, and the year,
                ' month and day branches below fall back the same way.
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                ' The era text is passed on as typed, with no trimming. DateCheck compares it with
                ' era names using =, so extra spaces in the cell make the era fail.
                era = Sheet(EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                ' Year, month and day go through NullReplace.NInt, so the range checks test its
                ' Integer result rather than the raw cell text.
                year = NullReplace.NInt(Sheet(YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(DayPosition, RowNumber).Text)
            End If

            ' LastError is the first failing part in the order era, year, month, day: 0, 1, 2 or
            ' 3. A valid date gives -1, in which case no case below runs and Err stays -1.
            Dim LastError As Integer = DateCheck(era, year, month, day)

            ' Each case empties the failing part and every finer part, working from day upward so
            ' that Err ends on the coarsest cleared column. Example: with era, year, month and day
            ' in columns 2, 3, 4 and 5 and a month outside GetMonthRange, case 2 empties columns 5
            ' and 4 and leaves Err = 4, while era and year keep their text.
            Select Case LastError
                Case 0
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                    ' An era error empties all four cells when all four columns exist. The blank
                    ' test below then finds an empty group and returns -1, so in this form an
                    ' unknown era is cleared and passes without a mark.
                    If EraPosition <> -1 Then
                        Sheet(EraPosition, RowNumber).Text = ""
                        Err = EraPosition
                    End If
                ' A year error keeps the era text, so the group is not blank afterwards and goes
                ' on to the marking step with Err on the year column.
                Case 1
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                Case 2
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                Case 3
                    ' When DayPosition is -1 the day came from DeafultValue. Nothing is cleared,
                    ' Err stays -1, and the call passes even though the day check failed.
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
            End Select


            ' The group text is read again after clearing, so it reflects the emptied cells rather
            ' than the original input.
            Dim SumDateText As String = ""
            If EraPosition <> -1 Then
                SumDateText = SumDateText & Sheet(EraPosition, RowNumber).Text
            End If
            If YearPosition <> -1 Then
                SumDateText = SumDateText & Sheet(YearPosition, RowNumber).Text
            End If
            If MonthPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MonthPosition, RowNumber).Text
            End If
            If DayPosition <> -1 Then
                SumDateText = SumDateText & Sheet(DayPosition, RowNumber).Text
            End If

            '### [修正] ### 空白は通過
            '全てのテキストボックスに値がない場合
            If Trim(SumDateText) = "" Then
                ' An all-blank group is accepted. Any error marks left on its cells are removed,
                ' and -1 is returned before NewPosition is looked at.
                If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(DayPosition, RowNumber))
                If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(MonthPosition, RowNumber))
                If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(YearPosition, RowNumber))
                If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(EraPosition, RowNumber))
                Return -1
            End If


            ' Every mark carries the same title and message, whichever part failed. The message
            ' says an item is left unentered, which matches the cleared cells.
            Dim ErrTitle As String = "日付入力エラー"
            Dim ErrMessage As String = "未入力の項目があります。"

            ' NewPosition is compared only by its Column and Row.
            Dim mcol As Integer = NewPosition.Column
            Dim mrow As Integer = NewPosition.Row

            If Not Err = -1 Then
                ' When NewPosition is on the same row and one of the group's columns, the mark is
                ' withheld and -1 is returned, but the cleared cells stay empty. Example:
                ' RowNumber 7 with columns 2 to 5 and NewPosition (4, 7) gives -1, while
                ' NewPosition (6, 7) or (4, 8) marks Err.
                If (mrow = RowNumber And (mcol = EraPosition Or mcol = YearPosition Or mcol = MonthPosition Or mcol = DayPosition)) Then
                    Err = -1
                Else
                    ' All four cells lose their marks first, so after SetCellError only the Err
                    ' column carries a mark, even if an earlier call marked a different part.
                    If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(DayPosition, RowNumber))
                    If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(MonthPosition, RowNumber))
                    If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(YearPosition, RowNumber))
                    If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(EraPosition, RowNumber))
                    Sheet.Controller.SetCellError(New Position(Err, RowNumber), ErrTitle, ErrMessage)
                End If
            End If
            ' Err here is either -1 (nothing marked) or the one column that now carries the cell
            ' error.
            Return Err

        Catch except As Exception
            ' Only the message text is shown; cells cleared before the exception stay cleared.
            MsgBox(except.Message)
        End Try

    End Function

    ''' <summary>
    ''' Same steps as the JalnorexSheet form, but validation uses DateCheckEx, so an era
    ''' abbreviation is accepted too. Its blank pass is skipped when Err equals EraPosition and
    ''' the group held some input before the check.
    ''' </summary>
    Public Shared Function DateCheckBySheet(ByVal Sheet As JalnorexSheetEx, _
                                            ByVal EraPosition As Integer, _
                                            ByVal YearPosition As Integer, _
                                            ByVal MonthPosition As Integer, _
                                            ByVal DayPosition As Integer, _
                                            ByVal RowNumber As Integer, _
                                            ByVal NewPosition As GrapeCity.Win.ElTabelle.Position, _
                                            Optional ByVal DeafultValue As Date = #1/1/1900#) As Integer
        ''日付チェック 日付が入力されれば通過　空白も通過　但しどこか一部が入力されていればエラー
        ''エラーの場合は項目のチェックを行う
        ''エラーの場合はエラーを表示　入力があった項目を空白にする
        Dim Err As Integer = -1
        ' Works on JalnorexSheetEx with Position addressing, exactly like the JalnorexSheet form,
        ' and differs only in the era matcher and the blank rule below.
        Dim dtUtil As New DateUtil
        Dim numberEditor As New GrapeCity.Win.ElTabelle.Editors.NumberEditor

        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                ' The era text is passed on untrimmed, as in the JalnorexSheet form.
                era = Sheet(EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                year = NullReplace.NInt(Sheet(YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(DayPosition, RowNumber).Text)
            End If

            ' DateCheckEx returns the same codes as DateCheck, 0 to 3 for the failing part and -1
            ' when valid, so the Select Case below is unchanged.
            Dim LastError As Integer = DateCheckEx(era, year, month, day)

            ' OrgDateText must be built before the Select Case, because the cases empty the same
            ' cells it reads. Built afterwards, it could not tell a group emptied by an era error
            ' from one that was blank from the start.
            Dim OrgDateText As String = ""
            If EraPosition <> -1 Then OrgDateText = OrgDateText & Sheet(EraPosition, RowNumber).Text
            If YearPosition <> -1 Then OrgDateText = OrgDateText & Sheet(YearPosition, RowNumber).Text
            If MonthPosition <> -1 Then OrgDateText = OrgDateText & Sheet(MonthPosition, RowNumber).Text
            If DayPosition <> -1 Then OrgDateText = OrgDateText & Sheet(DayPosition, RowNumber).Text

            ' The clearing table matches the JalnorexSheet form: the failing part and every finer
            ' part are emptied, and Err is left on the coarsest cleared column.
            Select Case LastError
                Case 0
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                    If EraPosition <> -1 Then
                        Sheet(EraPosition, RowNumber).Text = ""
                        Err = EraPosition
                    End If
                Case 1
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                Case 2
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                Case 3
                    If DayPosition <> -1 Then
                        Sheet(DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
            End Select


            ' Read after clearing, unlike OrgDateText, so it is blank whenever every cell with a
            ' column has been emptied.
            Dim SumDateText As String = ""
            If EraPosition <> -1 Then
                SumDateText = SumDateText & Sheet(EraPosition, RowNumber).Text
            End If
            If YearPosition <> -1 Then
                SumDateText = SumDateText & Sheet(YearPosition, RowNumber).Text
            End If
            If MonthPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MonthPosition, RowNumber).Text
            End If
            If DayPosition <> -1 Then
                SumDateText = SumDateText & Sheet(DayPosition, RowNumber).Text
            End If

            '### [修正] ### 空白は通過
            '全てのテキストボックスに値がない場合
            If Not Err = EraPosition OrElse Trim(OrgDateText) = "" Then
                ' Reached when Err differs from EraPosition or the group was blank before the
                ' check. A rejected era clears all four parts and leaves Err at the era column.
                ' If the group held input, this blank pass is skipped, so the emptied group still
                ' goes on to the error marking below instead of passing as blank.
                If Trim(SumDateText) = "" Then
                    ' A blank group removes stale marks on all of its cells and passes with -1.
                    If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(DayPosition, RowNumber))
                    If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(MonthPosition, RowNumber))
                    If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(YearPosition, RowNumber))
                    If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(EraPosition, RowNumber))
                    Return -1
                End If
            End If


            ' Example: an unrecognised era with year, month and day filled. Case 0 empties all
            ' four cells and sets Err = EraPosition, and OrgDateText is not blank, so the blank
            ' pass above is skipped and the era cell is marked here, unless NewPosition lies in
            ' the group.
            Dim ErrTitle As String = "日付入力エラー"
            Dim ErrMessage As String = "未入力の項目があります。"

            ' NewPosition is compared by Column and Row only, as in the JalnorexSheet form.
            Dim mcol As Integer = NewPosition.Column
            Dim mrow As Integer = NewPosition.Row

            If Not Err = -1 Then
                ' If the next cell is inside this group, the mark is withheld and -1 is returned,
                ' even when the era was rejected and all four cells were emptied.
                If (mrow = RowNumber And (mcol = EraPosition Or mcol = YearPosition Or mcol = MonthPosition Or mcol = DayPosition)) Then
                    Err = -1
                Else
                    ' Clearing all four marks before setting one keeps exactly one marked cell per
                    ' group.
                    If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(DayPosition, RowNumber))
                    If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(MonthPosition, RowNumber))
                    If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(YearPosition, RowNumber))
                    If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New Position(EraPosition, RowNumber))
                    Sheet.Controller.SetCellError(New Position(Err, RowNumber), ErrTitle, ErrMessage)
                End If
            End If
            ' Returns the marked column, or -1 when nothing was marked.
            Return Err

        Catch except As Exception
            ' Reports the exception text only; any cells already emptied stay empty.
            MsgBox(except.Message)
        End Try

    End Function

    ''' <summary>
    ''' Multi-row form. Every cell is addressed as (MRowNumber, column, RowNumber) and marks use
    ''' MPosition. Validation uses DateCheck, so only full era names pass. The clearing and marking
    ''' rules match the JalnorexSheet form.
    ''' </summary>
    Public Shared Function DateCheckBySheet(ByVal Sheet As JalnorexMultiRowSheet, _
                                            ByVal EraPosition As Integer, _
                                            ByVal YearPosition As Integer, _
                                            ByVal MonthPosition As Integer, _
                                            ByVal DayPosition As Integer, _
                                            ByVal RowNumber As Integer, _
                                            ByVal MRowNumber As Integer, _
                                            ByVal NewPosition As GrapeCity.Win.ElTabelle.MPosition, _
                                            Optional ByVal DeafultValue As Date = #1/1/1900#) As Integer
        ''日付チェック 日付が入力されれば通過　空白も通過　但しどこか一部が入力されていればエラー
        ''エラーの場合は項目のチェックを行う
        ''エラーの場合はエラーを表示　入力があった項目を空白にする
        Dim Err As Integer = -1
        ' Same flow as the JalnorexSheet form. Only the cell addressing and the use of MPosition
        ' for error marks differ.
        Dim dtUtil As New DateUtil
        Dim numberEditor As New GrapeCity.Win.ElTabelle.Editors.NumberEditor

        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                ' Every read and write below uses this three-part index, so the same MRowNumber
                ' and RowNumber must name the group's row throughout the call.
                era = Sheet(MRowNumber, EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                year = NullReplace.NInt(Sheet(MRowNumber, YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MRowNumber, MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(MRowNumber, DayPosition, RowNumber).Text)
            End If


            ' Because this form uses DateCheck, an era abbreviation counts as an era error. With
            ' all four columns present it empties the whole group, and the blank pass then returns
            ' -1.
            Dim LastError As Integer = DateCheck(era, year, month, day)


            ' Clearing runs from day toward era within each case, leaving Err on the coarsest
            ' cleared column. A year error with month and day columns, for example, empties three
            ' cells and sets Err = YearPosition.
            Select Case LastError
                Case 0
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MRowNumber, MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(MRowNumber, YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                    If EraPosition <> -1 Then
                        Sheet(MRowNumber, EraPosition, RowNumber).Text = ""
                        Err = EraPosition
                    End If
                Case 1
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MRowNumber, MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(MRowNumber, YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                Case 2
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MRowNumber, MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                Case 3
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
            End Select


            ' Rebuilt from the cells after clearing, so only text that survived the Select Case
            ' counts toward the blank test.
            Dim SumDateText As String = ""
            If EraPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, EraPosition, RowNumber).Text
            End If
            If YearPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, YearPosition, RowNumber).Text
            End If
            If MonthPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, MonthPosition, RowNumber).Text
            End If
            If DayPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, DayPosition, RowNumber).Text
            End If

            '### [修正] ### 空白は通過
            '全てのテキストボックスに値がない場合
            If Trim(SumDateText) = "" Then
                ' An all-blank group has its marks removed through MPosition addresses and passes
                ' with -1.
                If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, DayPosition, RowNumber))
                If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, MonthPosition, RowNumber))
                If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, YearPosition, RowNumber))
                If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, EraPosition, RowNumber))
                Return -1
            End If


            ' Same title and message as the other forms.
            Dim ErrTitle As String = "日付入力エラー"
            Dim ErrMessage As String = "未入力の項目があります。"

            ' Only Column and Row of NewPosition take part in the comparison below.
            Dim mcol As Integer = NewPosition.Column
            Dim mrow As Integer = NewPosition.Row

            If Not Err = -1 Then
                ' A NewPosition inside the group suppresses the mark and returns -1, while the
                ' emptied cells stay empty.
                If (mrow = RowNumber And (mcol = EraPosition Or mcol = YearPosition Or mcol = MonthPosition Or mcol = DayPosition)) Then
                    Err = -1
                Else
                    ' All four marks are removed before the single new mark, so only the Err cell
                    ' stays marked.
                    If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, DayPosition, RowNumber))
                    If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, MonthPosition, RowNumber))
                    If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, YearPosition, RowNumber))
                    If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, EraPosition, RowNumber))
                    Sheet.Controller.SetCellError(New MPosition(MRowNumber, Err, RowNumber), ErrTitle, ErrMessage)
                End If
            End If
            ' -1, or the column that was just marked.
            Return Err

        Catch except As Exception
            ' Shows the exception message. Cell changes made before the failure are not undone.
            MsgBox(except.Message)
        End Try

    End Function

    ''' <summary>
    ''' Multi-row form with DateCheckEx. Era abbreviations are accepted, and the blank pass is
    ''' skipped when Err equals EraPosition and the group held input, as in the JalnorexSheetEx form.
    ''' </summary>
    Public Shared Function DateCheckBySheet(ByVal Sheet As JalnorexMultiRowSheetEx, _
                                            ByVal EraPosition As Integer, _
                                            ByVal YearPosition As Integer, _
                                            ByVal MonthPosition As Integer, _
                                            ByVal DayPosition As Integer, _
                                            ByVal RowNumber As Integer, _
                                            ByVal MRowNumber As Integer, _
                                            ByVal NewPosition As GrapeCity.Win.ElTabelle.MPosition, _
                                            Optional ByVal DeafultValue As Date = #1/1/1900#) As Integer
        ''日付チェック 日付が入力されれば通過　空白も通過　但しどこか一部が入力されていればエラー
        ''エラーの場合は項目のチェックを行う
        ''エラーの場合はエラーを表示　入力があった項目を空白にする
        Dim Err As Integer = -1
        ' Multi-row counterpart of the JalnorexSheetEx form, reading and writing cells through
        ' (MRowNumber, column, RowNumber).
        Dim dtUtil As New DateUtil
        Dim numberEditor As New GrapeCity.Win.ElTabelle.Editors.NumberEditor

        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                ' The era cell text is taken as typed and compared untrimmed inside DateCheckEx.
                era = Sheet(MRowNumber, EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                year = NullReplace.NInt(Sheet(MRowNumber, YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MRowNumber, MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(MRowNumber, DayPosition, RowNumber).Text)
            End If

            ' DateCheckEx maps an abbreviation to its full name internally, so the codes returned
            ' match DateCheck.
            Dim LastError As Integer = DateCheckEx(era, year, month, day)

            ' Snapshot of the group before the Select Case empties any cells; the blank rule below
            ' depends on this order.
            Dim OrgDateText As String = ""
            If EraPosition <> -1 Then OrgDateText = OrgDateText & Sheet(MRowNumber, EraPosition, RowNumber).Text
            If YearPosition <> -1 Then OrgDateText = OrgDateText & Sheet(MRowNumber, YearPosition, RowNumber).Text
            If MonthPosition <> -1 Then OrgDateText = OrgDateText & Sheet(MRowNumber, MonthPosition, RowNumber).Text
            If DayPosition <> -1 Then OrgDateText = OrgDateText & Sheet(MRowNumber, DayPosition, RowNumber).Text

            ' Clearing table as in every form: the failing part and all finer parts are emptied,
            ' and Err ends on the coarsest.
            Select Case LastError
                Case 0
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MRowNumber, MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(MRowNumber, YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                    If EraPosition <> -1 Then
                        Sheet(MRowNumber, EraPosition, RowNumber).Text = ""
                        Err = EraPosition
                    End If
                Case 1
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MRowNumber, MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                    If YearPosition <> -1 Then
                        Sheet(MRowNumber, YearPosition, RowNumber).Text = ""
                        Err = YearPosition
                    End If
                Case 2
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
                    If MonthPosition <> -1 Then
                        Sheet(MRowNumber, MonthPosition, RowNumber).Text = ""
                        Err = MonthPosition
                    End If
                Case 3
                    If DayPosition <> -1 Then
                        Sheet(MRowNumber, DayPosition, RowNumber).Text = ""
                        Err = DayPosition
                    End If
            End Select


            ' Taken after clearing, so an era error with all four columns present makes this blank
            ' while OrgDateText is not.
            Dim SumDateText As String = ""
            If EraPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, EraPosition, RowNumber).Text
            End If
            If YearPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, YearPosition, RowNumber).Text
            End If
            If MonthPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, MonthPosition, RowNumber).Text
            End If
            If DayPosition <> -1 Then
                SumDateText = SumDateText & Sheet(MRowNumber, DayPosition, RowNumber).Text
            End If

            '### [修正] ### 空白は通過
            '全てのテキストボックスに値がない場合
            If Not Err = EraPosition OrElse Trim(OrgDateText) = "" Then
                ' Reached when Err differs from EraPosition or the group was blank before the
                ' check. A rejected era clears every part and leaves Err at the era column. If the
                ' group held input, this blank pass is skipped, so the emptied group still
                ' reaches the error marking instead of passing as blank.
                If Trim(SumDateText) = "" Then
                    ' A genuinely blank group, or one blank for another reason with Err not on the
                    ' era column, loses its marks and passes.
                    If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, DayPosition, RowNumber))
                    If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, MonthPosition, RowNumber))
                    If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, YearPosition, RowNumber))
                    If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, EraPosition, RowNumber))
                    Return -1
                End If
            End If


            ' Same title and message as the other forms.
            Dim ErrTitle As String = "日付入力エラー"
            Dim ErrMessage As String = "未入力の項目があります。"

            ' Column and Row of NewPosition are the only parts compared.
            Dim mcol As Integer = NewPosition.Column
            Dim mrow As Integer = NewPosition.Row

            If Not Err = -1 Then
                ' Moving to another cell of the same group suppresses the mark and returns -1,
                ' whatever part failed.
                If (mrow = RowNumber And (mcol = EraPosition Or mcol = YearPosition Or mcol = MonthPosition Or mcol = DayPosition)) Then
                    Err = -1
                Else
                    ' Marks on the whole group are cleared before one is set on Err, so repeated
                    ' calls never leave two marks.
                    If DayPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, DayPosition, RowNumber))
                    If MonthPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, MonthPosition, RowNumber))
                    If YearPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, YearPosition, RowNumber))
                    If EraPosition <> -1 Then Sheet.Controller.ClearCellError(New MPosition(MRowNumber, EraPosition, RowNumber))
                    Sheet.Controller.SetCellError(New MPosition(MRowNumber, Err, RowNumber), ErrTitle, ErrMessage)
                End If
            End If
            ' Either -1 or the column carrying the new mark.
            Return Err

        Catch except As Exception
            ' Only the message is shown; the function leaves the cells as they were when the
            ' exception occurred.
            MsgBox(except.Message)
        End Try

    End Function

    ''DateCheck 年号 年 月 日で有効な日付かを調べる
    ''結果　0 年号エラー
    ''　　　1 年エラー
    ''　　　2 月エラー
    ''　　　3 日エラー
    ''　　　-1 OK
    Private Shared Function DateCheck(ByVal era As String, _
                                     ByVal year As Integer, _
                                     ByVal month As Integer, _
                                     ByVal day As Integer) As Integer
        ' A fresh DateUtil supplies the era list and the ranges. No state is kept between calls.
        Dim dtUtil As New DateUtil
        Dim JPEraIsOK As Boolean = False

        Dim i As Integer
        ' Linear scan of the era list in DateUtil, where the first entry whose Name equals era
        ' accepts it. Abbreviations are not compared here, so an abbreviation yields 0.
        For i = 0 To dtUtil.JapaneseEraInfoCollectionCount - 1
            If era = dtUtil.JapaneseEraInfoCollectionInfo(i).Name Then
                JPEraIsOK = True
                Exit For
            End If
        Next
        If Not JPEraIsOK Then Return 0

        ' Checks run coarse to fine and stop at the first failure. The year is judged against the
        ' span of the named era, before any month is considered.
        If year < dtUtil.GetYearRange(era).Min Or _
           year > dtUtil.GetYearRange(era).Max Then
            Return 1
        End If

        ' GetMonthRange is only asked after the year has passed, so it always sees a year inside
        ' the era's range.
        If month < dtUtil.GetMonthRange(era, year).Min Or _
           month > dtUtil.GetMonthRange(era, year).Max Then
            Return 2
        End If

        ' The day range depends on era, year and month together, so it is reached only when all
        ' three have passed.
        If day < dtUtil.GetDayRange(era, year, month).Min Or _
           day > dtUtil.GetDayRange(era, year, month).Max Then
            Return 3

        End If
        ' -1 means every part is inside its range, and DateCheckBySheet then clears nothing.
        Return -1
    End Function

    ''' <summary>
    ''' Same result codes as DateCheck, but an era entry matches when the text equals either its
    ''' Name or its Abbreviation.
    ''' </summary>
    Private Shared Function DateCheckEx(ByVal era As String, _
                                     ByVal year As Integer, _
                                     ByVal month As Integer, _
                                     ByVal day As Integer) As Integer
        Dim dtUtil As New DateUtil
        Dim JPEraIsOK As Boolean = False

        Dim i As Integer
        ' EaraName receives the matched full Name. It stays Nothing only when no entry matched,
        ' and that path returns 0 before EaraName is used.
        Dim EaraName As String = Nothing
        For i = 0 To dtUtil.JapaneseEraInfoCollectionCount - 1
            ' The first entry matching by Name or Abbreviation wins, and later entries are not
            ' examined.
            If era = dtUtil.JapaneseEraInfoCollectionInfo(i).Name Or _
               era = dtUtil.JapaneseEraInfoCollectionInfo(i).Abbreviation Then
                JPEraIsOK = True
                ' Range lookups below take this Name rather than the typed text, so an
                ' abbreviation is checked against the same ranges as its full name.
                EaraName = dtUtil.JapaneseEraInfoCollectionInfo(i).Name
                Exit For
            End If
        Next
        If Not JPEraIsOK Then Return 0

        ' From here on the order and codes match DateCheck: year, then month, then day, with the
        ' first failure returned.
        If year < dtUtil.GetYearRange(EaraName).Min Or _
           year > dtUtil.GetYearRange(EaraName).Max Then
            Return 1
        End If

        If month < dtUtil.GetMonthRange(EaraName, year).Min Or _
           month > dtUtil.GetMonthRange(EaraName, year).Max Then
            Return 2
        End If

        If day < dtUtil.GetDayRange(EaraName, year, month).Min Or _
           day > dtUtil.GetDayRange(EaraName, year, month).Max Then
            Return 3

        End If
        ' -1 means the date is valid under the era resolved above.
        Return -1
    End Function

    ''' <summary>
    ''' Turns the group into a Date without touching cell text or marks. ErrCode True means
    ''' ReturnDate holds the converted date, and False means ReturnDate is DeafultValue.
    ''' </summary>
    Public Shared Function DateConvertBySheet(ByVal Sheet As JalnorexSheet, _
                                              ByVal EraPosition As Integer, _
                                              ByVal YearPosition As Integer, _
                                              ByVal MonthPosition As Integer, _
                                              ByVal DayPosition As Integer, _
                                              ByVal RowNumber As Integer, _
                                              ByVal NewPosition As GrapeCity.Win.ElTabelle.Position, _
                                              Optional ByVal DeafultValue As Date = #1/1/1900#) As SheetUtilResultData
        ' A new result object is returned on every path, including the Catch.
        Dim result As New SheetUtilResultData
        Dim ConvDate As Date
        Dim dtUtil As New DateUtil
        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                ' Missing parts come from DeafultValue exactly as in DateCheckBySheet, so a
                ' two-column year and month group still converts with the default's era and day.
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                era = Sheet(EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                year = NullReplace.NInt(Sheet(YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(DayPosition, RowNumber).Text)
            End If

            Dim iEra As Integer

            ' EraChangeNumber matches full names only and gives 0 otherwise. This form has no zero
            ' test, so the values go to ToChristianEra as read, and anything it throws becomes the
            ' failure result below.
            iEra = EraChangeNumber(era)

            ' ToChristianEra gets the era number rather than its text, which is why
            ' EraChangeNumber is needed first.
            ConvDate = dtUtil.ToChristianEra(iEra, year, month, day)
            result.ReturnDate = ConvDate
            result.ErrCode = True
            Return result
        Catch except As Exception
            ' Any exception from a step in the Try yields the failure result, with DeafultValue as
            ' the date.
            result.ReturnDate = DeafultValue
            result.ErrCode = False
            Return result
        End Try

    End Function

    ''' <summary>
    ''' Ex converter for JalnorexSheetEx. The era may be a full name or an abbreviation, and zero
    ''' values are refused before any conversion is attempted.
    ''' </summary>
    Public Shared Function DateConvertBySheet(ByVal Sheet As JalnorexSheetEx, _
                                           ByVal EraPosition As Integer, _
                                           ByVal YearPosition As Integer, _
                                           ByVal MonthPosition As Integer, _
                                           ByVal DayPosition As Integer, _
                                           ByVal RowNumber As Integer, _
                                           ByVal NewPosition As GrapeCity.Win.ElTabelle.Position, _
                                           Optional ByVal DeafultValue As Date = #1/1/1900#) As SheetUtilResultData
        Dim result As New SheetUtilResultData
        Dim ConvDate As Date
        Dim dtUtil As New DateUtil
        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                era = Sheet(EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                year = NullReplace.NInt(Sheet(YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(DayPosition, RowNumber).Text)
            End If

            Dim iEra As Integer

            ' EraChangeNumberEx returns 0 when the text matches no name or abbreviation, and the
            ' test below treats that 0 as failure.
            iEra = EraChangeNumberEx(era)
            ' Example: an era found with year 5, month 0 and day 1 fails this test, so
            ' ToChristianEra is not called and the result is DeafultValue with ErrCode False. The
            ' operands are plain comparisons, so the non-short-circuit And changes nothing.
            If iEra <> 0 And year <> 0 And month <> 0 And day <> 0 Then
                ConvDate = dtUtil.ToChristianEra(iEra, year, month, day)
                result.ReturnDate = ConvDate
                result.ErrCode = True
            Else
                ' The failure result here matches the Catch result, so callers see one failure
                ' shape whether a value was zero or the conversion threw.
                result.ReturnDate = DeafultValue
                result.ErrCode = False
            End If
            Return result
        Catch except As Exception
            ' Reached for exceptions from cell access or from ToChristianEra.
            result.ReturnDate = DeafultValue
            result.ErrCode = False
            Return result
        End Try
    End Function

    ''' <summary>
    ''' Multi-row form of the JalnorexSheet converter. Cells are read as (MRowNumber, column,
    ''' RowNumber), and only full era names map to a number.
    ''' </summary>
    Public Shared Function DateConvertBySheet(ByVal Sheet As JalnorexMultiRowSheet, _
                                              ByVal EraPosition As Integer, _
                                              ByVal YearPosition As Integer, _
                                              ByVal MonthPosition As Integer, _
                                              ByVal DayPosition As Integer, _
                                              ByVal RowNumber As Integer, _
                                              ByVal MRowNumber As Integer, _
                                              ByVal NewPosition As GrapeCity.Win.ElTabelle.MPosition, _
                                              Optional ByVal DeafultValue As Date = #1/1/1900#) As SheetUtilResultData
        Dim result As New SheetUtilResultData
        Dim ConvDate As Date
        Dim dtUtil As New DateUtil
        ' Errors from every step are caught below and turned into the failure result.
        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                ' Cells are read through (MRowNumber, column, RowNumber) in the same part order as
                ' DateCheckBySheet.
                era = Sheet(MRowNumber, EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                year = NullReplace.NInt(Sheet(MRowNumber, YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MRowNumber, MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(MRowNumber, DayPosition, RowNumber).Text)
            End If

            Dim iEra As Integer

            ' As in the JalnorexSheet converter, a 0 from an unmatched era goes straight to
            ' ToChristianEra. The outcome then depends on that call, and an exception lands in the
            ' Catch.
            iEra = EraChangeNumber(era)

            ConvDate = dtUtil.ToChristianEra(iEra, year, month, day)
            result.ReturnDate = ConvDate
            result.ErrCode = True
            Return result
        Catch except As Exception
            ' Failure result: DeafultValue with ErrCode False.
            result.ReturnDate = DeafultValue
            result.ErrCode = False
            Return result
        End Try
    End Function

    ''' <summary>
    ''' Multi-row Ex converter. It reads cells through (MRowNumber, column, RowNumber), accepts
    ''' abbreviations, and refuses zero parts before converting.
    ''' </summary>
    Public Shared Function DateConvertBySheet(ByVal Sheet As JalnorexMultiRowSheetEx, _
                                              ByVal EraPosition As Integer, _
                                              ByVal YearPosition As Integer, _
                                              ByVal MonthPosition As Integer, _
                                              ByVal DayPosition As Integer, _
                                              ByVal RowNumber As Integer, _
                                              ByVal MRowNumber As Integer, _
                                              ByVal NewPosition As GrapeCity.Win.ElTabelle.MPosition, _
                                              Optional ByVal DeafultValue As Date = #1/1/1900#) As SheetUtilResultData
        Dim result As New SheetUtilResultData
        Dim ConvDate As Date
        Dim dtUtil As New DateUtil
        Try
            Dim era As String
            Dim year As Integer
            Dim month As Integer
            Dim day As Integer

            ''引数チェック
            If EraPosition = -1 Then
                era = dtUtil.ToJapaneseEra(DeafultValue).Era
            Else
                era = Sheet(MRowNumber, EraPosition, RowNumber).Text
            End If

            If YearPosition = -1 Then
                year = dtUtil.ToJapaneseEra(DeafultValue).Year
            Else
                year = NullReplace.NInt(Sheet(MRowNumber, YearPosition, RowNumber).Text)
            End If

            If MonthPosition = -1 Then
                month = dtUtil.ToJapaneseEra(DeafultValue).Month
            Else
                month = NullReplace.NInt(Sheet(MRowNumber, MonthPosition, RowNumber).Text)
            End If

            If DayPosition = -1 Then
                day = dtUtil.ToJapaneseEra(DeafultValue).Day
            Else
                day = NullReplace.NInt(Sheet(MRowNumber, DayPosition, RowNumber).Text)
            End If

            Dim iEra As Integer

            ' Returns 0 for unknown era text, which the next test catches.
            iEra = EraChangeNumberEx(era)

            ' Only a found era with non-zero year, month and day reaches ToChristianEra. Any zero
            ' returns DeafultValue with ErrCode False.
            If iEra <> 0 And year <> 0 And month <> 0 And day <> 0 Then
                ConvDate = dtUtil.ToChristianEra(iEra, year, month, day)
                result.ReturnDate = ConvDate
                result.ErrCode = True
            Else
                result.ReturnDate = DeafultValue
                result.ErrCode = False
            End If
            Return result
        Catch except As Exception
            ' Exceptions give the same failure result as the zero test above.
            result.ReturnDate = DeafultValue
            result.ErrCode = False
            Return result
        End Try
    End Function

    ' Era の番号を返す
    Private Shared Function EraChangeNumber(ByVal Era As String) As Integer
        Dim dtUtil As New DateUtil
        Dim icount As Integer
        ' The first entry whose Name equals Era wins, and abbreviations do not match here.
        For icount = 0 To dtUtil.JapaneseEraInfoCollectionCount - 1
            If dtUtil.JapaneseEraInfoCollectionInfo(icount).Name = Era Then
                Return dtUtil.JapaneseEraInfoCollectionInfo(icount).EraNumber
            End If
        Next
        ' No entry matched, so 0 is returned.
        Return 0
    End Function

    ''' <summary>
    ''' Like EraChangeNumber, but an entry also matches when Era equals its Abbreviation. The first
    ''' entry matching either way wins.
    ''' </summary>
    Private Shared Function EraChangeNumberEx(ByVal Era As String) As Integer
        Dim dtUtil As New DateUtil
        Dim icount As Integer
        For icount = 0 To dtUtil.JapaneseEraInfoCollectionCount - 1
            If dtUtil.JapaneseEraInfoCollectionInfo(icount).Name = Era Or _
               dtUtil.JapaneseEraInfoCollectionInfo(icount).Abbreviation = Era Then
                Return dtUtil.JapaneseEraInfoCollectionInfo(icount).EraNumber
            End If
        Next
        ' 0 signals no match, and both Ex converters test for it before calling ToChristianEra.
        Return 0
    End Function

End Class
