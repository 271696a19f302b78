Imports System.Data
Imports System.Text

' UI の SizeChangeController は "Imports CsvLoader = Framework.Library.CSV" と書いています。
' Imports の名前はルート名前空間からではなくグローバルから解決されるので、この名前空間はグローバルに置きます。
Namespace Global.Framework.Library.CSV

    ''' <summary>CSV の書式: 区切り文字と文字コード (既定は "," と Shift_JIS)</summary>
    Public Class CsvFormat
        ''' <summary>
        ''' These defaults apply whenever a caller only sets the delimiter or only the encoding.
        ''' </summary>
        Public Property Delimiter As String = ","
        Public Property Encoding As Encoding = Encoding.GetEncoding("Shift_JIS")
    End Class

    ''' <summary>LoadCsv の結果。Result が False のとき CsvData は Nothing です。</summary>
    Public Class CsvLoadResultData
        Public Property Result As Boolean
        Public Property CsvData As DataTable
    End Class

    Public Class CsvUtility

        ''' <summary>
        ''' CSV を文字列の列からなる DataTable に読み込みます。hasHeader なら 1 行目を列名にし、
        ''' そうでなければ列名は Column1, Column2 ... です。"..." で囲んだ項目と "" のエスケープを扱います。
        ''' ファイルがないときや読めないときは Result が False です。
        ''' </summary>
        Public Function LoadCsv(ByVal path As String, ByVal hasHeader As Boolean, ByVal format As CsvFormat) As CsvLoadResultData
            ' Result starts as False with CsvData Nothing. Both are set only after the whole file
            ' has been parsed.
            Dim result As New CsvLoadResultData
            If Not IO.File.Exists(path) Then Return result
            Try
                Dim table As New DataTable
                ' TextFieldParser handles quoted fields, delimiters inside quotes, and doubled
                ' quotes as escapes.
                Using parser As New FileIO.TextFieldParser(path, format.Encoding)
                    parser.SetDelimiters(format.Delimiter)
                    parser.HasFieldsEnclosedInQuotes = True
                    ' Trimming is turned off, so leading and trailing spaces stay part of field
                    ' values.
                    parser.TrimWhiteSpace = False
                    Dim first As Boolean = True
                    While Not parser.EndOfData
                        Dim fields As String() = parser.ReadFields()
                        If fields Is Nothing Then Continue While
                        ' Columns are added on demand whenever a line has more fields than the
                        ' table has columns. For example, header "a,b" followed by row "1,2,3"
                        ' adds a third column named "Column3", using its 1-based position.
                        For i As Integer = table.Columns.Count To fields.Length - 1
                            table.Columns.Add(If(first AndAlso hasHeader, fields(i), "Column" & (i + 1).ToString()), GetType(String))
                        Next
                        ' With hasHeader, the first line only names columns and is never added as
                        ' a data row.
                        If Not (first AndAlso hasHeader) Then
                            Dim row As DataRow = table.NewRow()
                            For i As Integer = 0 To table.Columns.Count - 1
                                ' Rows shorter than the widest line so far are padded with empty
                                ' strings.
                                row(i) = If(i < fields.Length, fields(i), String.Empty)
                            Next
                            table.Rows.Add(row)
                        End If
                        first = False
                    End While
                End Using
                result.CsvData = table
                result.Result = True
            Catch ex As Exception
                ' Malformed quoting, duplicate header names and I/O errors all end up here. They
                ' are logged, and the result stays False with no table.
                Jalnorex.Pap05.Framework.Library.Logger.Instance.WriteLine(Jalnorex.Pap05.Framework.Library.LogLevel.Error, ex.ToString())
            End Try
            Return result
        End Function

    End Class

End Namespace
