''' <summary>サブシステムパスワード設定 (給与・年末調整メニューの F3 で開くダイアログ)。</summary>
Public Class frmCmmSubsystemPasswordSetti
    Inherits FormBase

    Public Sub New()
        MyBase.New()
        ' Name and Text are set after MyBase.New, so they replace whatever the FormBase
        ' constructor set.
        Me.Name = "frmCmmSubsystemPasswordSetti"
        Me.Text = "サブシステムパスワード設定"
    End Sub

End Class
