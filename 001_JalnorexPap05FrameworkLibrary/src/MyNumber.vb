''' <summary>
''' マイナンバー (個人番号 12 桁) と法人番号 (13 桁) の扱い。
''' </summary>
Public Class MyNumber

    ''' <summary>
    ''' 番号台帳に保存された番号を文字列にします。番号は数字の文字列のまま (バイナリ列なら ASCII) 保存されます。
    ''' </summary>
    Public Shared Function NumberDecoder(ByVal value As Object) As String
        If TypeOf value Is Byte() Then Return System.Text.Encoding.ASCII.GetString(DirectCast(value, Byte())).Trim()
        Return NStr(value).Trim()
    End Function

    ''' <summary>
    ''' チェックデジットを検査し、FwkConst.CheckDigitKbn の値 (0 正しい、1 誤り、2 数字でないか桁数違い) を返します。
    ''' isHojin なら先頭がチェックデジットの法人番号 13 桁、そうでなければ末尾がチェックデジットの個人番号 12 桁です。
    ''' </summary>
    Public Shared Function IsCheckDigitCalcErr(ByVal number As String, ByVal isHojin As Boolean) As Integer
        Dim length As Integer = If(isHojin, 13, 12)
        If number Is Nothing OrElse number.Length <> length OrElse Not number.All(Function(c) c >= "0"c AndAlso c <= "9"c) Then Return 2
        Dim sum As Integer = 0
        Dim expected As Integer
        If isHojin Then
            ' n 番目 (右から) の桁に奇数番目は 1、偶数番目は 2 を掛け、9 - (合計 mod 9)
            For n As Integer = 1 To 12
                sum += (AscW(number(13 - n)) - 48) * If(n Mod 2 = 1, 1, 2)
            Next
            expected = 9 - sum Mod 9
            Return If(expected = AscW(number(0)) - 48, 0, 1)
        End If
        ' n 番目 (右から、チェックデジットを除く) の桁に n<=6 なら n+1、それ以外は n-5 を掛け、11 - (合計 mod 11)
        For n As Integer = 1 To 11
            sum += (AscW(number(11 - n)) - 48) * If(n <= 6, n + 1, n - 5)
        Next
        expected = If(sum Mod 11 <= 1, 0, 11 - sum Mod 11)
        Return If(expected = AscW(number(11)) - 48, 0, 1)
    End Function

End Class
