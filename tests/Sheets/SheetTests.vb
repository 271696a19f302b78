Imports System.Reflection
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI
Imports Jalnorex.Tests.Controls
Imports Xunit

''' <summary>The Jalnorex sheets of the UI part on a shown form, driven as a user would.</summary>
Public Class SheetTests
    Implements IDisposable

    ''' <summary>
    ''' The one form this class hosts its sheets on. xUnit builds a new instance of the class for
    ''' each Fact, so every test gets a fresh form, and Dispose frees it afterwards.
    ''' </summary>
    Private ReadOnly m_Form As New Form

    ''' <summary>
    ''' Sizes the sheet, adds it to the shared form and shows the form, so the sheet is created and
    ''' laid out before a test drives it. The fixed size gives the cell rectangles used by the click
    ''' tests a known area. It returns the sheet with its own type, so a test can build, host and
    ''' assign it in one expression.
    ''' </summary>
    Private Function Host(Of T As Control)(ByVal sheet As T) As T
        sheet.Size = New Size(400, 200)
        m_Form.Controls.Add(sheet)
        m_Form.Show()
        Return sheet
    End Function

    ''' <summary>
    ''' OnKeyDown is protected, so it is called through reflection. The call dispatches to the
    ''' sheet's own override, as if the key had been pressed, with no message loop or real keyboard.
    ''' A key may carry modifiers, as in Keys.Enter Or Keys.Shift.
    ''' </summary>
    Private Shared Sub Press(ByVal c As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' Disposing the form also disposes the sheets added to its Controls.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
    End Sub

    <Fact>
    Public Sub EnterWalksTheCellsSkipsLockedOnesAndWrapsBothWays()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 3, .MaxRows = 2, .LastEnter = JalnorexSheet.LastCellEnter.TopCell})
        ' The indexer and Position both take the column first, then the row, so this locks column
        ' 1 of row 0.
        sheet(1, 0).CanActivate = False
        Dim walk As New List(Of Position)
        ' A trace from the start cell (0,0): (1,0) is locked, so the first Enter jumps to (2,0).
        ' The next row is entered at its first column. From the last cell (2,1), TopCell wraps
        ' back to (0,0).
        For i As Integer = 1 To 5
            Press(sheet, Keys.Enter)
            walk.Add(sheet.ActivePosition)
        Next
        Assert.Equal({New Position(2, 0), New Position(0, 1), New Position(1, 1), New Position(2, 1), New Position(0, 0)}, walk)
        ' Shift+Enter walks backwards, so from (0,0) it wraps round to the last cell (2,1).
        Press(sheet, Keys.Enter Or Keys.Shift)
        Assert.Equal(New Position(2, 1), sheet.ActivePosition)
    End Sub

    <Fact>
    Public Sub EnterOnTheLastCellAddsALineWhenAsked()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 2, .MaxRows = 1, .LastEnter = JalnorexSheet.LastCellEnter.AddLine})
        sheet.Controller.InitSheet()
        sheet.ActivePosition = New Position(1, 0)
        ' (1,0) is the last cell of a one-row sheet. With AddLine, Enter grows MaxRows from 1 to 2
        ' and moves to the first column of the new row.
        Press(sheet, Keys.Enter)
        Assert.Equal(2, sheet.MaxRows)
        Assert.Equal(New Position(0, 1), sheet.ActivePosition)
    End Sub

    <Fact>
    Public Sub NumberCellKeepsZeroAndBlankApartThroughAnEdit()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 2, .MaxRows = 2})
        Dim editor As New NumberEditor
        ' This digit pattern has no required digit. The test relies on DisplayFormat.Zero for the
        ' text shown for 0, so a stored 0 can be told apart from an empty cell.
        editor.Format.Digit = "#,###"
        editor.DisplayFormat.Zero = "0"
        sheet.Columns(0).Editor = editor
        sheet(0, 0).Value = 0D
        sheet.Controller.InitSheet()
        ' Another cell is activated first, so the next assignment really moves onto (0,0) and
        ' enters it.
        sheet.ActivePosition = New Position(1, 0)

        sheet.ActivePosition = New Position(0, 0)
        ' Entering and leaving edit mode without typing must leave the value as it was. The 0
        ' stays the decimal 0 with text "0", and the blank cell below stays Nothing with empty
        ' text rather than turning into 0.
        sheet.EditState = True
        sheet.EditState = False
        Assert.Equal(0D, sheet(0, 0).Value)
        Assert.Equal("0", sheet(0, 0).Text)

        sheet.ActivePosition = New Position(0, 1)
        sheet.EditState = True
        sheet.EditState = False
        Assert.Null(sheet(0, 1).Value)
        Assert.Equal("", sheet(0, 1).Text)
    End Sub

    <Fact>
    Public Sub InsertedAndDeletedLinesCarryTheErrorMarkWithTheirRow()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 2, .MaxRows = 3})
        sheet.Controller.InitSheet()
        For r As Integer = 0 To 2
            sheet(0, r).Value = "row" & r
        Next
        ' The error colour is read back rather than written out, so the test does not depend on
        ' which colour SetCellError picks.
        sheet.Controller.SetCellError(New Position(0, 1))
        Dim red As Color = sheet(0, 1).BackColor

        ' Inserting at row 1 moves rows 1 and 2 down by one. "row1" lands in row 2, its error mark
        ' and colour go with it, and the new blank row 1 is left unmarked and uncoloured.
        sheet.Controller.InsertLine(1)
        Assert.Equal("row1", sheet(0, 2).Value)
        Assert.True(sheet.Controller.IsCellError(New Position(0, 2)))
        Assert.Equal(red, sheet(0, 2).BackColor)
        Assert.False(sheet.Controller.IsCellError(New Position(0, 1)))
        Assert.NotEqual(red, sheet(0, 1).BackColor)

        ' Deleting row 0 moves every row up one, which brings the marked row from 2 back to 1.
        sheet.Controller.DeleteLine(0)
        Assert.True(sheet.Controller.IsCellError(New Position(0, 1)))
        ' MaxRows is one past the last row, and an insert there is refused.
        Assert.Throws(Of Pap05ArgumentException)(Sub() sheet.Controller.InsertLine(sheet.MaxRows))
    End Sub

    <Fact>
    Public Sub BoundDataViewFollowsTheSortAHeaderClickSets()
        Dim table As New DataTable
        table.Columns.Add("Zipcode") : table.Columns.Add("Address")
        table.Rows.Add("200", "b") : table.Rows.Add("100", "a") : table.Rows.Add("300", "c")
        ' The view is bound rather than the table, so changing its Sort reorders what the sheet
        ' shows.
        Dim view As DataView = table.DefaultView
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet)
        sheet.DataSource = view
        sheet.Controller.InitSheet()
        ' what the search dialogs do on a header click: toggle the sort of that column
        AddHandler sheet.ColumnHeaders.HeaderClick,
            Sub(s, e)
                ' Takes the clicked sheet column as the table's column index. This relies on the
                ' bound columns keeping the table's order.
                Dim name As String = table.Columns(e.Column).ColumnName
                sheet.Controller.SetCellBackColor(sheet.ActivePosition, Color.Empty)
                ' This toggles the sort. On the first click Sort is empty and becomes "Zipcode
                ' ASC". The second click finds "Zipcode ASC" and sets "Zipcode DESC". Any other
                ' state goes back to ascending.
                view.Sort = name & If(view.Sort = name & " ASC", " DESC", " ASC")
            End Sub
        ' The click point is 5 pixels above the top of cell (0,0), which puts it in the header.
        ' Being 5 pixels right of the cell's left edge keeps it inside column 0.
        Dim header As Rectangle = sheet.PositionToRectangle(New Position(0, 0))
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, header.X + 5, header.Y - 5, 0)
        Dim onMouseDown As MethodInfo = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)

        ' The first click sorts ascending to 100, 200, 300. The Address column moves with its row,
        ' so "a" stays beside "100".
        onMouseDown.Invoke(sheet, {click})
        Assert.Equal({"100", "200", "300"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(0, 2).Text})
        Assert.Equal("a", sheet(1, 0).Text)
        onMouseDown.Invoke(sheet, {click})
        Assert.Equal({"300", "200", "100"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(0, 2).Text})
    End Sub

    <Fact>
    Public Sub MultiRowRecordsFollowTheTemplateForBindingEnterAndInserts()
        ' In the walk below, Enter visits the four cells of record 0 in the order asserted, then
        ' the first cell of record 1.
        Dim layout As New Template(2, 2, 1, 1)
        ' Cells(1,1) also gets a Key, so sheet(record, "xmlFile") can reach it by name.
        layout.Cells(0, 0).DataField = "userID"
        layout.Cells(1, 1).Key = "xmlFile"
        layout.Cells(1, 1).DataField = "xmlFile"
        ' The template goes through Save and LoadTemplate, so the test covers the same load path
        ' the sheet uses for a template file.
        Dim stream As New IO.MemoryStream
        TemplateFileProcessor.Save(stream, layout)
        Dim table As New DataTable
        table.Columns.Add("userID") : table.Columns.Add("xmlFile")
        table.Rows.Add("u1", "a.xml") : table.Rows.Add("u2", "b.xml")
        Dim sheet As JalnorexMultiRowSheet = Host(New JalnorexMultiRowSheet)
        sheet.LoadTemplate(stream)
        ' Each table row fills one record, so "b.xml" of the second row shows in record 1.
        sheet.DataSource = table
        sheet.Controller.InitSheet()
        Assert.Equal("b.xml", sheet(1, "xmlFile").Text)

        Dim walk As New List(Of MPosition)
        For i As Integer = 1 To 4
            Press(sheet, Keys.Enter)
            walk.Add(sheet.ActivePosition)
        Next
        Assert.Equal({New MPosition(0, 1, 0), New MPosition(0, 0, 1), New MPosition(0, 1, 1), New MPosition(1, 0, 0)}, walk)

        ' Inserting at record 0 puts a blank record in front. The count goes from 2 to 3, record 1
        ' now holds the former record 0 ("a.xml"), and "u2" moves to record 2.
        sheet.Controller.InsertLine(0)
        Assert.Equal(3, sheet.MaxMRows)
        Assert.Equal("a.xml", sheet(1, "xmlFile").Text)
        Assert.Equal("u2", sheet(2, 0, 0).Value)
    End Sub

    <Fact>
    Public Sub TheActiveCellTakesTheFocusColourOfItsRowKindAndGivesItBack()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 2, .MaxRows = 2, .AlterLineColor = True})
        sheet.Controller.InitSheet()
        sheet.Focus()
        ' With alternating colours, row index 1 takes EvenFocusBackColor and row 0 takes
        ' OddFocusBackColor. The first row counts as odd, matching RowColorPattern {Odd, Even}.
        sheet.ActivePosition = New Position(0, 1)
        Assert.Equal(sheet.EvenFocusBackColor, sheet(0, 1).BackColor)
        ' Leaving row 1 resets its cell BackColor to Color.Empty, so the row pattern shows through
        ' again.
        sheet.ActivePosition = New Position(0, 0)
        Assert.Equal(sheet.OddFocusBackColor, sheet(0, 0).BackColor)
        ' the row left shows the colour of its row kind again
        Assert.Equal(Color.Empty, sheet(0, 1).BackColor)
        Assert.Equal({sheet.OddBackColor, sheet.EvenBackColor}, sheet.RowColorPattern)
    End Sub

    <Fact>
    Public Sub KeypadMultipliesANumberCellWithinItsMaximum()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 1, .MaxRows = 1})
        sheet.Columns(0).Editor = New NumberEditor With {.MaxValue = 99999D}
        sheet.Controller.InitSheet()
        ' Keypad * turns 12 into 1200. Keypad / would then make 1,200,000, which is over MaxValue
        ' 99999. That key is declined, and Enter stores 1200.
        TypeInto(sheet, "12{MULTIPLY}")
        TypeKeys("{DIVIDE}{ENTER}")
        Assert.Equal(1200D, sheet(0, 0).Value)
    End Sub

    <Fact>
    Public Sub ANumberCellTakesOnlyTheKeysOfItsNumberSoADeclinedKeypadKeyKeepsWhatWasTyped()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 1, .MaxRows = 2})
        Dim editor As New NumberEditor With {.MaxValue = 99999D}
        editor.Format.Digit = "#,##0"
        sheet.Columns(0).Editor = editor
        sheet.Controller.InitSheet()
        ' 500 x 1000 is over the maximum: the sheet declines the key and "/" is no digit
        TypeInto(sheet, "500{DIVIDE}{ENTER}")
        ' nor is a letter, nor a decimal point where the format has no decimals
        TypeKeys("a12b{DECIMAL}5{ENTER}")
        ' In row 0, the declined / leaves 500 as typed. In row 1, a, b and the point are dropped,
        ' and the digits 1, 2, 5 make 125.
        Assert.Equal({500D, 125D}, {sheet(0, 0).Value, sheet(0, 1).Value})
    End Sub

    <Fact>
    Public Sub ANumberCellTakesTheMinusOnlyInFrontAndOnePointSoTheNumberTypedIsStored()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 1, .MaxRows = 2})
        sheet.Columns(0).Editor = New NumberEditor
        sheet.Controller.InitSheet()
        ' The minus after "12" is dropped, so 123 is stored. The second point in "4.2.5" is
        ' dropped, so 4.25 is stored.
        TypeInto(sheet, "12-3{ENTER}")
        TypeKeys("4{DECIMAL}2{DECIMAL}5{ENTER}")
        Assert.Equal({123D, 4.25D}, {sheet(0, 0).Value, sheet(0, 1).Value})
    End Sub

    <Fact>
    Public Sub CellMenuAlignsTheTextAndOverwriteUnlocksAResultCell()
        Dim sheet As JalnorexSheetEx = Host(New JalnorexSheetEx With {.MaxColumns = 2, .MaxRows = 1})
        sheet.Controller.InitCell()
        Dim changed As New List(Of Position)
        ' Collects every position the overwrite event reports, so the last assertion can check it
        ' fired once and for which cell.
        AddHandler sheet.OverWriteCheckedChanged, Sub(p) changed.Add(p)
        sheet.ActivePosition = New Position(0, 0)
        ' The right-align item of (0,0)'s context menu is enabled before it is chosen by its
        ' caption.
        sheet.Controller.SetMenuRightEnabled(New Position(0, 0), True)
        ChooseMenuItem(sheet(0, 0).Editor.ContextMenu, "右寄せ")
        Assert.Equal(AlignHorizontal.Right, sheet(0, 0).AlignHorizontal)

        ' Rendo makes (1,0) read-only and gives it UseOverWriteBackColor.
        UIUtil.SetResultTextStateEX(sheet, New Position(1, 0), UIUtil.TextState.Rendo)
        Assert.True(sheet(1, 0).Editor.ReadOnly)
        Assert.Equal(sheet.UseOverWriteBackColor, sheet(1, 0).BackColor)
        sheet.ActivePosition = New Position(1, 0)
        ' Choosing the overwrite item on the active cell's menu unlocks it and raises
        ' OverWriteCheckedChanged for (1,0) only.
        ChooseMenuItem(sheet(1, 0).Editor.ContextMenu, "上書きする")
        Assert.False(sheet(1, 0).Editor.ReadOnly)
        Assert.Equal({New Position(1, 0)}, changed)
    End Sub

    <Fact>
    Public Sub AnErrorCellShowsItsBalloonWhenEnteredAndAnEditClearsIt()
        Dim sheet As JalnorexSheetEx = Host(New JalnorexSheetEx With {.MaxColumns = 2, .MaxRows = 1})
        sheet.Controller.InitCell()
        sheet.Focus()
        ' The caption and text passed here are the ones the balloon shows when the cell is
        ' entered.
        sheet.Controller.SetCellError(New Position(1, 0), "入力エラー", "必須項目です。")
        Assert.Equal(Color.FromArgb(255, 48, 48), sheet(1, 0).BackColor)
        sheet.ActivePosition = New Position(1, 0)
        ' The balloon is a JalnorexTextEditor among the sheet's child controls. Single also
        ' asserts that exactly one of them carries this caption.
        Dim balloon As JalnorexTextEditor = sheet.Controls.OfType(Of JalnorexTextEditor).Single(Function(t) t.TipInfo.Caption = "入力エラー")
        Assert.Equal("必須項目です。", balloon.TipInfo.Text)
        ' Typing "a" with Enter edits the cell, which clears its error mark.
        TypeInto(sheet, "a{ENTER}")
        Assert.False(sheet.Controller.IsCellError(New Position(1, 0)))
        Assert.Equal("a", sheet(1, 0).Text)
    End Sub

    <Fact>
    Public Sub DBValuesAreCutToTheNumberCellOrRefusedOnOverflow()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 2, .MaxRows = 1})
        sheet.Columns(0).Editor = New NumberEditor With {.MaxValue = 999D, .MinValue = -999D}
        ' 5000 is over MaxValue 999, so the stored value is cut down to 999.
        sheet.SetDBValue(New Position(0, 0), 5000)
        Assert.Equal(999D, sheet(0, 0).Value)
        ' With the third argument True, a value below MinValue (-5000 against -999) throws instead
        ' of being cut.
        Assert.Throws(Of Pap05Exception)(Sub() sheet.SetDBValue(New Position(0, 0), -5000, True))
        ' Column 1 was never set, and it reads back as DBNull.Value rather than Nothing.
        Assert.Equal(DBNull.Value, sheet.GetDBValue(New Position(1, 0)))

        Dim multi As JalnorexMultiRowSheetEx = Host(New JalnorexMultiRowSheetEx)
        multi.Template = New Template(1, 1, 1, 1)
        multi.MaxMRows = 1
        ' The multi-row cell has MaxValue 99, so 123 is cut to 99 and read back as 99.
        multi(0, 0, 0).Editor = New NumberEditor With {.MaxValue = 99D}
        multi.Controller.InitCell()
        multi.SetDBValue(New MPosition(0, 0, 0), 123)
        Assert.Equal(99D, multi.GetDBValue(New MPosition(0, 0, 0)))
    End Sub

    <Fact>
    Public Sub ADBNullEmptiesANumberCellAndIsReadBackAsADBNull()
        Dim plain As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 1, .MaxRows = 1})
        plain.Columns(0).Editor = New NumberEditor
        plain.Controller.SetDBValue(New Position(0, 0), 12D)
        ' After 12 is set, DBNull.Value empties the number cell, and its Value becomes Nothing.
        plain.Controller.SetDBValue(New Position(0, 0), DBNull.Value)
        Assert.Null(plain(0, 0).Value)

        Dim sheet As JalnorexSheetEx = Host(New JalnorexSheetEx With {.MaxColumns = 2, .MaxRows = 1})
        sheet.Columns(0).Editor = New NumberEditor
        sheet.Controller.SetDBValue(New Position(0, 0), 12D)
        sheet.Controller.SetDBValue(New Position(0, 0), DBNull.Value)
        Assert.Null(sheet(0, 0).Value)
        ' In a column with no number editor, the Ex sheet's own SetDBValue and GetDBValue carry
        ' DBNull.Value in and back out.
        sheet.SetDBValue(New Position(1, 0), DBNull.Value)
        Assert.Equal(DBNull.Value, sheet.GetDBValue(New Position(1, 0)))
    End Sub

    <Fact>
    Public Sub ADatabaseNullClearsAMultiRowCellAndReadsBackAsNull()
        Dim sheet As JalnorexMultiRowSheet = Host(New JalnorexMultiRowSheet With {.Template = New Template(1, 1, 1, 1), .MaxMRows = 1})
        sheet(0, 0, 0).Editor = New NumberEditor
        sheet.Controller.InitSheet()
        sheet.Controller.SetDBValue(New MPosition(0, 0, 0), 5D)
        ' After 5 is set, a DBNull.Value write must clear the cell, so the read gives
        ' DBNull.Value, not the old 5.
        sheet.Controller.SetDBValue(New MPosition(0, 0, 0), DBNull.Value)
        Assert.Equal(DBNull.Value, sheet.Controller.GetDBValue(New MPosition(0, 0, 0)))

        Dim ex2 As JalnorexMultiRowSheetEx2 = Host(New JalnorexMultiRowSheetEx2 With {.Template = New Template(1, 1, 1, 1), .MaxMRows = 1})
        ' Ex2 is checked directly on a fresh cell.
        ex2.SetDBValue(New MPosition(0, 0, 0), DBNull.Value)
        Assert.Equal(DBNull.Value, ex2.GetDBValue(New MPosition(0, 0, 0)))
    End Sub

    <Fact>
    Public Sub AComboCellIsCutToItsLengthInShiftJisBytes()
        Dim multi As JalnorexMultiRowSheetEx = Host(New JalnorexMultiRowSheetEx)
        multi.Template = New Template(1, 1, 1, 1)
        multi.MaxMRows = 1
        ' MaxLength counts Shift JIS bytes. "a" and "b" take one byte each and "あ" takes two,
        ' which fills all 4. The "c" would make 5, so it is dropped.
        multi(0, 0, 0).Editor = New ComboBoxEditor With {.LengthAsByte = True, .MaxLength = 4}
        multi.Controller.InitCell()
        TypeInto(multi, "abあc")
        Assert.Equal("abあ", multi(0, 0, 0).Text)
    End Sub

    <Fact>
    Public Sub MergeSheetIndentsEachRowByItsLevel()
        Dim sheet As JalnorexMergeSheet = Host(New JalnorexMergeSheet With {.MaxColumns = 2, .MaxRows = 3})
        sheet.Controller.InitCell()
        For r As Integer = 0 To 2
            sheet(0, r).Text = CStr(r + 1)
            sheet(1, r).Text = "科目" & r
        Next
        ' The assertions pin the shift down: each row's name moves to column 1 + (3 - level).
        ' Level 1 goes to column 3, level 2 to column 2 and level 3 stays in column 1. MaxColumns
        ' grows from 2 to 7.
        sheet.SetParam(0, 1, 3, 2)
        sheet.SetCellMergeAll()
        Assert.Equal(7, sheet.MaxColumns)
        ' level 1 is moved two columns right, level 3 stays
        Assert.Equal("科目0", sheet(3, 0).Text)
        Assert.Equal("科目2", sheet(1, 2).Text)
        ' The cell the name left behind in row 0 is disabled.
        Assert.False(sheet(1, 0).Enabled)
        ' Reads row 1's name wherever the merge moved it.
        Assert.Equal("科目1", sheet.GetCellData(1))
        ' a cell of the new columns can be entered
        sheet.ActivePosition = New Position(3, 0)
        ' The new column 3 can become the active cell.
        Assert.Equal(New Position(3, 0), sheet.ActivePosition)
        ' the active row merged again with its level cleared counts as level 0
        sheet(0, 0).Text = ""
        ' An empty level counts as 0, so the name lands at 1 + (3 - 0) = column 4.
        sheet.SetCellMerge()
        Assert.Equal("科目0", sheet(4, 0).Text)
        ' The same call with 4 as its last argument is refused.
        Assert.Throws(Of Pap05ArgumentException)(Sub() sheet.SetParam(0, 1, 3, 4))
    End Sub

    <Fact>
    Public Sub EraDateGroupIsCheckedClearedFromTheFaultyPartAndConverted()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 5, .MaxRows = 1})
        sheet.Controller.InitSheet()
        ' Era, year, month and day go in columns 0 to 3, with the output position in column 4.
        sheet(0, 0).Text = "令和" : sheet(1, 0).Text = "2" : sheet(2, 0).Text = "13" : sheet(3, 0).Text = "1"
        ' The result is the column of the first faulty part, here month 13 in column 2. That part
        ' and the day after it are cleared, and the month cell is marked as an error. The check
        ' returns -1 when the whole group is valid.
        Assert.Equal(2, SheetUtil.DateCheckBySheet(sheet, 0, 1, 2, 3, 0, New Position(4, 0)))
        Assert.Equal("", sheet(2, 0).Text)
        Assert.Equal("", sheet(3, 0).Text)
        Assert.True(sheet.Controller.IsCellError(New Position(2, 0)))

        sheet(2, 0).Text = "4" : sheet(3, 0).Text = "30"
        Assert.Equal(-1, SheetUtil.DateCheckBySheet(sheet, 0, 1, 2, 3, 0, New Position(4, 0)))
        ' For the valid group, the conversion returns ErrCode True and the date the assertion
        ' expects.
        Dim converted As Jalnorex.Pap05.Framework.Data.SheetUtilResultData = SheetUtil.DateConvertBySheet(sheet, 0, 1, 2, 3, 0, New Position(4, 0))
        Assert.True(converted.ErrCode)
        Assert.Equal(#4/30/2020#, converted.ReturnDate)
    End Sub

    <Fact>
    Public Sub ABlankEraDateGroupOfASheetExPasses()
        Dim sheet As JalnorexSheetEx = Host(New JalnorexSheetEx With {.MaxColumns = 5, .MaxRows = 1})
        sheet.Controller.InitCell()
        ' A group left wholly blank returns -1 and marks no cell.
        Assert.Equal(-1, SheetUtil.DateCheckBySheet(sheet, 0, 1, 2, 3, 0, New Position(4, 0)))
        Assert.False(sheet.Controller.IsCellError(New Position(0, 0)))
    End Sub

    <Fact>
    Public Sub MultiRowEx2RecordsCarryTheirMarksThroughInsertsAndDeletesAndAValueSetClearsOne()
        Dim sheet As New JalnorexMultiRowSheetEx2 With {.Template = New Template(2, 1, 1, 1), .MaxMRows = 3}
        ' The sheet is built first with its template and record count, then hosted.
        Host(sheet)
        sheet.Controller.InitSheet()
        sheet.Controller.SetCellError(New MPosition(1, 0, 0), "入力エラー", "必須項目です。")
        ' Inserting at record 0 moves the marked record 1 to record 2 and grows the count from 3
        ' to 4.
        sheet.Controller.InsertLine(0)
        Assert.Equal(4, sheet.MaxMRows)
        Assert.True(sheet.Controller.IsCellError(New MPosition(2, 0, 0)))
        Assert.False(sheet.Controller.IsCellError(New MPosition(0, 0, 0)))
        ' Deleting record 0 moves the mark back to record 1.
        sheet.Controller.DeleteLine(0)
        Assert.True(sheet.Controller.IsCellError(New MPosition(1, 0, 0)))
        ' Setting a value on a marked cell clears its mark.
        sheet.Controller.SetDBValue(New MPosition(1, 0, 0), "a")
        Assert.False(sheet.Controller.IsCellError(New MPosition(1, 0, 0)))
    End Sub

End Class

''' <summary>The message board's sheet as its screen fills it from the database.</summary>
Public Class MessageBoardSheetTests
    Inherits Forms.DialogTestBase

    <Fact>
    Public Sub AClickOnTheReadColumnTicksANoticeAndClosingTheBoardStoresIt()
        Dim uc As Jalnorex.Pap05.Framework.Data.UserContextData = Context()
        ' Rows of both tables for this office are removed, the user table first. This runs again
        ' in Finally, so each run starts and ends empty.
        RunSql("Pap05DB", "DELETE FROM T_FwkMessageBoardUser WHERE JimushoID = 'Jalnorex00'")
        RunSql("Pap05DB", "DELETE FROM T_FwkMessageBoard WHERE JimushoID = 'Jalnorex00'")
        ' Seeds one notice, 'g1' by 'u1', which the board lists as its first row.
        RunSql("Pap05DB", "INSERT INTO T_FwkMessageBoard (JimushoID, MessageBoardGUID, UserID, Title, JimushoUserContents, KomonsakiUserContents, JimushoNameAddKbn, EntryDate) VALUES ('Jalnorex00', 'g1', 'u1', N'会議', N'10時から', N'10時から', 0, '2030-01-01')")
        Dim owner As FormBase = OwnerForm(uc)
        Try
            ' The steps run once the dialog is shown. A left click at the centre of cell (0,0)
            ' ticks the notice, and the close button then ends the dialog, which stores the tick.
            WhenShown(Of frmFwkMessageBoard)(Sub(f)
                                                 Dim sheet As Sheet = Find(Of Sheet)(f, "shtMessageBoard")
                                                 Dim box As Rectangle = sheet.PositionToRectangle(New Position(0, 0))
                                                 GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(sheet, {New MouseEventArgs(MouseButtons.Left, 1, box.X + box.Width \ 2, box.Y + box.Height \ 2, 0)})
                                                 Click(f, "btnClose")
                                             End Sub)
            ' ShowDialog blocks until btnClose closes the dialog.
            FormController.Instance.ShowDialog(New frmFwkMessageBoard, owner)
            ' Confirms the steps ran, so the check below cannot pass on a dialog that never
            ' opened.
            Assert.True(AllStepsRan())
            ' The stored read flag for 'g1' and 'u1' must convert to True.
            Assert.True(CBool(RunSql("Pap05DB", "SELECT KidokuKbn FROM T_FwkMessageBoardUser WHERE MessageBoardGUID = 'g1' AND UserID = 'u1'")))
        Finally
            ' The owner form is disposed and the seeded rows removed, even when an assertion
            ' fails.
            owner.Dispose()
            RunSql("Pap05DB", "DELETE FROM T_FwkMessageBoardUser WHERE JimushoID = 'Jalnorex00'")
            RunSql("Pap05DB", "DELETE FROM T_FwkMessageBoard WHERE JimushoID = 'Jalnorex00'")
        End Try
    End Sub

End Class
