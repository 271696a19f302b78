' Drop-down button that plugs into the framework's item-help mode and can turn the Enter key into
' focus navigation. A right-click menu offers one help item, enabled only on a FormBase host.
' Choosing it switches HelpController into item-help mode for that form and shows help. While that
' mode is on, OnClick shows help for the linked help control, or for the button when none is
' linked, instead of raising Click. SetHelpCursor and ClearHelpCursor save and restore the cursor
' based on the controller's IsItemHelp flag, so when they are called relative to the mode matters.
Imports System
Imports System.Windows.Forms
Imports Infragistics.Win.Misc
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("10.0.0")> _
Public Class JalnorexDownButton
    Inherits Infragistics.Win.Misc.UltraDropDownButton
    Implements IJalnorexHelpControl

#Region "変数"

    ''' <summary>
    ''' Set by SetHelpCursor and written back by ClearHelpCursor; it holds the cursor that was
    ''' active before the help cursor replaced it.
    ''' </summary>
    Private holdCursor As Cursor ' Help開始時にCursorを待避する場所
    ''' <summary>
    ''' Optional target for help display; when Nothing, the button shows help for itself.
    ''' </summary>
    Private m_HelpControl As Control

    Private WithEvents myContext As ContextMenu
    Private WithEvents HelpMenu As MenuItem

    ''' <summary>
    ''' True by default, so Enter and Shift+Enter move focus unless a form turns this off.
    ''' </summary>
    Private m_ExecuteEnterClick As Boolean = True

#End Region

#Region "プロパティ"
    <System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.DefaultValueAttribute(True), _
    System.ComponentModel.Description("Enterでフォーカス移動する場合はTrue、移動しない場合はFalse")> _
    Public Property ExecuteEnterClick() As Boolean
        Get
            Return m_ExecuteEnterClick
        End Get
        Set(ByVal Value As Boolean)
            m_ExecuteEnterClick = Value
        End Set
    End Property

    ''' <summary>
    ''' Overridden only to attach the Arrow default, which matches the constructor, so the designer
    ''' does not write an unchanged cursor into form code.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(GetType(Cursor), "Arrow")> _
    Overrides Property Cursor() As System.Windows.Forms.Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            MyBase.Cursor = Value
        End Set
    End Property
#End Region

#Region "コンストラクタ"
    Public Sub New()

        '-------------------------------------------------
        ' デフォルトコンストラクタ
        '-------------------------------------------------

        '<備考>
        '  なし

        MyBase.Cursor = Cursors.Arrow

        EditContextMenu()
    End Sub
#End Region

    ''' <summary>
    ''' Builds a new context menu holding the single help item; WithEvents on both fields connects
    ''' the Popup and Click handlers below.
    ''' </summary>
    Private Sub EditContextMenu()
        myContext = New ContextMenu()
        HelpMenu = New MenuItem("項目ヘルプ")
        myContext.MenuItems.Add(HelpMenu)
        Me.ContextMenu = myContext
    End Sub

    Private Sub mycontext_popup( _
   ByVal sender As Object, _
   ByVal e As EventArgs) Handles myContext.Popup

        ' The help item is enabled only when the host form is a FormBase, because HelpMenu_Click
        ' casts the form to that type.
        If TypeOf Me.FindForm Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False

        End If


    End Sub

    Private Sub HelpMenu_Click( _
    ByVal sender As Object, _
    ByVal e As EventArgs) Handles HelpMenu.Click


        ' Item-help mode is entered first, so this ShowItemHelp call and later clicks through
        ' OnClick run in help mode.
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))

        If m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If

    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' In item-help mode the base OnClick is skipped, so Click handlers do not fire and the
        ' click only shows help.
        If HelpController.Instance.IsItemHelp Then

            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If

        Else
            MyBase.OnClick(e)
        End If

    End Sub

#Region "内部処理"

    ''' <summary>
    ''' キー操作を制御する
    ''' </summary>
    ''' <param name="keyData">キー情報</param>
    ''' <returns>戻り値</returns>
    ''' <remarks>なし</remarks>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean


        ' Keys values are flags, so Keys.Enter + Keys.Shift equals Shift+Enter; Ctrl+Enter or
        ' Alt+Enter go to Case Else unchanged.
        Select Case keyData
            Case Keys.Enter
                If m_ExecuteEnterClick Then
                    ' Moves to the next tab stop, including nested controls and wrapping at the
                    ' end; passing Keys.None to the base keeps Enter from doing anything further.
                    MyBase.FindForm.SelectNextControl(Me, True, True, True, True)
                    keyData = Keys.None
                    Return MyBase.ProcessDialogKey(keyData)
                Else
                    Return MyBase.ProcessDialogKey(keyData)
                End If
            Case Keys.Enter + Keys.Shift
                If m_ExecuteEnterClick Then
                    ' Same as Enter, but moves backward to the previous tab stop.
                    MyBase.FindForm.SelectNextControl(Me, False, True, True, True)
                    keyData = Keys.None
                    Return MyBase.ProcessDialogKey(keyData)
                Else
                    Return MyBase.ProcessDialogKey(keyData)
                End If
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function
#End Region

#Region "IJalnorexHelpControl メンバー"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプコントロールを設定する
    ''' </summary>
    ''' <param name="HelpControl">ヘルプコントロール(参照)</param>
    ''' <remarks>ヘルプ情報を表示するコントロールを設定する</remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl

        m_HelpControl = HelpControl


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプコントロールを取得する
    ''' </summary>
    ''' <returns>ヘルプコントロール</returns>
    ''' <remarks>ヘルプ情報を表示するコントロールを返す</remarks>
    ''' -----------------------------------------------------------------------------
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl

        Return m_HelpControl

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプモードのカーソルを設定する
    ''' </summary>
    ''' <remarks>呼び出しもとのフォームがヘルプモードであることを表すカーソルに変更する</remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor

        ' Skipped once item-help mode is active, so the saved cursor is not overwritten by the
        ' help cursor; call this before the mode starts.
        If HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If

        holdCursor = Cursor
        Cursor = Cursors.Help

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプモードのカーソルを解除する
    ''' </summary>
    ''' <remarks>ヘルプモードを解除し、元の動作になる</remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor

        ' Restores the cursor only while item-help mode is still active; once the controller has
        ' left the mode, this call does nothing.
        If HelpController.Instance.IsItemHelp = False Then
            Exit Sub
        End If

        MyBase.Cursor = holdCursor

    End Sub


#End Region

    ''' ===========================================================================
    '''　<summary>
    '''   Overrides カスタム描画時の幅の計算処理
    ''' </summary>
    ''' <param name="width">利用可能な幅</param>
    ''' ===========================================================================
    Protected Overrides Function CalculateWidthAvailable(ByVal width As Integer) As Integer

    End Function

End Class
