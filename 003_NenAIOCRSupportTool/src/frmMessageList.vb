''' <summary>
''' Shows the folder-creation failures passed in errList as one block of text: a fixed heading, then
''' a client, employee and cause section for each entry. errList must be set before the form loads.
''' </summary>
Public Class frmMessageList
    Property errList As List(Of ScanSnapCommonUtil.strcErrList)

    Private Sub frmMessageList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim preMessage As String = "以下の社員についてフォルダの作成に失敗しました。" & vbNewLine
        ' An empty list leaves only the heading.
        For Each err As ScanSnapCommonUtil.strcErrList In Me.errList
            preMessage = preMessage & vbNewLine _
                & "《顧問先》" & vbNewLine _
                & "　No：" & err.komonsakiID & "  名称：" & err.komonsakiName & vbNewLine _
                & "《社員》" & vbNewLine _
                & "　コード：" & err.shainCode & "  名称：" & err.shainName & vbNewLine _
                & "《原因》" & vbNewLine _
                & "　" & err.exError & vbNewLine & vbNewLine
        Next
        Me.txtMessage.Text = preMessage
    End Sub

    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub
End Class
