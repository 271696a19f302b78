''' <summary>
''' DBNull と Nothing を既定値に置き換えて型変換します。呼び出し側は修飾なしでも呼ぶので Module です。
''' </summary>
Public Module NullReplace

    ''' <summary>
    ''' Nothing and DBNull both become the empty string; any other value, including an empty string,
    ''' goes through ToString unchanged.
    ''' </summary>
    Public Function NStr(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
        Return value.ToString()
    End Function

    Public Function NInt(ByVal value As Object) As Integer
        ' A value whose ToString is empty also counts as missing, so "" gives 0 rather than
        ' reaching CInt; other text such as "abc" still throws from the conversion.
        If value Is Nothing OrElse IsDBNull(value) OrElse value.ToString() = "" Then Return 0
        Return CInt(value)
    End Function

    Public Function NBool(ByVal value As Object) As Boolean
        If value Is Nothing OrElse IsDBNull(value) OrElse value.ToString() = "" Then Return False
        Return CBool(value)
    End Function

    Public Function NDec(ByVal value As Object) As Decimal
        If value Is Nothing OrElse IsDBNull(value) OrElse value.ToString() = "" Then Return 0D
        Return CDec(value)
    End Function

End Module
