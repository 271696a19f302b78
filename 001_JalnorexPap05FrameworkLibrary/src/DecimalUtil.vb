''' <summary>
''' 数値の範囲チェックと切り捨て。
''' </summary>
Public Class DecimalUtil

    ''' <summary>CheckDecimal の結果。範囲内は呼び出し元によって OK、Normal、TargetDecimal、Actions と呼ばれます。</summary>
    Public Enum CheckInfo
        ''' <summary>
        ''' All the in-range aliases share 0, so comparing against any of them gives the same
        ''' answer.
        ''' </summary>
        OK = 0
        Normal = 0
        TargetDecimal = 0
        Actions = 0
        GreaterThanMaxLength = 1
        ''' <summary>
        ''' Despite the name, this value means the input is below minValue.
        ''' </summary>
        LessThanMaxLength = 2
    End Enum

    ''' <summary>value が minValue 以上 maxValue 以下かを返します。</summary>
    Public Shared Function CheckDecimal(ByVal value As Decimal, ByVal maxValue As Decimal, ByVal minValue As Decimal) As CheckInfo
        ' The maximum is checked first, so with an inverted range a value above maxValue reports
        ' GreaterThanMaxLength.
        If value > maxValue Then Return CheckInfo.GreaterThanMaxLength
        If value < minValue Then Return CheckInfo.LessThanMaxLength
        Return CheckInfo.OK
    End Function

    ''' <summary>value を minValue から maxValue の範囲に収めます。</summary>
    Public Shared Function CutDecimal(ByVal value As Decimal, ByVal maxValue As Decimal, ByVal minValue As Decimal) As Decimal
        ' If minValue exceeds maxValue, the nested Min and Max return maxValue.
        Return System.Math.Min(maxValue, System.Math.Max(minValue, value))
    End Function

    ''' <summary>
    ''' value を範囲に収め、表示書式 digit (例 "##,##0.00") の小数点以下の桁数より下を切り捨てます。
    ''' </summary>
    Public Shared Function CutDecimal(ByVal value As Decimal, ByVal maxValue As Decimal, ByVal minValue As Decimal, ByVal digit As String) As Decimal
        ' Counts the characters after the first '.'. For "##,##0.00", the point is at index 6 of 9
        ' characters, so places is 2. No point, or a Nothing format, gives 0.
        Dim point As Integer = If(digit, "").IndexOf("."c)
        Dim places As Integer = If(point < 0, 0, digit.Length - point - 1)
        ' The value is truncated toward zero before clamping. With "0.00", 12.349 becomes 12.34
        ' and -12.349 becomes -12.34.
        Return CutDecimal(Math.RoundDown(value, places), maxValue, minValue)
    End Function

End Class
