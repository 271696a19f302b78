' UltraScrollBar that takes part in item help. While HelpController is in item-help mode, a press
' shows help for the linked control or for the scroll bar itself, and neither the press nor the
' click reaches the scroll bar. SetHelpCursor saves the current cursor before showing the Help
' cursor, and ClearHelpCursor puts it back.
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinScrollBar

Public Class JalnorexScrollBar
    Inherits UltraScrollBar
    Implements IJalnorexHelpControl
    Private holdCursor As Cursor
    Private m_HelpControl As Control
    ''' <summary>
    ''' The default matches the Arrow cursor set in the constructor, so the designer does not
    ''' serialize it.
    ''' </summary>
    <DefaultValue(GetType(Cursor), "Arrow")> _
    Public Overrides Property Cursor() As System.Windows.Forms.Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            MyBase.Cursor = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Cursor = Cursors.Arrow
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        If HelpController.Instance.IsItemHelp Then Return
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) _
    Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control _
    Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp Then Return
        ' Saved so that ClearHelpCursor can restore it. This runs only when item help is not yet
        ' on.
        holdCursor = Cursor
        Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If
        ' Runs only in item-help mode and restores whatever SetHelpCursor saved.
        Me.Cursor = holdCursor
    End Sub
End Class
