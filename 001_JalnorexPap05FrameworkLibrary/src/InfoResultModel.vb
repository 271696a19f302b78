Imports System.Collections.Generic

''' <summary>
''' 重要なお知らせ API (CloudUtil.GetJuyoInfoList) の結果
''' </summary>
Public Class InfoResultModel
    Public Property ReturnCode As String = ""
    Public Property ReturnMessage As String = ""
    Public Property JuyoInfoList As New List(Of JuyoInfoItem)
End Class

''' <summary>重要なお知らせ 1 件</summary>
Public Class JuyoInfoItem
    ''' <summary>公開開始日</summary>
    Public Property PublicDateFrom As Date
    ''' <summary>システム障害のお知らせなら True</summary>
    Public Property ShogaiKbn As Boolean
End Class
