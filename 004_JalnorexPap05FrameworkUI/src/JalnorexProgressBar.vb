' Adds the shared item-help behaviour to the Infragistics progress bar. While HelpController
' reports item-help mode, clicks are swallowed and a mouse down shows help for the linked help
' control or, if none is linked, the bar itself. SetHelpControl records which control's help
' should appear. SetHelpCursor and ClearHelpCursor swap the cursor to Help and back through
' holdCursor.
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinProgressBar


''' <summary>
'''プログレスバークラス
''' </summary>
''' <remarks>
''' </remarks>
Public Class JalnorexProgressBar
    Inherits UltraProgressBar
    Implements IJalnorexHelpControl

#Region "メンバー変数定義"

    ''' <summary>ヘルプコントロール変数</summary>
    Private m_HelpControl As Control, holdCursor As Cursor

    Sub New()
        ' Starts as Arrow so that the value agrees with the DefaultValue declared on the Cursor
        ' override.
        Cursor = Cursors.Arrow
    End Sub
#End Region


#Region "イベントオーバーライド"

    ''' <summary>
    ''' マウスクリックイベントオーバーライド
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Ignores clicks during item-help mode so that no Click handlers run while the user is
        ' picking an item.
        If HelpController.Instance.IsItemHelp Then
        Else
            MyBase.OnClick(e)
        End If
    End Sub

    ''' <summary>
    ''' マウスダウンイベントオーバーライド
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode the mouse down shows help and never reaches the base, so the bar gets
        ' no normal mouse handling.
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
#End Region

#Region "プロパティオーバーライド"

    ''' <summary>
    ''' カーソルの種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(System.Windows.Forms.Cursor), "Arrow")> _
    Public Overrides Property Cursor() As System.Windows.Forms.Cursor
        Get
            ' Passes straight through to the base; the override exists to carry the Arrow
            ' DefaultValue for the designer.
            Return MyBase.Cursor
        End Get
        Set(ByVal value As System.Windows.Forms.Cursor)
            MyBase.Cursor = value
        End Set
    End Property

#End Region


#Region " IJalnorexHelpControl の実装 "
    ''' <summary>
    ''' Passing Nothing clears the link, so later help requests show this bar's own help.
    ''' </summary>
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    ''' <summary>
    ''' When item-help mode is off, the current cursor is saved and Help is shown; in item-help mode
    ''' the cursor is left unchanged.
    ''' </summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp Then
            ' 項目ヘルプ
        Else
            ' 全体ヘルプ
            holdCursor = Cursor
            Cursor = Cursors.Help
        End If
    End Sub

    ''' <summary>
    ''' Puts back the cursor saved by SetHelpCursor, but only when item-help mode is on; it writes
    ''' to the base property directly.
    ''' </summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If Not HelpController.Instance.IsItemHelp Then
        Else
            MyBase.Cursor = holdCursor
        End If
    End Sub
#End Region
End Class
