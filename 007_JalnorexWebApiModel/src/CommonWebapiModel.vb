Imports System.Collections.Generic

Namespace Jalnorex.EpapCloud.CommonWebapi.Model

    ''' <summary>
    ''' 法人番号検索の結果。ReturnCode は "00" 該当あり、"20" 該当なし、"99" エラー (ReturnMessage)。
    ''' AllCount は全件数で、CorporateNumbers はそのうち返された分です。
    ''' </summary>
    Public Class CorporateNumberListModel

        ''' <summary>
        ''' One search hit; its string properties start as "", so a new entry has no Nothing fields.
        ''' </summary>
        Public Class CorporateNumber
            Public Property CorporateNumber As String = ""
            Public Property Name As String = ""
            Public Property Address As String = ""
            Public Property AddressOutside As String = ""
        End Class

        Public Property ReturnCode As String = ""
        Public Property ReturnMessage As String = ""
        Public Property AllCount As Integer
        ''' <summary>
        ''' Created with As New, so a model whose list is never assigned has an empty list rather
        ''' than Nothing.
        ''' </summary>
        Public Property CorporateNumbers As New List(Of CorporateNumber)
    End Class

End Namespace
