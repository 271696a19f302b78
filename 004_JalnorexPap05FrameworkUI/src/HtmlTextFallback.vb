Imports System.Text.RegularExpressions

''' <summary>
''' HTML の本文を表示する WebBrowser が表示エンジンを持たない環境（エンジンの無い Mono）では、
''' 本文をテキストとして表示します。
''' </summary>
Friend Module HtmlTextFallback

    ''' <summary>
    ''' Navigate を受けたブラウザが表示を始めていなければ True。表示できる環境では Navigate の時点で
    ''' 読み込みが始まります。
    ''' </summary>
    Friend Function CannotShow(ByVal browser As WebBrowser) As Boolean
        Return browser.ReadyState = WebBrowserReadyState.Uninitialized
    End Function

    ''' <summary>HTML の本文の文字列（タグを除き、改行と文字参照を戻したもの）</summary>
    Friend Function HtmlToText(ByVal html As String) As String
        ' Removes script, style and head elements together with their contents, matching lazily up
        ' to the same closing tag; Singleline lets . cross line breaks.
        Dim s As String = Regex.Replace(html, "<(script|style|head)[^>]*>.*?</\1>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        ' Line-breaking tags become CRLF and absorb the whitespace around them, so source
        ' indentation adds no blank space.
        s = Regex.Replace(s, "\s*(<br\s*/?>|</p>|</div>|</tr>|</li>|</h\d>)\s*", vbCrLf, RegexOptions.IgnoreCase)
        ' Every remaining tag is dropped before entities such as &amp; are decoded, so a decoded <
        ' is never taken for a tag.
        s = Regex.Replace(s, "<[^>]*>", "")
        Return System.Net.WebUtility.HtmlDecode(s).Trim()
    End Function

    ''' <summary>
    ''' ブラウザが表示できないとき、ブラウザの位置に読み取り専用のテキストボックスを置き、ファイルの本文を表示します。
    ''' </summary>
    Friend Sub ShowFileTextInstead(ByVal browser As WebBrowser, ByVal path As String)
        If Not CannotShow(browser) Then Return
        ' ReadAllText honours a byte order mark and otherwise reads UTF-8, whatever charset the
        ' HTML declares.
        Dim text As String = System.IO.File.ReadAllText(path)
        ' Matches both .htm and .html in any case; other files are shown as read.
        If System.IO.Path.GetExtension(path).ToLower.StartsWith(".htm") Then text = HtmlToText(text)
        ' Copying Bounds, Anchor and Dock makes the box take the browser's place and resize the
        ' way it would.
        Dim box As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .BackColor = Color.White,
                                     .Bounds = browser.Bounds, .Anchor = browser.Anchor, .Dock = browser.Dock, .Name = browser.Name & "Text", .Text = text}
        browser.Parent.Controls.Add(box)
        ' The browser stays in its parent's Controls, only hidden, so code that refers to it keeps
        ' working.
        browser.Visible = False
    End Sub

End Module
