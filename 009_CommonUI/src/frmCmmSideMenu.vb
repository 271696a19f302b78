''' <summary>
''' トップメニューの横に開くサイドメニュー。SideMenuController が開き、ラウンジ検索を OpenLoungeSearch で呼びます。
''' </summary>
Public Class frmCmmSideMenu
    Inherits FormBase

    Public Sub New()
        MyBase.New()
        Me.Name = "frmCmmSideMenu"
        Me.Text = "サイドメニュー"
        Me.ClientSize = New Size(333, 696)
    End Sub

    ''' <summary>ラウンジ (e-PAPひろば) の検索ページを開きます。</summary>
    ''' <param name="userContext">ユーザ情報</param>
    ''' <param name="formID">呼び出し元の画面ID</param>
    Public Sub OpenLoungeSearch(ByVal userContext As UserContextData, ByVal formID As String)
        Call New YurikagoUtil().ShowHirobaLounge(userContext, userContext.User.UserID)
    End Sub

End Class
