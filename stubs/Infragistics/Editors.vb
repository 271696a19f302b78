' Stand-in for Infragistics.Win.UltraWinEditors: UltraCheckEditor on the WinForms CheckBox,
' UltraOptionSet on a Panel, UltraPictureBox on PictureBox, and UltraColorPicker, a colour swatch
' whose drop-down is the WinForms ColorDialog.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinEditors

    Public Class UltraCheckEditor
        Inherits CheckBox
        Implements ISupportInitialize

        Private ReadOnly m_Appearance As AppearanceSlot

        Public Sub New()
            m_Appearance = New AppearanceSlot(Me)
        End Sub

        Public Property Appearance As Appearance
            Get
                Return m_Appearance.Value
            End Get
            Set(ByVal value As Appearance)
                m_Appearance.Value = value
            End Set
        End Property

        ''' <summary>
        ''' These two properties are only stored: the CheckBox drawing in this stub ignores
        ''' BorderStyle and Style, while the real editor uses them to restyle its border and check
        ''' glyph.
        ''' </summary>
        Public Property BorderStyle As UIElementBorderStyle
        Public Property Style As EditCheckStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraOptionSet
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraPictureBox
        Inherits PictureBox
        Implements ISupportInitialize

        Public Property BorderShadowColor As Color = SystemColors.ControlDark
        Public Property ImageTransparentColor As Color = Color.Empty

        ''' <summary>Always fits the image into the box, Never shows it at its size.</summary>
        Public Property ScaleImage As ScaleImage
            Get
                Return If(SizeMode = PictureBoxSizeMode.Zoom, ScaleImage.Always, ScaleImage.Never)
            End Get
            Set(ByVal value As ScaleImage)
                SizeMode = If(value = ScaleImage.Always, PictureBoxSizeMode.Zoom, PictureBoxSizeMode.Normal)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Shows Color; DropDown (or a click, F4, Alt+Down) picks another one in the ColorDialog.</summary>
    Public Class UltraColorPicker
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Appearance As AppearanceSlot
        Private m_Color As Color = Color.Black

        Public Event AfterDropDown As EventHandler
        Public Event AfterCloseUp As EventHandler

        Public Sub New()
            m_Appearance = New AppearanceSlot(Me)
            SetStyle(ControlStyles.Selectable Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
            BackColor = SystemColors.Window
        End Sub

        Public Property Appearance As Appearance
            Get
                Return m_Appearance.Value
            End Get
            Set(ByVal value As Appearance)
                m_Appearance.Value = value
            End Set
        End Property

        Public Property Color As Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Color)
                m_Color = value
                Invalidate()
            End Set
        End Property

        Public Sub DropDown()
            RaiseEvent AfterDropDown(Me, EventArgs.Empty)
            Using dlg As New ColorDialog With {.Color = m_Color}
                If dlg.ShowDialog(FindForm) = DialogResult.OK Then Color = dlg.Color
            End Using
            RaiseEvent AfterCloseUp(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The drop-down is a modal dialog, so it is closed once DropDown returns.</summary>
        Public Sub CloseUp()
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            DropDown()
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            If keyData = Keys.F4 OrElse keyData = (Keys.Alt Or Keys.Down) Then
                DropDown()
                Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim swatch As New Rectangle(3, 3, Math.Max(Height - 7, 1), Math.Max(Height - 7, 1))
            Using b As New SolidBrush(m_Color)
                e.Graphics.FillRectangle(b, swatch)
            End Using
            e.Graphics.DrawRectangle(SystemPens.WindowFrame, swatch)
            TextRenderer.DrawText(e.Graphics, If(m_Color.IsNamedColor, m_Color.Name, ColorTranslator.ToHtml(m_Color)), Font,
                                  New Rectangle(swatch.Right + 4, 0, Width - swatch.Right - 4, Height), ForeColor, TextFormatFlags.VerticalCenter)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, If(Appearance.BorderColor.IsEmpty, SystemColors.ControlDark, Appearance.BorderColor), ButtonBorderStyle.Solid)
            If Focused Then ControlPaint.DrawFocusRectangle(e.Graphics, Rectangle.Inflate(ClientRectangle, -2, -2))
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
