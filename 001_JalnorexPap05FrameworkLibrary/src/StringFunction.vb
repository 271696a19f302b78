''' <summary>
''' バイト単位の文字列関数。呼び出し側は修飾なしで呼ぶので Module です (中身は <see cref="Strings"/>)。
''' </summary>
Public Module StringFunction

    ''' <summary>start バイト目 (1 から) から length バイトを切り出します。</summary>
    Public Function MidB(ByVal str As String, ByVal start As Integer, ByVal length As Integer) As String
        Return Strings.MidB(str, start, length)
    End Function

End Module
