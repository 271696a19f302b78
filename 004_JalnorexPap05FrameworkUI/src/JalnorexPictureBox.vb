Public Class JalnorexPictureBox
    Inherits Infragistics.Win.UltraWinEditors.UltraPictureBox
    Implements IJalnorexHelpControl

    ''' <summary>
    ''' Cursor saved by SetHelpCursor for ClearHelpCursor to put back.
    ''' </summary>
    Private holdCursor As Cursor

    ''' <summary>
    ''' When set, help requests show this control's help instead of the picture box's own.
    ''' </summary>
    Private m_HelpControl As Control

    Sub New()
        ' Matches the Arrow DefaultValue on the Cursor override below.
        Me.Cursor = Cursors.Arrow
    End Sub

    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.Cursor), "Arrow")> _
    Public Overrides Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal value As Cursor)
            MyBase.Cursor = value
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' During item-help mode the click is swallowed, so no Click handlers run.
        If HelpController.Instance.IsItemHelp Then
        Else
            MyBase.OnClick(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode a mouse down shows help for the linked control or, if none is linked,
        ' this one, and skips base handling.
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
#Region " IJalnorexHelpControl の実装 "
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Switches to the Help cursor, saving the current one first, only when item-help mode is
        ' off.
        If HelpController.Instance.IsItemHelp Then
            ' 項目ヘルプ
        Else
            ' 全体ヘルプ
            holdCursor = Me.Cursor
            Me.Cursor = Cursors.Help
        End If
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Restores the saved cursor only while item-help mode is on; otherwise the call has no
        ' effect.
        If Not HelpController.Instance.IsItemHelp Then
        Else
            MyBase.Cursor = holdCursor
        End If
    End Sub
#End Region
End Class
