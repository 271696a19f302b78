''' <summary>顧問先基本情報 (法人)。ヘッダーの顧問先情報ボタンで開くダイアログ。</summary>
Public Class frmCmmKomonsakiInfo
    Inherits FormBase

    Public Sub New()
        MyBase.New()
        ' Name and Text follow MyBase.New, so the FormBase constructor cannot overwrite them.
        Me.Name = "frmCmmKomonsakiInfo"
        Me.Text = "顧問先基本情報"
    End Sub

End Class
