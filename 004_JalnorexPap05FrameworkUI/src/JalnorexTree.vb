' Extends UltraTree with a single-item context menu that starts item help, and routes mouse input
' to HelpController while help mode is on. The menu is built in the constructor and enabled on
' each popup only when the hosting form is a FormBase. Choosing it switches that form into help
' mode and shows help for the tree. While help mode is active, a mouse press shows help in place
' of the base handling, and clicks are ignored.
Imports System.ComponentModel.Design
Imports Infragistics.Win.UltraWinTree

Public Class JalnorexTree
    Inherits UltraTree

    ''' <summary>
    ''' コンストラクタ。メニューを追加します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        EditContextMenu()
    End Sub

    ''' <summary>
    ''' コンテキストメニューを作成します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditContextMenu()
        ' Built once per instance and assigned to ContextMenu, so every popup reuses the same menu
        ' item.
        myContext = New ContextMenu()
        HelpMenu = New MenuItem("項目ヘルプ")

        ' メニューを追加
        myContext.MenuItems.Add(HelpMenu)
        Me.ContextMenu = myContext
    End Sub


    Private WithEvents myContext As ContextMenu
    Private WithEvents HelpMenu As MenuItem

    '-------------------------------------------------------------------------------
    ' @brief コンテキストメニュー表示時の処理
    ' @param sender イベント発生元オブジェクト
    ' @param e パラメータ
    '-------------------------------------------------------------------------------
    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As EventArgs) Handles myContext.Popup

        ' Enabled only under a FormBase; HelpMenu_Click casts the form to FormBase and relies on
        ' this check, because a disabled item cannot be clicked.
        If TypeOf Me.FindForm() Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub

    '-------------------------------------------------------------------------------
    ' @brief メニュークリック時の処理
    ' @param sender イベント発生元オブジェクト
    ' @param e パラメータ
    '-------------------------------------------------------------------------------
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenu.Click
        ' Help mode is switched on for the hosting form before asking for help on the tree.
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))
        HelpController.Instance.ShowItemHelp(Me)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' While help mode is active, a mouse press shows help for the tree, and the base handling
        ' is skipped.
        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If HelpController.Instance.IsItemHelp Then
            ' Clicks are dropped in help mode so the base click handling does not run.
            Exit Sub
        End If
        MyBase.OnClick(e)
    End Sub

End Class
