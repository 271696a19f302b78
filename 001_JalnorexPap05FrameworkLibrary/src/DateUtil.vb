''' <summary>
''' 和暦 (元号) と西暦の変換。元号は開始日の順に並びます。
''' </summary>
Public Class DateUtil

    ''' <summary>元号の情報</summary>
    Public Class JapaneseEraInfo
        Public Property Name As String
        Public Property Abbreviation As String
        Public Property Symbol As Char
        ''' <summary>
        ''' ToChristianEra looks eras up by this number; the table uses 1 to 5.
        ''' </summary>
        Public Property EraNumber As Integer
        Public Property StartDate As Date
    End Class

    ''' <summary>値の範囲 (Min 以上 Max 以下)</summary>
    Public Structure ValueRange
        ''' <summary>
        ''' Both ends of the range are inclusive.
        ''' </summary>
        Public Min As Integer
        Public Max As Integer
    End Structure

    ''' <summary>終わりのない元号の年の上限</summary>
    Private Const OpenEraMaxYear As Integer = 99

    ''' <summary>
    ''' The entries must stay in start-date order. ToJapaneseEra scans from the end, and LastDay
    ''' takes an era's end from the next entry. The last entry is treated as an era with no end.
    ''' </summary>
    Private Shared ReadOnly Eras As JapaneseEraInfo() = {
        New JapaneseEraInfo With {.Name = "明治", .Abbreviation = "明", .Symbol = "M"c, .EraNumber = 1, .StartDate = #9/8/1868#},
        New JapaneseEraInfo With {.Name = "大正", .Abbreviation = "大", .Symbol = "T"c, .EraNumber = 2, .StartDate = #7/30/1912#},
        New JapaneseEraInfo With {.Name = "昭和", .Abbreviation = "昭", .Symbol = "S"c, .EraNumber = 3, .StartDate = #12/25/1926#},
        New JapaneseEraInfo With {.Name = "平成", .Abbreviation = "平", .Symbol = "H"c, .EraNumber = 4, .StartDate = #1/8/1989#},
        New JapaneseEraInfo With {.Name = "令和", .Abbreviation = "令", .Symbol = "R"c, .EraNumber = 5, .StartDate = #5/1/2019#}}

    Public ReadOnly Property JapaneseEraInfoCollectionCount As Integer
        Get
            Return Eras.Length
        End Get
    End Property

    Public ReadOnly Property JapaneseEraInfoCollectionInfo(ByVal index As Integer) As JapaneseEraInfo
        Get
            ' The index is not range-checked, so an out-of-range index throws
            ' IndexOutOfRangeException.
            Return Eras(index)
        End Get
    End Property

    ''' <summary>西暦の日付を和暦にします。最初の元号より前の日付は Pap05ArgumentException です。</summary>
    Public Function ToJapaneseEra(ByVal value As Date) As JapaneseEra
        ' Scanning newest-first means the first era starting on or before the date wins. For
        ' 2019-04-30, 令和 (starting 5/1) fails, so 平成 matches: Year = 2019 - 1989 + 1 = 31, and the
        ' text is "H31.04.30".
        For i As Integer = Eras.Length - 1 To 0 Step -1
            Dim era As JapaneseEraInfo = Eras(i)
            ' Only the date part is compared, so a time of day never pushes a date into the next
            ' era.
            If value.Date >= era.StartDate Then
                Return New JapaneseEra With {.Era = era.Name, .Abbreviation = era.Abbreviation, .Symbol = era.Symbol,
                                             .Year = value.Year - era.StartDate.Year + 1, .Month = value.Month, .Day = value.Day}
            End If
        Next
        Throw New Pap05ArgumentException("和暦に変換できない日付です。")
    End Function

    ''' <summary>元号の番号と和暦の年月日から西暦の日付を返します。</summary>
    Public Function ToChristianEra(ByVal eraNumber As Integer, ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As Date
        Dim era As JapaneseEraInfo = Array.Find(Eras, Function(e) e.EraNumber = eraNumber)
        If era Is Nothing Then Throw New Pap05ArgumentException("元号の番号が正しくありません。")
        ' The era's start year counts as year 1: 平成 (4) year 31 gives 1989 + 31 - 1 = 2019. The
        ' era's end is not checked, so 平成 40 gives 2028. An invalid month or day throws from the
        ' Date constructor.
        Return New Date(era.StartDate.Year + year - 1, month, day)
    End Function

    ''' <summary>元号 (名前) の年の範囲</summary>
    Public Function GetYearRange(ByVal eraName As String) As ValueRange
        Dim i As Integer = IndexOf(eraName)
        ' A closed era's last year comes from the day before the next era starts. 昭和 ends on
        ' 1989-01-07, giving 1989 - 1926 + 1 = 64. The current era is capped at 99.
        Return New ValueRange With {.Min = 1, .Max = If(i = Eras.Length - 1, OpenEraMaxYear, LastDay(i).Year - Eras(i).StartDate.Year + 1)}
    End Function

    ''' <summary>元号 (名前) の year 年の月の範囲</summary>
    Public Function GetMonthRange(ByVal eraName As String, ByVal year As Integer) As ValueRange
        Dim i As Integer = IndexOf(eraName)
        ' Converts the era year into the Gregorian year the bounds are compared with.
        Dim y As Integer = Eras(i).StartDate.Year + year - 1
        Dim range As New ValueRange With {.Min = 1, .Max = 12}
        ' An era's first year starts at its start month, so 令和 1 allows months from 5.
        If y = Eras(i).StartDate.Year Then range.Min = Eras(i).StartDate.Month
        ' The last year of a closed era stops at the month of its last day, so 平成 31 allows months
        ' up to 4.
        If i < Eras.Length - 1 AndAlso y = LastDay(i).Year Then range.Max = LastDay(i).Month
        Return range
    End Function

    ''' <summary>元号 (名前) の year 年 month 月の日の範囲</summary>
    Public Function GetDayRange(ByVal eraName As String, ByVal year As Integer, ByVal month As Integer) As ValueRange
        Dim i As Integer = IndexOf(eraName)
        Dim y As Integer = Eras(i).StartDate.Year + year - 1
        ' DaysInMonth accounts for leap years. A month outside 1 to 12 throws.
        Dim range As New ValueRange With {.Min = 1, .Max = Date.DaysInMonth(y, month)}
        ' The start month of the first year begins on the era's start day, so 昭和 1, month 12
        ' starts at 25.
        If y = Eras(i).StartDate.Year AndAlso month = Eras(i).StartDate.Month Then range.Min = Eras(i).StartDate.Day
        ' The final month of a closed era ends on its last day, so 昭和 64, month 1 ends at 7.
        If i < Eras.Length - 1 AndAlso y = LastDay(i).Year AndAlso month = LastDay(i).Month Then range.Max = LastDay(i).Day
        Return range
    End Function

    Private Shared Function IndexOf(ByVal eraName As String) As Integer
        ' Only the full era name matches; abbreviations and symbols are rejected.
        Dim i As Integer = Array.FindIndex(Eras, Function(e) e.Name = eraName)
        If i < 0 Then Throw New Pap05ArgumentException("元号が正しくありません。")
        Return i
    End Function

    ''' <summary>i 番目の元号の最後の日 (次の元号の開始日の前日)</summary>
    Private Shared Function LastDay(ByVal i As Integer) As Date
        ' This is valid only for eras that have a successor. Callers check for the last index
        ' before calling it.
        Return Eras(i + 1).StartDate.AddDays(-1)
    End Function

End Class

''' <summary>和暦の日付。Text は "H18.03.31" の形です。</summary>
Public Class JapaneseEra
    Public Property Era As String
    Public Property Abbreviation As String
    Public Property Symbol As Char
    Public Property Year As Integer
    Public Property Month As Integer
    Public Property Day As Integer

    Public ReadOnly Property Text As String
        Get
            ' Year, month and day are zero-padded to two digits. Years of 100 or more print in
            ' full.
            Return String.Format("{0}{1:00}.{2:00}.{3:00}", Symbol, Year, Month, Day)
        End Get
    End Property
End Class
