' Wraps a JalnorexMergeController that does the cell merging and display-text lookup, with this
' sheet as its display sheet. SetParam must run first, because it fills the controller's column
' settings and points it at this sheet; the merge and lookup methods only forward to the
' controller.
Imports Jalnorex.Pap05.Framework.Library

Public Class JalnorexMergeSheet
    Inherits JalnorexSheetEx

    ''' <summary>結合コントローラ</summary>
    Private m_MergeController As New JalnorexMergeController


    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' パラメータの設定
    ''' </summary>
    Public Sub SetParam(ByVal levelCol As Integer, ByVal dispCol As Integer, ByVal maxCols As Integer, ByVal mergeCells As Integer)

        m_MergeController.m_LevelCol = levelCol
        m_MergeController.m_DispCol = dispCol
        m_MergeController.m_MaxCols = maxCols
        m_MergeController.m_MergeCells = mergeCells
        m_MergeController.m_DispSheet = Me

        ' パラメータの設定エラーチェック
        If (m_MergeController.paramErrCheck() = True) Then
            ' Validation runs on the raw arguments, before the level column is shifted below.
            Throw New Pap05ArgumentException("パラメータの設定が不正です。")
        End If

        ' 羅列列が表示列より左にある場合、結合対象列数を加算する
        If (dispCol < levelCol) Then
            ' For example, levelCol 5, dispCol 2 and maxCols 3 store a level column of 8.
            m_MergeController.m_LevelCol += maxCols
        End If

    End Sub

    ''' <summary>
    ''' 結合
    ''' </summary>
    Public Sub SetCellMergeAll()

        m_MergeController.SetCellMergeAll()

    End  Sub

    ''' <summary>
    ''' 結合
    ''' </summary>
    Public Sub SetCellMerge()

        m_MergeController.SetCellMerge()

    End  Sub

    ''' <summary>
    ''' 表示文字列の取得
    ''' </summary>
    Public Function GetCellData(ByVal nowRow As Integer) As String

        ' Accepts rows 0 through MaxRows inclusive, read from the sheet that SetParam assigned.
        If (nowRow < 0 Or nowRow > m_MergeController.m_DispSheet.MaxRows) Then
            Throw New Pap05ArgumentException("パラメータの設定が不正です。")
        End If

        Return m_MergeController.GetCellData(nowRow)
    End function

End Class
