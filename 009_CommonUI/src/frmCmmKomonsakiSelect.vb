Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

''' <summary>
''' 顧問先選択。ヘッダーの顧問先切替で開き、事務所の顧問先一覧から選んだ顧問先を呼び出し元の画面の UserContext に書き込みます。
''' </summary>
Public Class frmCmmKomonsakiSelect
    Inherits KomonsakiSelectBase

    ''' <summary>顧問先を切り替える画面</summary>
    Private ReadOnly callerForm As FormBase

    Public Sub New(ByVal parentForm As Form)
        MyBase.New()
        ' TryCast yields Nothing when the parent is not a FormBase, and then closing writes
        ' nothing back.
        callerForm = TryCast(parentForm, FormBase)
        Me.Name = "frmCmmKomonsakiSelect"
        Me.Text = "顧問先選択"
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Not Me.DesignMode Then
            ' The selection mode follows the Komonsaki setting currently in UserContext.
            IsMultiSelectMode = UserContext.Komonsaki.MultiSelect
            ' The client list is fetched again on each load through the gateway.
            KomonsakiDataset = New FwkKomonsakiUtilLogicGW().GetKomonsakiList(UserContext)
            With KomonsakiDataset.Tables("KomonsakiList")
                ' 一覧の列 0 はコード、列 1 は顧問先名です。
                .Columns("KomonsakiID").SetOrdinal(0)
                .Columns("KomonsakiName").SetOrdinal(1)
                KomonsakiDataview = .DefaultView
            End With
        End If
        MyBase.OnLoad(e)
        ' 基底の Load（DataShowHeadings = False）の後に結び付け、設計時の列見出しを残します。
        If Not Me.DesignMode Then shtKomonsakiList.DataSource = KomonsakiDataview
    End Sub

    Private Sub frmCmmKomonsakiSelect_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Writes back only on OK with at least one selection, and only the first selection (index
        ' 0), even in multi-select mode.
        If Me.DialogResult = DialogResult.OK AndAlso callerForm IsNot Nothing AndAlso KomonsakiSelectCollection IsNot Nothing AndAlso KomonsakiSelectCollection.Count > 0 Then
            callerForm.UserContext.Komonsaki = KomonsakiSelectCollection.GetKomonsakiSelectData(0).Komonsaki
        End If
    End Sub

End Class
