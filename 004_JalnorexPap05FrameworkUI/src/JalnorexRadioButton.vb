' Radio button that adds an item-help context menu, Enter-key focus movement and a help mode in
' which mouse presses show help instead of checking the button. New builds the menu. Its Popup
' handler enables the help entry only when the hosting form is a FormBase, and choosing that entry
' puts HelpController into item-help mode for that form and shows help. While
' HelpController.Instance.IsItemHelp is True, OnMouseDown shows help and OnClick is dropped. The
' help target is this control unless SetHelpControl has stored another one.
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("10.0.0")> _
Public Class JalnorexRadioButton
    Inherits System.Windows.Forms.RadioButton
    Implements IJalnorexHelpControl

    ''' <summary>
    ''' Cursor saved by SetHelpCursor and put back by ClearHelpCursor; it stays Nothing until
    ''' SetHelpCursor has run once outside help mode.
    ''' </summary>
    Private holdCursor As Cursor
    ''' <summary>
    ''' Control whose help is shown in place of this one; when it is Nothing, help is shown for this
    ''' control itself.
    ''' </summary>
    Private m_HelpControl As Control

    Private WithEvents myContext As ContextMenu
    Private WithEvents HelpMenu As MenuItem

    ''' <summary>
    ''' The DefaultValue of Arrow matches what New assigns, so the designer does not write out an
    ''' unchanged cursor.
    ''' </summary>
    <DefaultValue(GetType(Cursor), "Arrow")> _
    Public Overrides Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal value As Cursor)
            MyBase.Cursor = value
        End Set
    End Property

    ''' <summary>
    ''' Returning True draws the focus rectangle even when focus arrived by mouse.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub New()
        MyBase.Cursor = Cursors.Arrow
        EditContextMenu()
    End Sub

    Private Sub EditContextMenu()
        myContext = New ContextMenu
        HelpMenu = New MenuItem("項目ヘルプ")
        myContext.MenuItems.Add(HelpMenu)
        Me.ContextMenu = myContext
    End Sub

    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles myContext.Popup
        ' FindForm returns Nothing when the control is not on a form, and TypeOf Nothing Is
        ' FormBase is False, so the entry is disabled there.
        If TypeOf Me.FindForm Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub

    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' The Popup check above keeps the entry disabled unless the form is a FormBase, which
        ' makes this cast valid whenever the click can happen.
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))
        If (m_HelpControl Is Nothing) Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub

    Private Sub JalnorexRadioButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            ' Only an exact Shift modifier moves backward, so Ctrl+Enter or Ctrl+Shift+Enter both
            ' move forward.
            Dim forward As Boolean = (e.Modifiers <> Keys.Shift)
            ' Arguments: tab-stop controls only, include nested children, wrap past the last
            ' control.
            Me.FindForm.SelectNextControl(Me, forward, True, True, True)
            e.Handled = True
        End If
    End Sub


    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Skipping the base call means no Click event is raised, and with AutoCheck the button
        ' does not become checked.
        If (HelpController.Instance.IsItemHelp) Then
            Return
        End If
        MyBase.OnClick(e)
    End Sub


    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        If (HelpController.Instance.IsItemHelp) Then
            If Me.m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(Me.m_HelpControl)
            End If
        Else
            MyBase.OnMouseDown(mevent)
        End If
    End Sub


    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        Me.m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return Me.m_HelpControl
    End Function

    ''' <summary>
    ''' SetHelpCursor acts only while help mode is off, and ClearHelpCursor acts only while it is
    ''' on.
    ''' </summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp Then
            Return
        End If
        holdCursor = Me.Cursor
        Me.Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If
        MyBase.Cursor = Me.holdCursor
    End Sub
End Class
