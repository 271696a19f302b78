Imports System.Text

''' <summary>
''' ini ファイル ([section] と key=value の行、Shift_JIS) の読み書き。セクションとキーは大文字小文字を区別しません。
''' </summary>
Public Class IniFileUtil

    ''' <summary>
    ''' Reads and writes share this encoding, so values round-trip unchanged.
    ''' </summary>
    Private Shared ReadOnly SJis As Encoding = Encoding.GetEncoding("Shift_JIS")

    ''' <summary>値を返します。ファイル、セクション、キーのどれかがないときは defaultValue です。</summary>
    Public Shared Function GetIni(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal fileName As String) As String
        If Not IO.File.Exists(fileName) Then Return defaultValue
        Dim lines As String() = IO.File.ReadAllLines(fileName, SJis)
        Dim i As Integer = FindKey(lines, section, key)
        If i < 0 Then Return defaultValue
        ' Everything after the first '=' is the value, trimmed. For example, "a = b=c" gives
        ' "b=c".
        Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>値を書き込みます。ファイル、セクション、キーがなければ作ります。</summary>
    Public Shared Sub SetIni(ByVal section As String, ByVal key As String, ByVal value As String, ByVal fileName As String)
        Dim lines As New List(Of String)
        If IO.File.Exists(fileName) Then
            lines.AddRange(IO.File.ReadAllLines(fileName, SJis))
        Else
            Dim folder As String = IO.Path.GetDirectoryName(fileName)
            ' GetDirectoryName gives "" for a bare file name, which then lands in the current
            ' directory without creating a folder.
            If folder <> "" Then IO.Directory.CreateDirectory(folder)
        End If
        Dim entry As String = key & "=" & value
        Dim i As Integer = FindKey(lines.ToArray(), section, key)
        If i >= 0 Then
            ' The whole line is replaced, so the original spacing around '=' is not kept.
            lines(i) = entry
        Else
            Dim s As Integer = lines.FindIndex(Function(l) IsSection(l, section))
            If s < 0 Then
                lines.Add("[" & section & "]")
                lines.Add(entry)
            Else
                ' The next line starting with '[' marks the end of the section. The new key goes
                ' just before it, which places it after any blank or comment lines at the
                ' section's end.
                Dim e As Integer = lines.FindIndex(s + 1, Function(l) l.TrimStart().StartsWith("["))
                lines.Insert(If(e < 0, lines.Count, e), entry)
            End If
        End If
        ' The whole file is rewritten on every call.
        IO.File.WriteAllLines(fileName, lines, SJis)
    End Sub

    Private Shared Function IsSection(ByVal line As String, ByVal section As String) As Boolean
        ' Surrounding whitespace is ignored and the comparison ignores letter case, so " [Main] "
        ' matches "main".
        Return String.Equals(line.Trim(), "[" & section & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>section の中の key の行の位置。ないときは -1 です。</summary>
    Private Shared Function FindKey(ByVal lines As String(), ByVal section As String, ByVal key As String) As Integer
        Dim inSection As Boolean = False
        For i As Integer = 0 To lines.Length - 1
            Dim line As String = lines(i).Trim()
            ' Every header line switches the current section, so keys are searched only up to the
            ' next header. A section name that appears twice is searched in both places, and the
            ' first match wins. Lines without '=' are skipped.
            If line.StartsWith("[") Then
                inSection = IsSection(line, section)
            ElseIf inSection AndAlso line.Contains("=") AndAlso
                   String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
