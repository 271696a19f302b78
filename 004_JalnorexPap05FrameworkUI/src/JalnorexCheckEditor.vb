' Extends the Infragistics check editor with three behaviours: Return and Shift+Return move focus
' between controls, a focused default-style editor gets a translucent orange square over its check
' box, and a context menu and mouse handling pass help requests to HelpController. While
' HelpController.Instance.IsItemHelp is true, mouse presses show help instead of reaching the
' editor, and clicks are swallowed. SetHelpControl lets another control stand in as the help
' target. Every help path shows that control when it is set, and this editor otherwise.
' SetHelpCursor and ClearHelpCursor share holdCursor, so the first must run before help mode
' begins for the second to restore a saved cursor.
Imports Infragistics.Win.UltraWinEditors

#Region " JalnorexCheckEditorクラス "
''' <summary>
''' JalnorexCheckEditorクラスの概要説明です。
''' </summary>
Public Class JalnorexCheckEditor
    Inherits Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Implements IJalnorexHelpControl
#Region " 変数定義 "

    ''' <summary>
    ''' Cursor saved by SetHelpCursor and put back by ClearHelpCursor; nothing else writes it.
    ''' </summary>
    Private holdCursor As Cursor
    ''' <summary>
    ''' Optional substitute help target; when Nothing, help is shown for this editor itself.
    ''' </summary>
    Private m_HelpControl As Control
    ''' <summary>
    ''' Menu built in EditContextMenu; declared WithEvents so mycontext_popup can enable or disable
    ''' the help item each time it opens.
    ''' </summary>
    Private WithEvents myContext As ContextMenu
    ''' <summary>
    ''' Protected so derived editors can reach the help item, whose click is handled by the
    ''' overridable HelpMenu_Click.
    ''' </summary>
    Protected WithEvents HelpMenu As MenuItem
#End Region

#Region " プロパティ設定 "

    '''<remarks>コントロールのマウスポインタがヘルプ関連となる場合に出力されるように設定</remarks>
    <System.ComponentModel.DefaultValue(GetType(Windows.Forms.Cursor), "Arrow")> _
    Public Overrides Property Cursor() As Cursor
        Get
            ' Passes straight through to the base; the override exists so the DefaultValue
            ' attribute of Arrow applies, which lets the designer skip serializing an Arrow
            ' cursor.
            Return MyBase.Cursor
        End Get
        Set(ByVal Value As Cursor)
            MyBase.Cursor = Value
        End Set
    End Property

#End Region
#Region " Private Sub JalnorexCheckEditor_KeyDown "
    ''' <summary>
    ''' Return moves focus like Tab instead of being handled by the editor; only a pure Shift
    ''' modifier reverses the direction, so Ctrl+Shift+Return still moves forward.
    ''' </summary>
    Private Sub JalnorexCheckEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Return) Then
            Dim IsForward As Boolean = True
            If e.Modifiers = Keys.Shift Then IsForward = False
            ' Arguments are the direction, tab-stop controls only, nested containers included, and
            ' wrap around at the end of the tab order.
            Me.FindForm.SelectNextControl(Me, IsForward, True, True, True)
            ' Marks the key handled so the editor does no further processing of Return.
            e.Handled = True
        End If
    End Sub
#End Region
#Region " Public Sub JalnorexCheckEditor "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Matches the DefaultValue attribute on Cursor, so a freshly created editor is not seen as
        ' changed by the designer.
        Me.Cursor = Cursors.Arrow
        ' Replaces any inherited context menu with one holding the single item-help entry.
        Me.EditContextMenu()
    End Sub
#End Region
#Region " Private Sub EditContextMenu "
    Private Sub EditContextMenu()
        Me.myContext = New ContextMenu
        Me.HelpMenu = New MenuItem("項目ヘルプ")
        Me.myContext.MenuItems.Add(Me.HelpMenu)
        Me.ContextMenu = Me.myContext
    End Sub
#End Region
#Region " Private Sub mycontext_popup "
    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As EventArgs) Handles myContext.Popup
        ' The help item is enabled only when the form is a FormBase, which keeps HelpMenu_Click's
        ' cast to FormBase from being reached on any other form.
        If TypeOf Me.FindForm() Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub
#End Region
#Region " Private Sub HelpMenu_Click "
    ''' <summary>
    ''' Puts the owning form into item-help mode first, then asks the controller to show help for
    ''' the substitute control if one was set, else for this editor.
    ''' </summary>
    Protected Overridable Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenu.Click
        ' ヘルプコントローラのヘルプモードをLOADする
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm(), FormBase))
        If m_HelpControl Is Nothing Then
            ' ヘルプコントローラの項目ヘルプを起動
            HelpController.Instance.ShowItemHelp(Me)
        Else
            ' ヘルプコントローラの項目ヘルプを起動
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub
#End Region

#Region " Protected Overrides Sub OnPaint "

    ''' <summary>
    ''' Draws a 2 px wide, half-transparent orange 9 x 9 square over the check box as a focus cue,
    ''' after the base has painted so it stays on top.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal p As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(p)

        ' Only the default check style is marked; other styles and unfocused editors keep the base
        ' painting unchanged.
        If Style <> Infragistics.Win.EditCheckStyle.Default Then
            Return
        End If

        If Focused = False Then
            Return
        End If

        Dim rectPen As New Pen(Color.FromArgb(128, Color.Orange), 2)

        ' Boxes are placed from the client rectangle; Left + 2, Right - 11 and Bottom - 11 leave
        ' a 2 px inset with the 9 px box.
        Select Case CheckAlign
            ' For centred alignments, x is half the client width rounded up by Ceiling after
            ' floating division, minus an offset set by border style: 2 for the rounded etched and
            ' thick group, then 3, 4, and 5 for any style not listed. For example, a width of 101
            ' with a Solid border gives Ceiling(50.5) - 4 = 47.
            Case ContentAlignment.TopCenter
                Select Case BorderStyle
                    Case Infragistics.Win.UIElementBorderStyle.Rounded1Etched, Infragistics.Win.UIElementBorderStyle.Rounded4Thick
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 2), Me.ClientRectangle.Top + 2, 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Inset, Infragistics.Win.UIElementBorderStyle.Raised, Infragistics.Win.UIElementBorderStyle.Etched, Infragistics.Win.UIElementBorderStyle.Rounded1, Infragistics.Win.UIElementBorderStyle.Rounded4, Infragistics.Win.UIElementBorderStyle.TwoColor, CType(16, Infragistics.Win.UIElementBorderStyle)
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 3), Me.ClientRectangle.Top + 2, 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Dotted, Infragistics.Win.UIElementBorderStyle.Dashed, Infragistics.Win.UIElementBorderStyle.Solid, Infragistics.Win.UIElementBorderStyle.InsetSoft, Infragistics.Win.UIElementBorderStyle.RaisedSoft, Infragistics.Win.UIElementBorderStyle.WindowsVista
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 4), Me.ClientRectangle.Top + 2, 9, 9)
                    Case Else
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 5), Me.ClientRectangle.Top + 2, 9, 9)
                End Select
            Case ContentAlignment.TopLeft
                p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Left + 2, Me.ClientRectangle.Top + 2, 9, 9)
            Case ContentAlignment.TopRight
                p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Right - 11, Me.ClientRectangle.Top + 2, 9, 9)
            ' Vertical centring uses the control's full Height rather than the client rectangle,
            ' with the same kind of per-border offset; a 24 px high editor with a Solid border
            ' gets y = Ceiling(12) - 4 = 8.
            Case ContentAlignment.MiddleCenter
                Select Case BorderStyle
                    Case Infragistics.Win.UIElementBorderStyle.Rounded1Etched, Infragistics.Win.UIElementBorderStyle.Rounded4Thick
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 2), CInt(Math.Ceiling(Me.Height / 2) - 2), 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Inset, Infragistics.Win.UIElementBorderStyle.Etched, Infragistics.Win.UIElementBorderStyle.Rounded1, Infragistics.Win.UIElementBorderStyle.Rounded4, Infragistics.Win.UIElementBorderStyle.TwoColor
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 3), CInt(Math.Ceiling(Me.Height / 2) - 3), 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Dotted, Infragistics.Win.UIElementBorderStyle.Dashed, Infragistics.Win.UIElementBorderStyle.Solid, Infragistics.Win.UIElementBorderStyle.InsetSoft, Infragistics.Win.UIElementBorderStyle.RaisedSoft, Infragistics.Win.UIElementBorderStyle.WindowsVista
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 4), CInt(Math.Ceiling(Me.Height / 2) - 4), 9, 9)
                    Case Else
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 5), CInt(Math.Ceiling(Me.Height / 2) - 5), 9, 9)
                End Select
            ' Left-aligned boxes keep the fixed 2 px inset on x, so only the vertical offset
            ' varies with border style.
            Case ContentAlignment.MiddleLeft
                Select Case BorderStyle
                    Case Infragistics.Win.UIElementBorderStyle.Dotted, Infragistics.Win.UIElementBorderStyle.Dashed, Infragistics.Win.UIElementBorderStyle.Solid, Infragistics.Win.UIElementBorderStyle.InsetSoft, Infragistics.Win.UIElementBorderStyle.RaisedSoft, Infragistics.Win.UIElementBorderStyle.WindowsVista
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Left + 2, CInt(Math.Ceiling(Me.Height / 2) - 4), 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Etched, Infragistics.Win.UIElementBorderStyle.Rounded1, Infragistics.Win.UIElementBorderStyle.Rounded4, Infragistics.Win.UIElementBorderStyle.TwoColor
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Left + 2, CInt(Math.Ceiling(Me.Height / 2) - 3), 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Rounded1Etched, Infragistics.Win.UIElementBorderStyle.Rounded4Thick
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Left + 2, CInt(Math.Ceiling(Me.Height / 2) - 2), 9, 9)
                    Case Else
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Left + 2, CInt(Math.Ceiling(Me.Height / 2) - 5), 9, 9)
                End Select
            ' Right-aligned boxes start 11 px in from the client rectangle's right edge, leaving 2
            ' px beside the 9 px box, while y follows the border-style offsets.
            Case ContentAlignment.MiddleRight
                Select Case BorderStyle
                    Case Infragistics.Win.UIElementBorderStyle.Rounded1Etched, Infragistics.Win.UIElementBorderStyle.Rounded4Thick
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Right - 11, CInt(Math.Ceiling(Me.Height / 2) - 2), 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Dotted, Infragistics.Win.UIElementBorderStyle.Dashed, Infragistics.Win.UIElementBorderStyle.Solid, Infragistics.Win.UIElementBorderStyle.InsetSoft, Infragistics.Win.UIElementBorderStyle.RaisedSoft, Infragistics.Win.UIElementBorderStyle.WindowsVista
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Right - 11, CInt(Math.Ceiling(Me.Height / 2) - 4), 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Inset, Infragistics.Win.UIElementBorderStyle.Raised, Infragistics.Win.UIElementBorderStyle.Etched, Infragistics.Win.UIElementBorderStyle.Rounded1, Infragistics.Win.UIElementBorderStyle.Rounded4, Infragistics.Win.UIElementBorderStyle.TwoColor, CType(16, Infragistics.Win.UIElementBorderStyle)
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Right - 11, CInt(Math.Ceiling(Me.Height / 2) - 3), 9, 9)
                    Case Else
                        p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Right - 11, CInt(Math.Ceiling(Me.Height / 2) - 5), 9, 9)
                End Select
            ' Here WindowsVista falls in the 3 px group rather than the 4 px group used by the
            ' other centred cases.
            Case ContentAlignment.BottomCenter
                Select Case BorderStyle
                    Case Infragistics.Win.UIElementBorderStyle.Rounded1Etched, Infragistics.Win.UIElementBorderStyle.Rounded4Thick
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 2), Me.ClientRectangle.Bottom - 11, 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Dotted, Infragistics.Win.UIElementBorderStyle.Dashed, Infragistics.Win.UIElementBorderStyle.Solid, Infragistics.Win.UIElementBorderStyle.InsetSoft, Infragistics.Win.UIElementBorderStyle.RaisedSoft
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 4), Me.ClientRectangle.Bottom - 11, 9, 9)
                    Case Infragistics.Win.UIElementBorderStyle.Inset, Infragistics.Win.UIElementBorderStyle.Raised, Infragistics.Win.UIElementBorderStyle.Etched, Infragistics.Win.UIElementBorderStyle.Rounded1, Infragistics.Win.UIElementBorderStyle.Rounded4, Infragistics.Win.UIElementBorderStyle.TwoColor, Infragistics.Win.UIElementBorderStyle.WindowsVista, CType(16, Infragistics.Win.UIElementBorderStyle)
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 3), Me.ClientRectangle.Bottom - 11, 9, 9)
                    Case Else
                        p.Graphics.DrawRectangle(rectPen, CInt(Math.Ceiling(Me.ClientRectangle.Width / 2) - 5), Me.ClientRectangle.Bottom - 11, 9, 9)
                End Select
            Case ContentAlignment.BottomLeft
                p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Left + 2, Me.ClientRectangle.Bottom - 11, 9, 9)
            Case ContentAlignment.BottomRight
                p.Graphics.DrawRectangle(rectPen, Me.ClientRectangle.Right - 11, Me.ClientRectangle.Bottom - 11, 9, 9)
        End Select
        ' Disposes the pen created for this paint pass; a new one is made on each call.
        rectPen.Dispose()
    End Sub

#End Region
#Region " Protected Overrides Sub OnMouseDown "

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode a mouse press shows help and returns without calling the base, so the
        ' press never reaches the editor's own mouse handling.
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                ' ヘルプコントローラの項目ヘルプを起動
                HelpController.Instance.ShowItemHelp(Me)
            Else
                ' ヘルプコントローラの項目ヘルプを起動
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub

#End Region

#Region " Protected Overrides Sub OnClick "

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Swallows the click during item help so Click handlers don't run while the user is
        ' choosing a control for help.
        If HelpController.Instance.IsItemHelp = True Then
            Return
        End If

        MyBase.OnClick(e)
    End Sub

#End Region

#Region " IHelpControl実装 "
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' The stored control replaces this editor as the target of every help request; passing
        ' Nothing makes the editor itself the target again.
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Does nothing once item help is active, so a later call cannot overwrite holdCursor with
        ' the help cursor.
        If HelpController.Instance.IsItemHelp = True Then
            Return
        End If
        holdCursor = Me.Cursor
        Me.Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If
        ' Sets the base cursor directly to the value saved before help mode; this runs only while
        ' help mode is still active.
        MyBase.Cursor = Me.holdCursor
    End Sub
#End Region

End Class
#End Region
