' Stand-in for Infragistics.Win.Misc: UltraButton and UltraDropDownButton on the WinForms Button,
' UltraLabel on Label (its DrawFilter paints the text when set), UltraGroupBox on GroupBox (caption in
' HeaderAppearance), UltraFlowLayoutManager laying out its container's controls in rows, and
' UltraGridBagLayoutManager, which the callers only configure.
Imports System.ComponentModel

Namespace Infragistics.Win

    ''' <summary>Four margins that callers set one by one.</summary>
    Public Class Margins
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
    End Class

End Namespace

Namespace Infragistics.Win.Misc

    Public Enum GroupBoxBorderStyle
        [Default] = 0
        Rectangular = 1
        Raised = 2
        ThemedNonClientArea = 3
    End Enum

    Public Class UltraButton
        Inherits Button
        Implements ISupportInitialize

        Private ReadOnly m_Appearance As AppearanceSlot
        Private m_AcceptsFocus As Boolean = True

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
        ''' In this stub these appearances, flags and image settings are only stored, and nothing
        ''' reads them when the button is drawn. Infragistics uses them to paint the hot-tracked,
        ''' pressed, themed, flat and image states.
        ''' </summary>
        Public Property HotTrackAppearance As New Appearance
        Public Property PressedAppearance As New Appearance
        Public Property HotTracking As Boolean
        Public Property UseHotTracking As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean
        Public Property UseFlatMode As DefaultableBoolean
        Public Property ShowFocusRect As Boolean = True
        Public Property ShowOutline As Boolean = True
        Public Property ImageSize As Size = New Size(16, 16)
        Public Property ImageTransparentColor As Color = Color.Empty
        Public Property ShapeImage As Image

        ''' <summary>
        ''' This stub only keeps Flat: any other style sets FlatStyle.Standard and reads back as
        ''' Default. Infragistics keeps whatever style was set.
        ''' </summary>
        Public Property ButtonStyle As UIElementButtonStyle
            Get
                Return If(FlatStyle = FlatStyle.Flat, UIElementButtonStyle.Flat, UIElementButtonStyle.Default)
            End Get
            Set(ByVal value As UIElementButtonStyle)
                FlatStyle = If(value = UIElementButtonStyle.Flat, FlatStyle.Flat, FlatStyle.Standard)
            End Set
        End Property

        Public Property BackColorInternal As Color
            Get
                Return BackColor
            End Get
            Set(ByVal value As Color)
                BackColor = value
            End Set
        End Property

        ''' <summary>False keeps the button out of the focus (Tab) order.</summary>
        Public Property AcceptsFocus As Boolean
            Get
                Return m_AcceptsFocus
            End Get
            Set(ByVal value As Boolean)
                m_AcceptsFocus = value
                SetStyle(ControlStyles.Selectable, value)
            End Set
        End Property

        ''' <summary>Width left for the text of an auto-sized button.</summary>
        Protected Overridable Function CalculateWidthAvailable(ByVal width As Integer) As Integer
            Return width
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A button that drops its context menu down below itself when clicked.</summary>
    Public Class UltraDropDownButton
        Inherits UltraButton

        ''' <summary>
        ''' On every click, this stub opens the control's own ContextMenuStrip, or failing that its
        ''' ContextMenu, at the button's bottom-left corner. Infragistics drops down the item set in
        ''' PopupItem instead.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            If ContextMenuStrip IsNot Nothing Then
                ContextMenuStrip.Show(Me, 0, Height)
            ElseIf ContextMenu IsNot Nothing Then
                ContextMenu.Show(Me, New Point(0, Height))
            End If
        End Sub
    End Class

    Public Class UltraLabel
        Inherits Label
        Implements ISupportInitialize

        Private ReadOnly m_Appearance As AppearanceSlot
        Private m_Padding As Size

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

        Public Property HotTrackAppearance As New Appearance
        Public Property DrawFilter As IUIElementDrawFilter
        ''' <summary>
        ''' In this stub BorderStyleInner is stored but never painted, and only BorderStyleOuter
        ''' draws a frame. HotTrackAppearance also changes nothing here.
        ''' </summary>
        Public Property BorderStyleInner As UIElementBorderStyle
        Public Property BorderStyleOuter As UIElementBorderStyle

        Public Property WrapText As Boolean = True

        Public Property BackColorInternal As Color
            Get
                Return BackColor
            End Get
            Set(ByVal value As Color)
                BackColor = value
            End Set
        End Property

        ''' <summary>Space between the border and the text, horizontal and vertical.</summary>
        Public Shadows Property Padding As Size
            Get
                Return m_Padding
            End Get
            Set(ByVal value As Size)
                m_Padding = value
                MyBase.Padding = New Padding(value.Width, value.Height, value.Width, value.Height)
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not DrawFilterDrewText(e.Graphics) Then MyBase.OnPaint(e)
            If BorderStyleOuter <> UIElementBorderStyle.Default AndAlso BorderStyleOuter <> UIElementBorderStyle.None Then
                Dim color As Color = If(Appearance.BorderColor.IsEmpty, SystemColors.ControlDark, Appearance.BorderColor)
                Select Case BorderStyleOuter
                    Case UIElementBorderStyle.Inset, UIElementBorderStyle.InsetSoft
                        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, color, ButtonBorderStyle.Inset)
                    Case UIElementBorderStyle.Raised, UIElementBorderStyle.RaisedSoft
                        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, color, ButtonBorderStyle.Outset)
                    Case UIElementBorderStyle.Dotted
                        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, color, ButtonBorderStyle.Dotted)
                    Case UIElementBorderStyle.Dashed
                        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, color, ButtonBorderStyle.Dashed)
                    Case Else
                        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, color, ButtonBorderStyle.Solid)
                End Select
            End If
        End Sub

        ''' <summary>Hands the text element to the draw filter, phase by phase, until it reports it drawn.</summary>
        Private Function DrawFilterDrewText(ByVal g As Graphics) As Boolean
            If DrawFilter Is Nothing Then Return False
            ' The filter is offered only one text element, covering the whole client area, at two
            ' phases. Any other phases that GetPhasesToFilter returns are ignored. Infragistics
            ' calls the filter for each element of the label at each phase it asks for.
            Dim p As New UIElementDrawParams With {.Element = New TextUIElementBase With {.Rect = ClientRectangle}, .Graphics = g}
            Dim phases As DrawPhase = DrawFilter.GetPhasesToFilter(p)
            For Each phase As DrawPhase In {DrawPhase.BeforeDrawImageBackground, DrawPhase.BeforeDrawChildElements}
                If (phases And phase) <> 0 AndAlso DrawFilter.DrawElement(phase, p) Then Return True
            Next
            Return False
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Private ReadOnly m_Appearance As AppearanceSlot
        Private m_HeaderAppearance As Appearance
        Private m_ContentAreaAppearance As Appearance

        Public Sub New()
            m_Appearance = New AppearanceSlot(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            HeaderAppearance = New Appearance
            ContentAreaAppearance = New Appearance
        End Sub

        Public Property Appearance As Appearance
            Get
                Return m_Appearance.Value
            End Get
            Set(ByVal value As Appearance)
                m_Appearance.Value = value
            End Set
        End Property

        ''' <summary>Colours and font of the caption.</summary>
        Public Property HeaderAppearance As Appearance
            Get
                Return m_HeaderAppearance
            End Get
            Set(ByVal value As Appearance)
                m_HeaderAppearance = If(value, New Appearance)
                AddHandler m_HeaderAppearance.Changed, Sub() Invalidate()
                Invalidate()
            End Set
        End Property

        ''' <summary>Background of the area inside the frame.</summary>
        Public Property ContentAreaAppearance As Appearance
            Get
                Return m_ContentAreaAppearance
            End Get
            Set(ByVal value As Appearance)
                m_ContentAreaAppearance = If(value, New Appearance)
                AddHandler m_ContentAreaAppearance.Changed, Sub() Invalidate()
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' OnPaint ignores ContentPadding and BorderStyle in this stub. It always draws one plain
        ''' rectangle, with the caption 8 pixels from the left. Infragistics uses both properties to
        ''' place the content and choose the frame.
        ''' </summary>
        Public ReadOnly Property ContentPadding As New Margins
        Public Property BorderStyle As GroupBoxBorderStyle

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim font As Font = m_HeaderAppearance.FontData.FontFor(Me.Font)
            Dim textSize As Size = TextRenderer.MeasureText(g, Text, font)
            Dim frame As New Rectangle(0, textSize.Height \ 2, Width - 1, Height - textSize.Height \ 2 - 1)
            If Not m_ContentAreaAppearance.BackColor.IsEmpty Then
                Using b As New SolidBrush(m_ContentAreaAppearance.BackColor)
                    g.FillRectangle(b, frame)
                End Using
            End If
            Using p As New Pen(If(Appearance.BorderColor.IsEmpty, SystemColors.ControlDark, Appearance.BorderColor))
                g.DrawRectangle(p, frame)
            End Using
            If Text <> "" Then
                Dim textRect As New Rectangle(8, 0, textSize.Width, textSize.Height)
                Using b As New SolidBrush(BackColor)
                    g.FillRectangle(b, textRect)
                End Using
                TextRenderer.DrawText(g, Text, font, textRect, If(m_HeaderAppearance.ForeColor.IsEmpty, ForeColor, m_HeaderAppearance.ForeColor))
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Places the visible controls of ContainerControl in rows, HorizontalGap apart, wrapping at its width.</summary>
    Public Class UltraFlowLayoutManager
        Inherits Component
        Implements ISupportInitialize

        Private m_Container As Control

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property HorizontalAlignment As Layout.DefaultableFlowLayoutAlignment
        Public Property HorizontalGap As Integer = 4

        Public Property ContainerControl As Control
            Get
                Return m_Container
            End Get
            Set(ByVal value As Control)
                If m_Container IsNot Nothing Then RemoveHandler m_Container.Layout, AddressOf DoLayout
                m_Container = value
                If m_Container IsNot Nothing Then
                    AddHandler m_Container.Layout, AddressOf DoLayout
                    m_Container.PerformLayout()
                End If
            End Set
        End Property

        Private Sub DoLayout(ByVal sender As Object, ByVal e As LayoutEventArgs)
            Dim area As Rectangle = m_Container.DisplayRectangle
            Dim rows As New List(Of List(Of Control))
            Dim row As New List(Of Control)
            Dim x As Integer = 0
            For Each c As Control In m_Container.Controls.Cast(Of Control)
                If Not c.Visible Then Continue For
                If row.Count > 0 AndAlso x + c.Width > area.Width Then
                    rows.Add(row) : row = New List(Of Control) : x = 0
                End If
                row.Add(c)
                x += c.Width + HorizontalGap
            Next
            If row.Count > 0 Then rows.Add(row)
            Dim y As Integer = area.Top
            For Each r As List(Of Control) In rows
                Dim width As Integer = r.Sum(Function(c) c.Width) + HorizontalGap * (r.Count - 1)
                x = area.Left
                If HorizontalAlignment = Layout.DefaultableFlowLayoutAlignment.Far Then x = area.Right - width
                If HorizontalAlignment = Layout.DefaultableFlowLayoutAlignment.Center Then x = area.Left + (area.Width - width) \ 2
                For Each c As Control In r
                    c.Location = New Point(x, y)
                    x += c.Width + HorizontalGap
                Next
                ' Rows are also spaced by HorizontalGap, so this stub has no separate vertical
                ' gap. Infragistics spaces rows by VerticalGap.
                y += r.Max(Function(c) c.Height) + HorizontalGap
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Grid-bag layout settings; the callers give it no container, so it places nothing.</summary>
    Public Class UltraGridBagLayoutManager
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property ExpandToFitWidth As Boolean
        Public ReadOnly Property Margins As New Margins

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
