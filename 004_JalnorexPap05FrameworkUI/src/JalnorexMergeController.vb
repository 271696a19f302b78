' Lays out a hierarchy column in an ElTabelle sheet: each row's display text is placed at an
' offset of m_MaxCols minus the level in its level column, and is shown across merged cells. The
' caller fills the Friend fields and can validate them with paramErrCheck. It then calls
' SetCellMergeAll to widen the sheet and lay out every row, and SetCellMerge to lay out only the
' active row. All of these read the same fields, and SetCellMerge assumes the extra columns from
' SetCellMergeAll exist.
Imports Jalnorex.Pap05.Framework.Library
Imports GrapeCity.Win.ElTabelle

Public Class JalnorexMergeController
    Friend m_LevelCol As Integer
    Friend m_DispCol As Integer
    Friend m_MaxCols As Integer
    Friend m_MergeCells As Integer
    Friend m_DispSheet As JalnorexMergeSheet
    ''8-1. クラスまたはスーパークラスのNewメソッド内で宣言する
    Public Sub New()


    End Sub
    ''8-2. 宣言したインスタンス変数をプライベートメソッドで制御する
    Friend Sub SetCellMergeAll()
        Dim width As Integer
        Dim setIndex As Integer
        Dim mLevel As Integer
        Dim nowRow As Integer
        Try
            If m_MaxCols > 0 Then
                ' Inserts 2*m_MaxCols-1 columns after the display column, giving a span of
                ' 2*m_MaxCols columns. That fits the largest offset m_MaxCols plus m_MergeCells-1,
                ' because paramErrCheck keeps m_MergeCells at or below m_MaxCols.
                m_DispSheet.InsertColumn(m_DispCol + 1, (m_MaxCols * 2) - 1, False)
                ' the controller's cell table follows the new column count
                m_DispSheet.Controller.InitCell()
            End If

            ' Each new column copies the display column's width.
            width = m_DispSheet.Columns(m_DispCol).Width
            For setIndex = m_DispCol + 1 To m_DispCol + m_MaxCols * 2 - 1
                m_DispSheet.Columns(setIndex).Width = width
            Next
            For nowRow = 0 To m_DispSheet.MaxRows - 1


                Dim mergePos As Integer = 0
                Dim cell1 As GrapeCity.Win.ElTabelle.Cell
                cell1 = m_DispSheet(m_LevelCol, nowRow)
                If IsNumeric(cell1.Text) Then

                    mergePos = CInt(m_DispSheet(m_LevelCol, nowRow).Text)
                Else
                    mergePos = 0
                End If

                If m_MaxCols < mergePos Then
                    mergePos = m_MaxCols
                End If
                ' Example with m_DispCol 2, m_MaxCols 3 and m_MergeCells 3: level 1 gives offset
                ' 2, so the text moves from column 2 to column 4, columns 4 to 6 are merged, and
                ' columns 2, 3, 5, 6 and 7 are disabled. A level of 3 or more gives offset 0, and
                ' the text stays in column 2.
                mergePos = CInt(m_MaxCols - mergePos)
                If 0 < mergePos Then
                    m_DispSheet(mergePos + m_DispCol, nowRow).Text = m_DispSheet(m_DispCol, nowRow).Text
                    m_DispSheet(m_DispCol, nowRow).Text = Nothing
                End If

                m_DispSheet.Merge(New GrapeCity.Win.ElTabelle.Range(mergePos + m_DispCol, nowRow, (mergePos + m_DispCol + m_MergeCells - 1), nowRow, RangeStyle.Cells))
                For columnIndex As Integer = 0 To m_MaxCols * 2 - 1
                    If columnIndex <> mergePos Then
                        m_DispSheet(m_DispCol + columnIndex, nowRow).Enabled = False
                    End If
                Next

            Next
            ' One header cell spans the whole display range.
            m_DispSheet.ColumnHeaders.Merge(New GrapeCity.Win.ElTabelle.Range(m_DispCol, 0, m_DispCol + m_MaxCols * 2 - 1, 0, RangeStyle.Cells))

        Catch ex As Exception
            ' Any failure is rethrown as Pap05ArgumentException with a fixed message; the caught
            ' exception is not passed on.
            Throw New Pap05ArgumentException("例外エラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Places the active row as SetCellMergeAll does. It first unmerges the row and collects its
    ''' text with GetCellData, so the text is found wherever the previous level put it.
    ''' </summary>
    Friend Sub SetCellMerge()
        Dim mergePos As Integer
        Dim nowRow As Integer = m_DispSheet.ActivePosition.Row
        Dim nowMergeData As String
        mergePos = 0
        ' As in SetCellMergeAll, a non-numeric level counts as 0.
        If IsNumeric(m_DispSheet(m_LevelCol, nowRow).Text) Then mergePos = CInt(m_DispSheet(m_LevelCol, nowRow).Text)
        If m_MaxCols < mergePos Then
            mergePos = m_MaxCols
        End If
        mergePos = CInt(m_MaxCols - mergePos)
        m_DispSheet.UnMerge(New GrapeCity.Win.ElTabelle.Range(0 + m_DispCol, nowRow, m_DispCol + m_MaxCols * 2 - 1, nowRow, RangeStyle.Cells))
        For columnIndex As Integer = 0 To m_MaxCols
            m_DispSheet(m_DispCol + columnIndex, nowRow).Enabled = True
        Next
        nowMergeData = GetCellData(nowRow)
        For columnIndex As Integer = m_DispCol To m_DispCol + m_MaxCols
            m_DispSheet(columnIndex, nowRow).Text = Nothing

        Next

        m_DispSheet(mergePos + m_DispCol, nowRow).Text = nowMergeData
        m_DispSheet.Merge(New GrapeCity.Win.ElTabelle.Range(mergePos + m_DispCol, nowRow, (mergePos + m_DispCol + m_MergeCells - 1), nowRow, RangeStyle.Cells))
        For columnIndex As Integer = 0 To m_MaxCols * 2 - 1
            If columnIndex <> mergePos Then
                m_DispSheet(m_DispCol + columnIndex, nowRow).Enabled = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns True when the settings are unusable and False when they are usable. Usable means the
    ''' sheet is set, both columns lie inside it, m_MaxCols is positive, and m_MergeCells is between
    ''' 1 and m_MaxCols.
    ''' </summary>
    Friend Function paramErrCheck() As Boolean
        If m_DispSheet Is Nothing Then
            Return True
        End If

        If m_LevelCol < 0 Or m_DispSheet.MaxColumns <= m_LevelCol Then
            Return True
        End If

        If m_DispCol < 0 Or m_DispSheet.MaxColumns <= m_DispCol Then
            Return True
        End If

        If m_MaxCols <= 0 Then
            Return True
        End If

        If m_MergeCells <= 0 Or m_MaxCols < m_MergeCells Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Concatenates the text of columns m_DispCol through m_DispCol+m_MaxCols, the range where any
    ''' offset can leave the text; cleared cells add nothing.
    ''' </summary>
    Friend Function GetCellData(ByVal nowRow As Integer) As String

        Dim outString As New System.Text.StringBuilder
        For columnCount As Integer = m_DispCol To m_DispCol + m_MaxCols
            outString.Append(m_DispSheet(columnCount, nowRow).Text)
        Next
        Return outString.ToString
    End Function

End Class
