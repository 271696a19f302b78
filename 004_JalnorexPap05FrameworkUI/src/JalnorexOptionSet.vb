''' <summary>
''' ラジオグループボタンクラス
''' </summary>
''' <remarks>
''' JalnorexOptionSetは通常のOptionSetに「Enterキー押下で次の項目にフォーカス移動」といった機能を追加
''' したUltraOptionSetのサブクラスです。
''' 通常使う場合、Formのコントロールとしてフォームデザイナ上で配置して下さい。
''' </remarks>
Public Class JalnorexOptionSet
    Inherits Infragistics.Win.UltraWinEditors.UltraOptionSet
    Implements IJalnorexHelpControl

    ''' <summary>
    ''' Cursor saved by SetHelpCursor and written back by ClearHelpCursor.
    ''' </summary>
    Private holdCursor As Cursor

    ''' <summary>
    ''' Control whose item help is shown in place of this one; when it is Nothing, help is shown for
    ''' this option set.
    ''' </summary>
    Private m_HelpControl As Control

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        ' Matches the Arrow DefaultValue declared on the Cursor override, so the designer treats
        ' Arrow as unchanged.
        Me.Cursor = Cursors.Arrow
        EditContextMenu()
    End Sub

    ''' <summary>
    ''' コンテキストメニュー項目の生成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditContextMenu()
        ' Builds a context menu with a single item-help entry; its Popup and Click events are
        ' wired through the WithEvents fields below.
        Me.myContext = New System.Windows.Forms.ContextMenu
        Me.HelpMenu = New System.Windows.Forms.MenuItem("項目ヘルプ")

        Me.myContext.MenuItems.Add(Me.HelpMenu)
        Me.ContextMenu = Me.myContext
    End Sub

    ''' <summary>
    ''' ヘルプのHelpMenu_Click処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' Puts the owning form into item-help mode first, then shows help at once for the linked
        ' control or, failing that, for this control.
        HelpController.Instance.SetItemHelpMode(Me.FindForm())
        If m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub

    ''' <summary>
    ''' マウスダウンイベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode, a mouse down shows help and the base handler is skipped, so the
        ' option set does no normal mouse processing.
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    ''' <summary>
    ''' クリックイベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Clicks are swallowed during item-help mode so that no Click handlers fire while help is
        ' being picked.
        If HelpController.Instance.IsItemHelp Then
        Else
            MyBase.OnClick(e)
        End If
    End Sub

    ''' <summary>
    ''' コンテキストメニュー状態変更時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mycontext_popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myContext.Popup
        '現在のコントロールがフォームベース派生の場合は「項目ヘルプ」をEnabledにする
        If TypeOf Me.FindForm() Is FormBase Then
            ' The menu item is only enabled when the containing form derives from FormBase; on any
            ' other form it is disabled.
            Me.HelpMenu.Enabled = True
        Else
            Me.HelpMenu.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' WithEvents is required for the Handles clauses on mycontext_popup and HelpMenu_Click.
    ''' </summary>
    Private WithEvents myContext As System.Windows.Forms.ContextMenu
    Private WithEvents HelpMenu As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' KeyDownイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub JalnorexOptionSet_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim myform As Form = Me.FindForm
            ' Only a plain Shift modifier moves backward; with no modifier, or another combination
            ' such as Ctrl+Shift, focus moves forward.
            Dim foward As Boolean = Not (e.Modifiers = Keys.Shift)
            ' Moves only among tab-stop controls, includes nested children and wraps around at
            ' either end of the form.
            myform.SelectNextControl(Me, foward, True, True, True)
            ' Marked handled so the Enter key gets no further processing after focus has moved.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Overridden only to attach the Arrow default that the constructor sets; get and set pass
    ''' straight through to the base.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.Cursor), "Arrow")> _
    Public Overrides Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal value As Cursor)
            MyBase.Cursor = value
        End Set
    End Property

#Region " IJalnorexHelpControl の実装 "
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    ''' <summary>
    ''' The current cursor is saved and replaced with Help only when item-help mode is off; in
    ''' item-help mode nothing changes.
    ''' </summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp Then
            ' 項目ヘルプ
        Else
            ' 全体ヘルプ
            holdCursor = Me.Cursor
            Me.Cursor = Cursors.Help
        End If
    End Sub

    ''' <summary>
    ''' Writes holdCursor back only while item-help mode is on; when it is off, the cursor is left
    ''' as it is.
    ''' </summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If Not HelpController.Instance.IsItemHelp Then
        Else
            MyBase.Cursor = holdCursor
        End If
    End Sub
#End Region

End Class
