Imports System.Text
Imports System.Security.Cryptography

''' <summary>
''' 文字列の操作。バイト数は Shift_JIS (半角 1、全角 2) で数えます。
''' Library を Imports したファイルではこのクラスが VB の Strings より先に見えるので、使われる Left も持ちます。
''' </summary>
Public Class Strings

    ''' <summary>
    ''' Shared by MidB2, EqualizeText and SpaceAlign, so every byte width is measured with the same
    ''' encoding.
    ''' </summary>
    Private Shared ReadOnly SJis As Encoding = Encoding.GetEncoding("Shift_JIS")

    ''' <summary>MidB2 の結果</summary>
    Public Class MidBResult
        Public Property Value As String

        ''' <summary>
        ''' Lets a MidB2 result be used wherever a String is expected; MidB2 always returns a new
        ''' object, so result is not Nothing on that path.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal result As MidBResult) As String
            Return result.Value
        End Operator
    End Class

    ''' <summary>
    ''' Delegates to the VB runtime Left: a Nothing string gives "", a length past the end returns
    ''' the whole string, and a negative length throws.
    ''' </summary>
    Public Shared Function Left(ByVal str As String, ByVal length As Integer) As String
        Return Microsoft.VisualBasic.Strings.Left(str, length)
    End Function

    ''' <summary>半角と全角の空白をすべて取り除きます。</summary>
    Public Shared Function RemoveSpace(ByVal str As String) As String
        If str Is Nothing Then Return String.Empty
        ' Removes only the half-width space and the ideographic space U+3000; tabs and line breaks
        ' stay.
        Return str.Replace(" ", "").Replace("　", "")
    End Function

    ''' <summary>start バイト目 (1 から) から length バイトを切り出します。</summary>
    Public Shared Function MidB(ByVal str As String, ByVal start As Integer, ByVal length As Integer) As String
        Return MidB2(str, start, length).Value
    End Function

    ''' <summary>
    ''' start バイト目 (1 から) から length バイトに収まる文字を返します。範囲の境で切れる全角文字は含めません。
    ''' </summary>
    Public Shared Function MidB2(ByVal str As String, ByVal start As Integer, ByVal length As Integer) As MidBResult
        Dim sb As New StringBuilder
        Dim pos As Integer = 1
        ' pos is the 1-based byte offset of the current character, and a character is kept only
        ' when it starts at or after start and ends within start+length; for "aあb", start 2 and
        ' length 2 keep only "あ" (bytes 2..3), while start 1 and length 2 keep "a" and drop "あ"
        ' because it would end at byte 4 and cross the limit of 3.
        For Each c As Char In If(str, String.Empty)
            Dim size As Integer = SJis.GetByteCount(c.ToString())
            If pos >= start AndAlso pos + size <= start + length Then sb.Append(c)
            pos += size
        Next
        Return New MidBResult With {.Value = sb.ToString()}
    End Function

    ''' <summary>
    ''' DataTable.Select や SQL の文字列リテラル用に ' を重ねます。forLike のときは LIKE の [ ] * % も括ります。
    ''' </summary>
    Public Shared Function EscapeQ(ByVal str As String, ByVal forLike As Boolean) As String
        ' Quotes are doubled first, so the bracketing below never touches them; a Nothing input
        ' gives "".
        Dim result As String = If(str, String.Empty).Replace("'", "''")
        ' Each [, ], * and % becomes a one-character class, so "10%" becomes "10[%]" and LIKE
        ' matches it literally.
        If forLike Then result = RegularExpressions.Regex.Replace(result, "[\[\]\*%]", "[$0]")
        Return result
    End Function

    ''' <summary>
    ''' 均等割り: 空白を除いた文字の間に半角空白を入れて width バイトに広げ、余りは前後に分けて中央に寄せます。
    ''' 2 文字未満か width に収まらない文字列は空白を除いただけで返します。
    ''' </summary>
    Public Shared Function EqualizeText(ByVal str As String, ByVal width As Integer) As String
        Dim text As String = RemoveSpace(str)
        Dim extra As Integer = width - SJis.GetByteCount(text)
        ' Fewer than two characters leave no gap to spread spaces into, and text already at or
        ' over width gets no padding.
        If text.Length < 2 OrElse extra <= 0 Then Return text
        ' Example: "ABC" with width 8 has 3 bytes, so extra is 5, gap is 5 \ 2 = 2 and rest is 1;
        ' this gives no leading space, "A  B  C" and one trailing space, exactly 8 bytes.
        Dim gap As Integer = extra \ (text.Length - 1)
        Dim rest As Integer = extra Mod (text.Length - 1)
        Dim sb As New StringBuilder(New String(" "c, rest \ 2))
        For i As Integer = 0 To text.Length - 1
            sb.Append(text(i))
            If i < text.Length - 1 Then sb.Append(" "c, gap)
        Next
        ' Leading rest \ 2, the gaps and this trailing remainder add up to extra, so the result is
        ' always exactly width bytes; an odd remainder puts the extra space at the end.
        sb.Append(" "c, rest - rest \ 2)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' width バイトになるまで空白で埋めます (空の文字列は空のまま)。align は FwkConst.TextHAlign の値 (0 左、1 右、2 中央) です。
    ''' </summary>
    Public Shared Function SpaceAlign(ByVal str As String, ByVal width As Integer, ByVal align As Integer) As String
        ' Only half-width spaces are trimmed before measuring, so existing edge spaces are
        ' replaced by the new padding rather than added to it.
        Dim text As String = If(str, String.Empty).Trim(" "c)
        If text = String.Empty Then Return text
        ' Text longer than width is returned as it is, with neither padding nor truncation.
        Dim pad As Integer = System.Math.Max(0, width - SJis.GetByteCount(text))
        Select Case align
            Case 1
                Return New String(" "c, pad) & text
            Case 2
                ' Centring puts the odd space on the right, so a pad of 3 gives one space before
                ' and two after.
                Return New String(" "c, pad \ 2) & text & New String(" "c, pad - pad \ 2)
            Case Else
                Return text & New String(" "c, pad)
        End Select
    End Function

    ''' <summary>
    ''' Base64 の DES 暗号文を復号します。鍵と IV は key の UTF-8 バイトを 8 バイトに XOR で畳んだものです
    ''' (NenAIOCRSupportTool の ScanSnapDataLogic.DecryptString と同じ方式)。
    ''' </summary>
    Public Shared Function DecryptString(ByVal str As String, ByVal key As String) As String
        ' Nothing also passes this test, because VB's = treats it as empty; invalid Base64 or a
        ' wrong key makes FromBase64String or TransformFinalBlock throw.
        If str = String.Empty Then Return String.Empty
        Using des As New DESCryptoServiceProvider()
            ' Each UTF-8 byte of key is XORed into position i Mod 8, so a 10-byte key folds bytes
            ' 8 and 9 onto 0 and 1; the same 8 bytes then serve as both key and IV.
            Dim keyBytes(7) As Byte
            Dim source As Byte() = Encoding.UTF8.GetBytes(key)
            For i As Integer = 0 To source.Length - 1
                keyBytes(i Mod 8) = keyBytes(i Mod 8) Xor source(i)
            Next
            Dim data As Byte() = Convert.FromBase64String(str)
            Using decryptor As ICryptoTransform = des.CreateDecryptor(keyBytes, keyBytes)
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Using
    End Function

    ''' <summary>
    ''' "13.0.2" のようなリビジョンを "." ごとに数値で比べ、a が小さければ -1、等しければ 0、大きければ 1 を返します。
    ''' </summary>
    Public Shared Function CompareRevision(ByVal a As String, ByVal b As String) As Integer
        ' Missing or non-numeric parts count as 0, so "13.0" equals "13.0.0" and "13.a" equals
        ' "13.0"; for "13.0.2" against "13.1", the second part decides with 0 < 1, giving -1.
        Dim pa As String() = If(a, "").Split("."c)
        Dim pb As String() = If(b, "").Split("."c)
        For i As Integer = 0 To System.Math.Max(pa.Length, pb.Length) - 1
            Dim va As Decimal = If(i < pa.Length AndAlso IsNumeric(pa(i)), CDec(pa(i)), 0D)
            Dim vb As Decimal = If(i < pb.Length AndAlso IsNumeric(pb(i)), CDec(pb(i)), 0D)
            ' The first part that differs decides the result, and later parts are not looked at.
            If va <> vb Then Return If(va < vb, -1, 1)
        Next
        Return 0
    End Function

End Class
