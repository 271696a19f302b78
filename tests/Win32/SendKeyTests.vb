Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.UI
Imports Jalnorex.Tests.Controls
Imports Xunit

' Keys that SendKey types on the display (its stand-in in stubs/Win32), handled by the message loop
' as typed keys are.
Public Class SendKeyTests

    <Fact>
    Public Sub ShiftTabMovesTheFocusBackOneControl()
        Dim first As New JalnorexTextEditor, second As New JalnorexTextEditor, third As New JalnorexTextEditor
        Using f As Form = ShowOnScreen(first, second, third)
            third.Focus()
            Application.DoEvents()
            Call New SendKey().SendShiftTab()
            ' Until the focus moves, or for 5 seconds, the message loop runs (DoEvents does not
            ' hand keys to the dialog-key handling that moves the focus).
            Dim moved As Boolean
            Dim loopContext As New ApplicationContext
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Using tick As New Timer With {.Interval = 20}
                AddHandler tick.Tick, Sub()
                                          moved = second.ContainsFocus
                                          If moved OrElse watch.ElapsedMilliseconds > 5000 Then loopContext.ExitThread()
                                      End Sub
                tick.Start()
                Application.Run(loopContext)
            End Using
            Assert.True(moved)
        End Using
    End Sub

End Class
