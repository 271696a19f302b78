''' <summary>
''' 端数処理。Library を Imports したファイルではこのクラスが System.Math より先に見えるので、使われる Abs と Min も持ちます。
''' </summary>
Public Class Math

    ''' <summary>小数点以下 digits 桁に切り上げます (0 から遠い方へ)。digits が負なら整数部の桁で切り上げます。</summary>
    Public Shared Function RoundUp(ByVal value As Decimal, ByVal digits As Integer) As Decimal
        Dim scale As Decimal = CDec(10 ^ digits)
        Return If(value < 0, -System.Math.Ceiling(-value * scale), System.Math.Ceiling(value * scale)) / scale
    End Function

    ''' <summary>小数点以下 digits 桁に切り捨てます (0 の方へ)。</summary>
    Public Shared Function RoundDown(ByVal value As Decimal, ByVal digits As Integer) As Decimal
        Dim scale As Decimal = CDec(10 ^ digits)
        Return System.Math.Truncate(value * scale) / scale
    End Function

    Public Shared Function Abs(ByVal value As Integer) As Integer
        Return System.Math.Abs(value)
    End Function

    Public Shared Function Min(ByVal a As Integer, ByVal b As Integer) As Integer
        Return System.Math.Min(a, b)
    End Function

End Class
