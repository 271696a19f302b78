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

    ''' <summary>作られている間 (Load を含む) か</summary>
    Private m_Creating As Boolean

    Protected Overrides Sub OnCreateControl()
        m_Creating = True
        Try
            MyBase.OnCreateControl()
        Finally
            m_Creating = False
        End Try
    End Sub

    ''' <summary>
    ''' Mono は作り終わり (Load の後) に、まだ既定のままの位置をもう一度 Move で知らせます。FormBase がそれを前回の位置として
    ''' 覚えると、SideMenuController.OpenSideMenu はこの画面をトップメニューの横へ置きません。Windows と同じく、作られている間の
    ''' 移動は覚える位置に数えません。
    ''' </summary>
    Protected Overrides Sub OnMove(ByVal e As EventArgs)
        If Not m_Creating Then
            MyBase.OnMove(e)
        End If
    End Sub

End Class
