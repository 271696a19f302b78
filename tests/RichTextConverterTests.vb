Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Public Class RichTextConverterTests

    <Fact>
    Public Sub RTFtoTextExtractsTheTextWithWindowsLineEnds()
        Dim text As String = RichTextConverter.RTFtoText("{\rtf1\ansi first\par second\par}")
        ' The trailing line break is trimmed, so only the break between the two paragraphs has to
        ' be a CR/LF pair.
        Assert.Equal("first" & vbCrLf & "second", text.TrimEnd(ControlChars.Cr, ControlChars.Lf))
    End Sub

End Class
