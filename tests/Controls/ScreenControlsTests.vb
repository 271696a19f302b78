Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Controls

    ''' <summary>The bands, buttons and chart of a framework screen (FormBase), driven as a user would.</summary>
    Public Class ScreenControlsTests

        <Fact>
        Public Sub HeaderShowsTheClientOfTheScreen()
            Dim header As New JalnorexHeaderControl
            Using f As Form = ShowOnScreen(header)
                ' The header is shown on a framework screen and reads its client number and name
                ' from it.
                Assert.Equal("0001", header.KomonNumber)
                Assert.Equal("テスト商事", header.KomonName)
                ' client kind 0 is a corporation, shown and read back as such
                Assert.Equal(0, header.KomonKubun)
                ' Setting client kind 1 reads back as 1.
                header.KomonKubun = 1
                Assert.Equal(1, header.KomonKubun)
                ' The fiscal year is shown as an era letter with two-digit year, month and day,
                ' from 1 April to 31 March of the next year.
                Assert.Equal("R05.04.01", header.NendoFrom)
                Assert.Equal("R06.03.31", header.NendoTo)
            End Using
        End Sub

        <Fact>
        Public Sub FunctionKeysRaiseTheirEventsUnlessDisabledAndShiftPicksTheSecondSet()
            ' F4 is disabled, and F2 and shifted F2 carry different captions and raise their own
            ' events.
            Dim strip As New JalnorexFunctionControl With {.F2KeyText = "登録", .SF2KeyText = "削除", .F4KeyText = "参照", .F4Enabled = False}
            Dim box As New TextBox
            Dim raised As New List(Of String)
            AddHandler strip.F2KeyDown, Sub() raised.Add("F2")
            AddHandler strip.SF2KeyDown, Sub() raised.Add("SF2")
            AddHandler strip.F4KeyDown, Sub() raised.Add("F4")
            Using f As Form = ShowOnScreen(box, strip)
                ' The keys go to the text box, and the strip still raises them, since both sit on
                ' one screen.
                TypeInto(box, "{F2}{F4}")
                Press(Keys.F2 Or Keys.Shift, Nothing)
                ' The disabled F4 raises nothing, so only F2 and the shifted F2 are recorded, in
                ' the order pressed.
                Assert.Equal({"F2", "SF2"}, raised)
            End Using
        End Sub

        <Fact>
        Public Sub StatusBarPanelClickRunsACollection()
            Dim bar As New JalnorexStatusBar
            Using f As Form = Show(bar)
                Dim panels As Control = bar.Controls(0)
                ' The count of full collections is taken before the click, so the assertion can
                ' see that the click started a new one.
                Dim before As Integer = GC.CollectionCount(GC.MaxGeneration)
                ' The click lands 10 pixels in from the left, halfway down the panel area, the
                ' first child control of the bar.
                Click(panels, New Point(10, panels.Height \ 2))
                Assert.True(GC.CollectionCount(GC.MaxGeneration) > before)
            End Using
        End Sub

        <Fact>
        Public Sub ButtonsAndCheckBoxesPassTheFocusOnWithEnter()
            Dim button As New JalnorexButton With {.Text = "OK"}
            Dim check As New JalnorexCheckEditor With {.Text = "確認"}
            Dim box As New TextBox
            ' ShowOnScreen puts the controls on a framework screen, where Enter moves the focus to
            ' the next control.
            Using f As Form = ShowOnScreen(button, check, box)
                TypeInto(button, "{ENTER}")
                Assert.True(check.Focused)
                TypeInto(check, "{ENTER}")
                Assert.True(box.Focused)
            End Using
        End Sub

        <Fact>
        Public Sub ListsOptionsPickersAndMasksPassTheFocusOnWithEnter()
            Dim list As New JalnorexList
            list.Items.Add("一")
            Dim radio As New JalnorexRadioButton With {.Text = "はい", .Checked = True}
            Dim picker As New JalnorexColorPicker
            Dim mask As New JalnorexMaskedEdit
            Dim box As New TextBox
            Using f As Form = ShowOnScreen(list, radio, picker, mask, box)
                ' Controls are listed in tab order, and each Enter must move the focus from one
                ' control to the next, up to the final box.
                Dim order As Control() = {list, radio, picker, mask, box}
                For i As Integer = 0 To order.Length - 2
                    TypeInto(order(i), "{ENTER}")
                    Assert.True(order(i + 1).Focused, order(i).GetType().Name & " did not pass the focus on")
                Next
            End Using
        End Sub

        <Fact>
        Public Sub EnlargingEditorsGrowAwayFromTheirBaseCornerWhileFocused()
            ' The numeric editor grows from its top right corner and the multi-line box from its
            ' bottom right corner.
            Dim number As New JalnorexNumericEditor2 With {.ExpansionBasePointSetting = JalnorexNumericEditor2.ExpansionBasePoint.TopRight, .Size = New Size(40, 20)}
            Dim lines As New JalnorexMultiLineTextBox2 With {.ExpansionBasePointSetting = JalnorexMultiLineTextBox2.ExpansionBasePoint.BottomRight, .MaxRow = 3, .MaxLength = 20, .Size = New Size(60, 30)}
            Dim other As New TextBox
            Using f As Form = Show(other, number, lines)
                ' Moving both to x 300 leaves room on the left for them to grow away from their
                ' right edge.
                number.Left = 300 : lines.Left = 300
                Dim numberBefore As Rectangle = number.Bounds, linesBefore As Rectangle = lines.Bounds
                number.Focus()
                Application.DoEvents()
                Assert.True(number.Width > numberBefore.Width)
                ' The right and top edges stay put, so the extra width comes out on the left.
                Assert.Equal(numberBefore.Right, number.Right)
                Assert.Equal(numberBefore.Top, number.Top)
                other.Focus()
                Application.DoEvents()
                ' Leaving the editor returns it to its exact starting bounds.
                Assert.Equal(numberBefore, number.Bounds)
                lines.Focus()
                Application.DoEvents()
                Assert.True(lines.Width > linesBefore.Width AndAlso lines.Height > linesBefore.Height)
                Assert.Equal(linesBefore.Right, lines.Right)
                ' The multi-line box grows both wider and taller while its right and bottom edges
                ' stay fixed.
                Assert.Equal(linesBefore.Bottom, lines.Bottom)
            End Using
        End Sub

        <Fact>
        Public Sub TransparentLabelDrawsItsTextOverTheParent()
            ' The text is three solid blocks, so a row of pixels through the middle crosses plenty
            ' of dark ink when the text is drawn.
            Dim label As New JalnorexTransparentLabel With {.Text = "■■■", .TextAlign = ContentAlignment.MiddleCenter, .IsEllipse = True}
            Using f As Form = Show(label)
                Using shot As New Bitmap(label.Width, label.Height)
                    label.DrawToBitmap(shot, New Rectangle(0, 0, label.Width, label.Height))
                    Dim dark As Integer = 0
                    For x As Integer = 0 To shot.Width - 1
                        ' Only the middle row is sampled; more than ten dark pixels there show the
                        ' text was painted over the parent.
                        If shot.GetPixel(x, shot.Height \ 2).GetBrightness() < 0.5 Then dark += 1
                    Next
                    Assert.True(dark > 10)
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub ChartLabelsAreAddedAtTheRightClickAndADoubleClickOnABarDrillsDown()
            Dim chart As New JalnorexChart With {.Size = New Size(480, 300)}
            Dim series As ChartDataSeries = chart.chtControl.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
            ' Two bars: at x 1 with height 100 and at x 2 with height 300.
            series.PointData = {New PointF(1, 100), New PointF(2, 300)}
            chart.chtControl.ChartGroups(0).ChartType = Chart2DTypeEnum.Bar
            Dim drills As New List(Of Integer())
            AddHandler chart.DrillDown, Sub(s, p, d) drills.Add({s, p, d})
            Using f As Form = Show(chart)
                Dim cht As C1Chart = chart.chtControl
                Dim x, y As Integer
                ' Data point (2, 150) lies halfway up the second bar, and DataCoordToCoord turns
                ' it into control pixels.
                cht.ChartGroups(0).DataCoordToCoord(2, 150, x, y)
                Click(cht, New Point(x, y), twice:=True)
                ' The double-click raises one DrillDown whose first two numbers are series 0 and
                ' point 1, the second bar.
                Assert.Equal({New Integer() {0, 1, 0}}, drills)

                ' Point (1.5, 250) lies between the bars, where the right-click sets the place for
                ' a new label.
                cht.ChartGroups(0).DataCoordToCoord(1.5, 250, x, y)
                Click(cht, New Point(x, y), right:=True)
                ' The input box answer is armed before the menu item opens the box, since the menu
                ' item does not return until the box closes.
                AnswerInputBox("注記")
                ChooseMenuItem(chart.ContextMenu, "ラベル追加")
                Dim added As C1.Win.C1Chart.Label = cht.ChartLabels("AdditionLabel1")
                Assert.Equal("注記", added.Text)
                ' The label is attached at the clicked data height of 250.
                Assert.Equal(250.0, added.AttachMethodData.Y, 0)
                ' Refresh lays the label out, so its Rectangle holds screen bounds to click on.
                cht.Refresh()

                Dim at As Rectangle = added.Rectangle
                ' Right-clicking just inside the label's left edge targets that label for the
                ' delete item.
                Click(cht, New Point(at.X + 2, at.Y + at.Height \ 2), right:=True)
                ChooseMenuItem(chart.ContextMenu, "ラベル削除")
                Assert.Null(cht.ChartLabels("AdditionLabel1"))
            End Using
        End Sub

        <Fact>
        Public Sub MainMenuItemsAreDrawnInTheColoursOfTheirState()
            Dim menu As New JalnorexMainMenu
            Dim file As MenuItem = menu.MenuItems.Add("ファイル")
            Dim open As MenuItem = file.MenuItems.Add("開く")
            Dim closed As MenuItem = file.MenuItems.Add("閉じる")
            closed.Enabled = False
            Dim about As MenuItem = file.MenuItems.Add("バージョン情報")
            ' Only the open item has a colour set, red, and the about item has no entry in the
            ' list.
            menu.DesingSetting({New JalnorexMainMenuData(file, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Nothing, Nothing),
                                New JalnorexMainMenuData(open, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Red, Color.Empty, Color.Empty, Color.Empty, Nothing, Nothing),
                                New JalnorexMainMenuData(closed, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Color.Empty, Nothing, Nothing)})
            ' The menu is put on a form before its items are drawn.
            Using f As New Form With {.Menu = menu}
                Assert.True(open.OwnerDraw)
                ' The selected open item is painted in the red set for it.
                Assert.Equal(Color.Red.ToArgb, DrawnBackground(open, DrawItemState.Selected).ToArgb)
                ' The disabled close item, with no colours of its own, is painted in a fixed light
                ' grey.
                Assert.Equal(Color.FromArgb(220, 220, 220).ToArgb, DrawnBackground(closed, DrawItemState.None).ToArgb)
                ' an item without an entry is left to the system
                Assert.Equal(0, DrawnBackground(about, DrawItemState.None).A)
            End Using
        End Sub

        ''' <summary>The colour an owner-drawn item paints its bounds with, as the menu asks it to draw itself.</summary>
        Private Shared Function DrawnBackground(ByVal item As MenuItem, ByVal state As DrawItemState) As Color
            ' A new bitmap starts fully transparent, so a pixel left unpainted reads back with
            ' alpha 0.
            Using canvas As New Bitmap(120, 20), g As Graphics = Graphics.FromImage(canvas)
                Dim e As New DrawItemEventArgs(g, SystemFonts.MenuFont, New Rectangle(0, 0, 120, 20), item.Index, state)
                ' OnDrawItem is not public, so it is called through reflection to make the item
                ' paint itself on the bitmap.
                GetType(MenuItem).GetMethod("OnDrawItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(item, {e})
                ' The pixel near the top right corner is sampled to stay clear of the item's text
                ' on the left.
                Return canvas.GetPixel(118, 1)
            End Using
        End Function

        ''' <summary>Types text into the input box the next menu action opens, and presses OK.</summary>
        Private Shared Sub AnswerInputBox(ByVal text As String)
            ' The timer runs on the UI thread and keeps ticking inside the modal loop of the input
            ' box, which is how it can answer a box that blocks the test.
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms
                        Dim box As frmFwkInputBox = TryCast(open, frmFwkInputBox)
                        ' Only a visible input box is answered, so a box that is created but not
                        ' yet shown is left until a later tick.
                        If box IsNot Nothing AndAlso box.Visible Then
                            ' The timer stops before answering, so the box is answered once.
                            timer.Stop()
                            box.InputText = text
                            ' Setting DialogResult closes the modal box and returns OK to the code
                            ' that opened it.
                            box.DialogResult = DialogResult.OK
                            Exit For
                        End If
                    Next
                End Sub
            ' The timer is started before the menu item is chosen, because choosing it does not
            ' return until the box has closed.
            timer.Start()
        End Sub

    End Class

End Namespace
