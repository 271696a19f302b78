Imports System.Reflection
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

''' <summary>The Jalnorex sheets of the UI part on a shown form, driven as a user would.</summary>
Public Class SheetTests
    Implements IDisposable

    Private ReadOnly m_Form As New Form

    Private Function Host(Of T As Control)(ByVal sheet As T) As T
        sheet.Size = New Size(400, 200)
        m_Form.Controls.Add(sheet)
        m_Form.Show()
        Return sheet
    End Function

    Private Shared Sub Press(ByVal c As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New KeyEventArgs(key)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
    End Sub

    <Fact>
    Public Sub EnterWalksTheCellsSkipsLockedOnesAndWrapsBothWays()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 3, .MaxRows = 2, .LastEnter = JalnorexSheet.LastCellEnter.TopCell})
        sheet(1, 0).CanActivate = False
        Dim walk As New List(Of Position)
        For i As Integer = 1 To 5
            Press(sheet, Keys.Enter)
            walk.Add(sheet.ActivePosition)
        Next
        Assert.Equal({New Position(2, 0), New Position(0, 1), New Position(1, 1), New Position(2, 1), New Position(0, 0)}, walk)
        Press(sheet, Keys.Enter Or Keys.Shift)
        Assert.Equal(New Position(2, 1), sheet.ActivePosition)
    End Sub

    <Fact>
    Public Sub EnterOnTheLastCellAddsALineWhenAsked()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 2, .MaxRows = 1, .LastEnter = JalnorexSheet.LastCellEnter.AddLine})
        sheet.Controller.InitSheet()
        sheet.ActivePosition = New Position(1, 0)
        Press(sheet, Keys.Enter)
        Assert.Equal(2, sheet.MaxRows)
        Assert.Equal(New Position(0, 1), sheet.ActivePosition)
    End Sub

    <Fact>
    Public Sub NumberCellKeepsZeroAndBlankApartThroughAnEdit()
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet With {.MaxColumns = 2, .MaxRows = 2})
        Dim editor As New NumberEditor
        editor.Format.Digit = "#,###"
        editor.DisplayFormat.Zero = "0"
        sheet.Columns(0).Editor = editor
        sheet(0, 0).Value = 0D
        sheet.Controller.InitSheet()
        sheet.ActivePosition = New Position(1, 0)

        sheet.ActivePosition = New Position(0, 0)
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
        sheet.Controller.SetCellError(New Position(0, 1))
        Dim red As Color = sheet(0, 1).BackColor

        sheet.Controller.InsertLine(1)
        Assert.Equal("row1", sheet(0, 2).Value)
        Assert.True(sheet.Controller.IsCellError(New Position(0, 2)))
        Assert.Equal(red, sheet(0, 2).BackColor)
        Assert.False(sheet.Controller.IsCellError(New Position(0, 1)))
        Assert.NotEqual(red, sheet(0, 1).BackColor)

        sheet.Controller.DeleteLine(0)
        Assert.True(sheet.Controller.IsCellError(New Position(0, 1)))
        Assert.Throws(Of Pap05ArgumentException)(Sub() sheet.Controller.InsertLine(sheet.MaxRows))
    End Sub

    <Fact>
    Public Sub BoundDataViewFollowsTheSortAHeaderClickSets()
        Dim table As New DataTable
        table.Columns.Add("Zipcode") : table.Columns.Add("Address")
        table.Rows.Add("200", "b") : table.Rows.Add("100", "a") : table.Rows.Add("300", "c")
        Dim view As DataView = table.DefaultView
        Dim sheet As JalnorexSheet = Host(New JalnorexSheet)
        sheet.DataSource = view
        sheet.Controller.InitSheet()
        ' what the search dialogs do on a header click: toggle the sort of that column
        AddHandler sheet.ColumnHeaders.HeaderClick,
            Sub(s, e)
                Dim name As String = table.Columns(e.Column).ColumnName
                sheet.Controller.SetCellBackColor(sheet.ActivePosition, Color.Empty)
                view.Sort = name & If(view.Sort = name & " ASC", " DESC", " ASC")
            End Sub
        Dim header As Rectangle = sheet.PositionToRectangle(New Position(0, 0))
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, header.X + 5, header.Y - 5, 0)
        Dim onMouseDown As MethodInfo = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)

        onMouseDown.Invoke(sheet, {click})
        Assert.Equal({"100", "200", "300"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(0, 2).Text})
        Assert.Equal("a", sheet(1, 0).Text)
        onMouseDown.Invoke(sheet, {click})
        Assert.Equal({"300", "200", "100"}, {sheet(0, 0).Text, sheet(0, 1).Text, sheet(0, 2).Text})
    End Sub

    <Fact>
    Public Sub MultiRowRecordsFollowTheTemplateForBindingEnterAndInserts()
        Dim layout As New Template(2, 2, 1, 1)
        layout.Cells(0, 0).DataField = "userID"
        layout.Cells(1, 1).Key = "xmlFile"
        layout.Cells(1, 1).DataField = "xmlFile"
        Dim stream As New IO.MemoryStream
        TemplateFileProcessor.Save(stream, layout)
        Dim table As New DataTable
        table.Columns.Add("userID") : table.Columns.Add("xmlFile")
        table.Rows.Add("u1", "a.xml") : table.Rows.Add("u2", "b.xml")
        Dim sheet As JalnorexMultiRowSheet = Host(New JalnorexMultiRowSheet)
        sheet.LoadTemplate(stream)
        sheet.DataSource = table
        sheet.Controller.InitSheet()
        Assert.Equal("b.xml", sheet(1, "xmlFile").Text)

        Dim walk As New List(Of MPosition)
        For i As Integer = 1 To 4
            Press(sheet, Keys.Enter)
            walk.Add(sheet.ActivePosition)
        Next
        Assert.Equal({New MPosition(0, 1, 0), New MPosition(0, 0, 1), New MPosition(0, 1, 1), New MPosition(1, 0, 0)}, walk)

        sheet.Controller.InsertLine(0)
        Assert.Equal(3, sheet.MaxMRows)
        Assert.Equal("a.xml", sheet(1, "xmlFile").Text)
        Assert.Equal("u2", sheet(2, 0, 0).Value)
    End Sub

End Class
