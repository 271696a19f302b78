' Stand-in for Infragistics.Win.UltraWinStatusBar: a status bar that lays out and paints its panels
' itself (text, progress, button, scrolling marquee text, hosted control). A click on a panel raises
' PanelClick with the mouse data, and on a Button panel also ButtonClick.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinStatusBar

    Public Enum PanelStyle
        [Text] = 0
        Progress = 1
        Button = 2
        Marquee = 3
        ControlContainer = 4
    End Enum

    Public Enum PanelSizingMode
        [Default] = 0
        Fixed = 1
        Spring = 2
    End Enum

    Public Enum MarqueeStyle
        ''' <summary>
        ''' Continuous is the only marquee style this stub offers, and OnPaint ignores the style
        ''' anyway.
        ''' </summary>
        Continuous = 0
    End Enum

    Public Enum Direction
        Left = 0
        Right = 1
    End Enum

    Public Class ProgressBarInfo
        Public Property Minimum As Integer
        Public Property Maximum As Integer = 100
        Public Property Value As Integer
    End Class

    ''' <summary>Scrolling of a Marquee panel's text: MarqueeScrollAmount pixels a tick while active.</summary>
    Public Class MarqueeInfo
        Private ReadOnly m_Panel As UltraStatusPanel
        Friend Offset As Integer

        Friend Sub New(ByVal panel As UltraStatusPanel)
            m_Panel = panel
        End Sub

        Public Property IsActive As Boolean
        Public Property MarqueeDirection As Direction
        Public Property MarqueeScrollAmount As Integer = 2
        Public Property MarqueeStyle As MarqueeStyle

        Public Sub Start()
            IsActive = True
            Offset = 0
            m_Panel.Changed()
        End Sub

        Public Sub [Stop]()
            IsActive = False
            Offset = 0
            m_Panel.Changed()
        End Sub
    End Class

    Public Class UltraStatusPanel
        Private m_Text As String = ""
        Private m_Width As Integer = 100
        Private m_Visible As Boolean = True
        Private m_Enabled As Boolean = True
        Private m_Style As PanelStyle
        Private m_Control As Control
        Private m_Appearance As New Appearance
        Friend Bar As UltraStatusBar
        Friend Bounds As Rectangle

        Public Sub New()
            MarqueeInfo = New MarqueeInfo(Me)
            AddHandler m_Appearance.Changed, Sub() Changed()
        End Sub

        Public Property AccessibleDescription As String
        Public Property MinWidth As Integer
        Public Property Padding As Size
        Public Property SizingMode As PanelSizingMode
        Public ReadOnly Property MarqueeInfo As MarqueeInfo
        Public ReadOnly Property ProgressBarInfo As New ProgressBarInfo

        Friend Sub Changed()
            If Bar IsNot Nothing Then Bar.PanelsChanged()
        End Sub

        Public Property Appearance As Appearance
            Get
                Return m_Appearance
            End Get
            Set(ByVal value As Appearance)
                m_Appearance = If(value, New Appearance)
                AddHandler m_Appearance.Changed, Sub() Changed()
                Changed()
            End Set
        End Property

        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = value
                Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                Changed()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value
                Changed()
            End Set
        End Property

        Public Property Style As PanelStyle
            Get
                Return m_Style
            End Get
            Set(ByVal value As PanelStyle)
                m_Style = value
                Changed()
            End Set
        End Property

        ''' <summary>The control shown in a ControlContainer panel.</summary>
        Public Property Control As Control
            Get
                Return m_Control
            End Get
            Set(ByVal value As Control)
                If m_Control IsNot Nothing AndAlso Bar IsNot Nothing Then Bar.Controls.Remove(m_Control)
                m_Control = value
                If m_Control IsNot Nothing AndAlso Bar IsNot Nothing Then Bar.Controls.Add(m_Control)
                Changed()
            End Set
        End Property
    End Class

    Public Class PanelsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraStatusPanel)

        Private ReadOnly m_Bar As UltraStatusBar

        Friend Sub New(ByVal bar As UltraStatusBar)
            m_Bar = bar
        End Sub

        Public Sub AddRange(ByVal panels() As UltraStatusPanel)
            For Each p As UltraStatusPanel In panels
                Add(p)
            Next
        End Sub

        ''' <summary>
        ''' This stub handles only insertion. Removing, clearing or replacing panels does not clear
        ''' their Bar or take their Control off the bar. It also does not lay the bar out again.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UltraStatusPanel)
            MyBase.InsertItem(index, item)
            item.Bar = m_Bar
            If item.Control IsNot Nothing Then m_Bar.Controls.Add(item.Control)
            m_Bar.PanelsChanged()
        End Sub
    End Class

    Public Class PanelEventArgs
        Inherits EventArgs

        Public ReadOnly Property Panel As UltraStatusPanel

        Public Sub New(ByVal panel As UltraStatusPanel)
            Me.Panel = panel
        End Sub
    End Class

    Public Class PanelClickEventArgs
        Inherits MouseEventArgs

        Public ReadOnly Property Panel As UltraStatusPanel

        Public Sub New(ByVal panel As UltraStatusPanel, ByVal e As MouseEventArgs)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.Panel = panel
        End Sub
    End Class

    Public Class UltraStatusBar
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Timer As New Timer With {.Interval = 50}

        Public Event PanelClick(ByVal sender As Object, ByVal e As PanelClickEventArgs)
        Public Event ButtonClick(ByVal sender As Object, ByVal e As PanelEventArgs)

        Public Sub New()
            Panels = New PanelsCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.Selectable, False)
            AddHandler m_Timer.Tick, AddressOf ScrollMarquees
        End Sub

        Public ReadOnly Property Panels As PanelsCollection

        Friend Sub PanelsChanged()
            m_Timer.Enabled = Panels.Any(Function(p) p.Visible AndAlso p.MarqueeInfo.IsActive)
            LayoutPanels()
            Invalidate()
        End Sub

        ''' <summary>Fixed panels take their Width; Spring panels share what is left.</summary>
        Private Sub LayoutPanels()
            Dim shown As List(Of UltraStatusPanel) = Panels.Where(Function(p) p.Visible).ToList
            Dim springs As Integer = shown.Where(Function(p) p.SizingMode = PanelSizingMode.Spring).Count
            Dim rest As Integer = Width - shown.Where(Function(p) p.SizingMode <> PanelSizingMode.Spring).Sum(Function(p) Math.Max(p.Width, p.MinWidth))
            Dim x As Integer = 0
            For Each p As UltraStatusPanel In Panels
                If Not p.Visible Then
                    p.Bounds = Rectangle.Empty
                Else
                    Dim w As Integer = If(p.SizingMode = PanelSizingMode.Spring, Math.Max(rest \ springs, p.MinWidth), Math.Max(p.Width, p.MinWidth))
                    p.Bounds = New Rectangle(x, 0, w, Height)
                    x += w
                End If
                If p.Control IsNot Nothing Then
                    p.Control.Visible = p.Visible AndAlso p.Style = PanelStyle.ControlContainer
                    p.Control.Bounds = Rectangle.Inflate(p.Bounds, -2, -2)
                End If
            Next
        End Sub

        Private Sub ScrollMarquees(ByVal sender As Object, ByVal e As EventArgs)
            For Each p As UltraStatusPanel In Panels
                If p.Visible AndAlso p.MarqueeInfo.IsActive Then
                    p.MarqueeInfo.Offset += p.MarqueeInfo.MarqueeScrollAmount
                    Invalidate(p.Bounds)
                End If
            Next
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            LayoutPanels()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            For Each p As UltraStatusPanel In Panels
                If p.Bounds.Width <= 0 Then Continue For
                Dim r As Rectangle = p.Bounds
                Dim a As Appearance = p.Appearance
                If Not a.BackColor.IsEmpty AndAlso a.BackColor <> Color.Transparent Then
                    Using b As New SolidBrush(a.BackColor)
                        g.FillRectangle(b, r)
                    End Using
                End If
                Select Case p.Style
                    Case PanelStyle.Button
                        ' In this stub a Button panel has no pressed or hot look. It is drawn
                        ' normal, or inactive when the panel is disabled.
                        ControlPaint.DrawButton(g, r, If(p.Enabled, ButtonState.Normal, ButtonState.Inactive))
                    Case PanelStyle.Progress
                        Dim info As ProgressBarInfo = p.ProgressBarInfo
                        Dim span As Integer = Math.Max(info.Maximum - info.Minimum, 1)
                        Dim fill As New Rectangle(r.X + 2, r.Y + 3, CInt((r.Width - 4) * (Math.Min(Math.Max(info.Value, info.Minimum), info.Maximum) - info.Minimum) / span), r.Height - 6)
                        g.FillRectangle(SystemBrushes.Highlight, fill)
                    Case Else
                        ControlPaint.DrawBorder3D(g, r, Border3DStyle.SunkenOuter)
                End Select
                If p.Style = PanelStyle.ControlContainer Then Continue For
                Dim textRect As Rectangle = Rectangle.Inflate(r, -Math.Max(p.Padding.Width, 2), -p.Padding.Height)
                ' Only an Image object is drawn. An Appearance.Image given as an image-list index
                ' or key draws nothing in this stub, whereas Infragistics resolves it through an
                ' image list.
                Dim img As Image = TryCast(a.Image, Image)
                If img IsNot Nothing Then
                    g.DrawImage(img, textRect.X, r.Y + (r.Height - img.Height) \ 2)
                    textRect = New Rectangle(textRect.X + img.Width + 2, textRect.Y, textRect.Width - img.Width - 2, textRect.Height)
                End If
                Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or
                    If(a.TextHAlign = HAlign.Center, TextFormatFlags.HorizontalCenter, If(a.TextHAlign = HAlign.Right, TextFormatFlags.Right, TextFormatFlags.Left))
                If p.MarqueeInfo.IsActive Then
                    ' the text enters from the far side and runs across, then starts again
                    Dim textWidth As Integer = TextRenderer.MeasureText(g, p.Text, Font).Width
                    Dim travel As Integer = p.MarqueeInfo.Offset Mod (textRect.Width + textWidth)
                    Dim x As Integer = If(p.MarqueeInfo.MarqueeDirection = Direction.Left, textRect.Right - travel, textRect.X - textWidth + travel)
                    g.SetClip(textRect)
                    textRect = New Rectangle(x, textRect.Y, textWidth, textRect.Height)
                    flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine
                End If
                Dim textColor As Color = If(Not p.Enabled, SystemColors.GrayText, If(a.ForeColor.IsEmpty, ForeColor, a.ForeColor))
                If textColor <> Color.Transparent Then TextRenderer.DrawText(g, p.Text, a.FontData.FontFor(Font), textRect, textColor, flags)
                g.ResetClip()
            Next
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim panel As UltraStatusPanel = Panels.FirstOrDefault(Function(p) p.Bounds.Contains(e.Location))
            If panel Is Nothing OrElse Not panel.Enabled Then Return
            RaiseEvent PanelClick(Me, New PanelClickEventArgs(panel, e))
            If panel.Style = PanelStyle.Button AndAlso e.Button = MouseButtons.Left Then RaiseEvent ButtonClick(Me, New PanelEventArgs(panel))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
