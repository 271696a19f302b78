''' <summary>届出フォーム連携 (ヘッダーとWebメニューの届出ボタンで開く画面)。</summary>
Public Class frmCmmTodokedeRenkei
    Inherits FormBase

    Public Sub New()
        MyBase.New()
        ' Set after MyBase.New, so these values win over any defaults from FormBase.
        Me.Name = "frmCmmTodokedeRenkei"
        Me.Text = "届出フォーム"
    End Sub

End Class
