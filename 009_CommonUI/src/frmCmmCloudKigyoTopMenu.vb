''' <summary>
''' e-PAPクラウドで会社グループ (GroupKbn "1") にログインしたときのトップメニュー。トップメニューと同じボタンを持ちます。
''' </summary>
Public Class frmCmmCloudKigyoTopMenu
    Inherits frmCmmTopMenu

    ''' <summary>
    ''' Only Name and Text change; buttons and behaviour come from frmCmmTopMenu.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Name = "frmCmmCloudKigyoTopMenu"
        Me.Text = "e-PAPクラウド トップメニュー"
    End Sub

End Class
