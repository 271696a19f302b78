''' <summary>顧問先基本情報 (個人)。ヘッダーの顧問先情報ボタンで開くダイアログ。</summary>
Public Class frmCmmKomonsakiInfoKojin
    Inherits FormBase

    Public Sub New()
        MyBase.New()
        ' Text matches the title of frmCmmKomonsakiInfo; only Name tells the two forms apart.
        Me.Name = "frmCmmKomonsakiInfoKojin"
        Me.Text = "顧問先基本情報"
    End Sub

End Class
