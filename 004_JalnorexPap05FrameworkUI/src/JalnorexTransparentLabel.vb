' Draws a label whose background is left to its parent, so a textured or image background shows
' behind the text, with optional vertical text, a surrounding ellipse and a separate disabled
' color. Property setters and layout events refresh a shared StringFormat (ResetAlign) and a
' padded text rectangle (ResetRect). They then invalidate both the parent's area under the label
' (InvalidateEx) and the label itself. The label also listens to its parent's Paint event, so each
' parent repaint queues a label repaint drawn on top. While HelpController reports item-help mode,
' clicks show help instead of running normally, and the help cursor is swapped in and restored.
Imports System.ComponentModel.Design
Imports System.ComponentModel

''' <summary>
''' Description: Label control with a transparent background.
'''
''' </summary>
Partial Public Class JalnorexTransparentLabel
    Inherits System.Windows.Forms.Control
    Implements IJalnorexHelpControl

#Region "自作コード　（修正禁止）"
    ''' <summary>
    ''' Backing value for TextAlign; ResetAlign turns it into the alignment settings of _drawFormat.
    ''' </summary>
    Private _textAlign As ContentAlignment
    ''' <summary>
    ''' One StringFormat reused by every paint; ResetAlign sets its alignments and OnPaint sets its
    ''' FormatFlags.
    ''' </summary>
    Private _drawFormat As StringFormat
    ''' <summary>
    ''' Area the text is drawn into, kept in step with ClientSize and Padding by ResetRect.
    ''' </summary>
    Private _textRect As RectangleF
    Private _IsEllipse As Boolean
    Private _IsVertical As Boolean
#End Region

    ''' <summary>
    ''' Runs the designer code and creates the string format that ResetAlign sets up; the text
    ''' starts at the top left and is grey while disabled.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Created before any property setter can run, since ResetAlign and OnPaint write into it;
        ' a new StringFormat is already Near/Near, which matches TopLeft until ResetAlign runs.
        _drawFormat = New StringFormat()
        _textAlign = ContentAlignment.TopLeft
        ' Matches the GrayText DefaultValue on DisabledForColor, so the designer does not
        ' serialize an unchanged value.
        _DisabledForColor = SystemColors.GrayText
    End Sub

#Region "Transparency Img Hack"

    '-------------------------------------------------------------------------------
    ' By default a child control with a background color does not render 
    ' correctly inside a parent if the parent has a texture image.  This class
    ' forces a child control to be transparent, allowing the texture of the
    ' parent to show through.
    '-------------------------------------------------------------------------------
    ' Don't forget to override OnPaint(e) and render the image in the WM_PAINT event.
    '-------------------------------------------------------------------------------
    ' Ref. http://codeproject.com/controls/transparent_controls.asp
    '-------------------------------------------------------------------------------
    Private Const WS_EX_TRANSPARENT As Integer = &H20

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adds the transparent extended window style, so the window is painted after the
            ' windows beneath it and their pixels are still there when OnPaint draws the text.
            cp.ExStyle = cp.ExStyle Or WS_EX_TRANSPARENT
            Return cp
        End Get
    End Property

#End Region

#Region "Text Set Hack"

    '-------------------------------------------------------------------------------
    ' 基本の文字列設定ではデザイン時に値が0になってしまうため、カスタム属性を追加する
    '-------------------------------------------------------------------------------
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' Besides the base text change, the parent area under the label is invalidated so the
            ' old text is erased by the parent's repaint.
            MyBase.Text = value
            InvalidateEx()
        End Set
    End Property

#End Region

#Region "IsEllipse"
    <Category("Jalnorex"), DefaultValue(False), Description("Textを○で囲む場合はTrue、囲まない場合はFalse")>
    Public Property IsEllipse() As Boolean
        Get
            Return _IsEllipse
        End Get
        Set(value As Boolean)
            ' Invalidation only queues a paint, so recomputing the format and rectangle after it
            ' still takes effect in that paint.
            _IsEllipse = value
            Me.InvalidateEx()
            ResetAlign()
            ResetRect()
        End Set
    End Property

    <Category("Jalnorex"), DefaultValue(False), Description("Textを縦書きする場合はTrue、しない場合はFalse")>
    Public Property IsVertical() As Boolean
        Get
            Return _IsVertical
        End Get
        Set(value As Boolean)
            _IsVertical = value
            InvalidateEx()
            ResetAlign()
            ResetRect()
        End Set
    End Property

#End Region

#Region "TextAlign"
    ''' <summary>
    ''' Each change remaps the alignment, e.g. MiddleRight gives LineAlignment Center and Alignment
    ''' Far.
    ''' </summary>
    Public Property TextAlign() As ContentAlignment
        Get
            Return _textAlign
        End Get
        Set(value As ContentAlignment)

            _textAlign = value
            Me.InvalidateEx()
            ResetAlign()
            ResetRect()
        End Set
    End Property

#End Region

#Region "Cursor"

    ''' <summary>
    ''' Marks Arrow as the designer default, so an Arrow cursor is not written to the designer code.
    ''' </summary>
    <DefaultValue(GetType(Cursor), "Arrow")>
    Public Overrides Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(value As Cursor)
            MyBase.Cursor = value
        End Set
    End Property

#End Region

#Region "非活性時の色"

    Private _DisabledForColor As Color

    <Category("Jalnorex"), DefaultValue(GetType(Color), "GrayText")>
    <Description("非活性時の色を指定します。")>
    Public Property DisabledForColor() As Color
        Get
            Return _DisabledForColor
        End Get
        Set(value As Color)
            ' Only stored; the new color shows on the next paint that runs while the label is
            ' disabled.
            _DisabledForColor = value
        End Set
    End Property
#End Region

#Region "イベント処理"
    '-------------------------------------------------------------------------------
    ' 塗りなおしをする
    '-------------------------------------------------------------------------------
    Protected Overridable Sub InvalidateEx()
        ' Without a parent there is no background to repaint, so nothing is queued.
        If Parent Is Nothing Then
            Return
        End If

        Dim rc As New Rectangle(Me.Location, Me.Size)
        ' Invalidates the parent over the label's bounds in parent coordinates; passing True also
        ' invalidates children there, so the parent redraws the background before the label draws
        ' over it.
        Me.Parent.Invalidate(rc, True)
    End Sub

#End Region

#Region "自作コード　（修正禁止）"
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' In item-help mode a click shows help for the control given to SetHelpControl, or for the
        ' label itself when none was set, and the base OnClick is skipped.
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

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' ヘルプモード中はマウスイベントは親コントロールへ流します。
        If HelpController.Instance.IsItemHelp Then
            ' Returning before the base call means MouseDown handlers on the label do not run in
            ' help mode.
            Exit Sub
        End If
        MyBase.OnMouseDown(e)
    End Sub
#End Region

    '-------------------------------------------------------------------------------
    ' Initialize the layout of text.
    '-------------------------------------------------------------------------------
    Protected Overrides Sub InitLayout()
        MyBase.InitLayout()
        ResetAlign()
        ResetRect()
        ' _paintParent records which parent's Paint event is subscribed; removing first keeps a
        ' single subscription even when InitLayout runs again under the same parent.
        If _paintParent IsNot Nothing Then RemoveHandler _paintParent.Paint, AddressOf Parent_Paint
        _paintParent = Me.Parent
        ' Each parent paint invalidates the label, so the text is redrawn over the freshly painted
        ' background.
        AddHandler Me.Parent.Paint, AddressOf Parent_Paint
    End Sub

    Private _paintParent As Control


    '-------------------------------------------------------------------------------
    ' Do nothing on WM_ERASEBKGND event.
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        ' Do not call MyBase.OnPaintBackground(pevent)
    End Sub
    '-------------------------------------------------------------------------------
    ' Handle resize event.
    '-------------------------------------------------------------------------------
    ' In the OnResize event, force a recalculation of the text-rectangle and give
    ' the control a Refresh().  A refresh will force a call to the OnPaint event.
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnResize(e As EventArgs)
        ' The text rectangle depends on ClientSize, so it is rebuilt on every resize.
        MyBase.OnResize(e)
        ResetRect()
    End Sub

    Protected Overrides Sub OnPaddingChanged(e As EventArgs)
        MyBase.OnPaddingChanged(e)
        ResetRect()
    End Sub
    '-------------------------------------------------------------------------------
    ' Handle paint event.
    '-------------------------------------------------------------------------------
    ' This control does not call base.OnPaint(e) because the parent control must
    ' render the entire texture.  This works well when attached to Parent with a 
    ' texture.  The negative is that it might cause multiple refreshes of the parent 
    ' control when a repaint is only necessary on the child.
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim gfx As Graphics = e.Graphics
        ' Enabled picks ForeColor and disabled picks DisabledForColor; the same choice is made for
        ' the ellipse pen.
        Dim brush As New SolidBrush(If(Me.Enabled, ForeColor, DisabledForColor))

        If _IsVertical Then
            ' Set on every paint because _drawFormat is shared; the Else branch clears the flag so
            ' an earlier vertical setting does not carry over.
            _drawFormat.FormatFlags = StringFormatFlags.DirectionVertical
        Else
            _drawFormat.FormatFlags = 0
        End If

        ' MyBase.Text is drawn clipped to the padded rectangle using the alignments from
        ' ResetAlign.
        gfx.DrawString(MyBase.Text, Font, brush, _textRect, _drawFormat)

        '○をつけて描画する場合はElipse描画する
        If _IsEllipse Then
            Using pen As New Pen(If(Me.Enabled, ForeColor, DisabledForColor), 1)
                ' The bounds shrink by one pixel so a 1-pixel pen stays inside the control; for a
                ' 40x20 label the ellipse spans x 0 to 39 and y 0 to 19.
                gfx.DrawEllipse(pen, 0, 0, Width - 1, Height - 1)
            End Using
        End If

        brush.Dispose()
    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' Both the parent area and the label are invalidated so the background and the text in its
        ' new color are redrawn.
        InvalidateEx()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
        MyBase.OnFontChanged(e)
        ResetRect()
        InvalidateEx()
        ' You should reset the client rectangle if the Font is changed.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnParentChanged(e As EventArgs)
        MyBase.OnParentChanged(e)
        ' Leaving the old parent drops its Paint subscription; InitLayout subscribes to the new
        ' container when the label is added to it.
        If _paintParent IsNot Nothing AndAlso _paintParent IsNot Me.Parent Then
            RemoveHandler _paintParent.Paint, AddressOf Parent_Paint
            _paintParent = Nothing
        End If
        ' InvalidateEx returns early when the label has just been removed and has no parent.
        InvalidateEx()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        Me.InvalidateEx()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        ResetRect()
        Me.InvalidateEx()
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnLocationChanged(e As EventArgs)
        MyBase.OnLocationChanged(e)
        ' Location already holds the new position here, so the parent area invalidated is the one
        ' under the label's new bounds.
        Me.InvalidateEx()
        Me.Invalidate()
    End Sub


#Region "自作コード 修正禁止"

    '-------------------------------------------------------------------------------
    ' Set the alignment of the text in the control.
    '-------------------------------------------------------------------------------
    Private Sub ResetAlign()
        ' LineAlignment sets the vertical placement and Alignment the horizontal one (Near,
        ' Center, Far); any value not listed leaves the previous settings unchanged.
        Select Case _textAlign
            Case ContentAlignment.BottomLeft
                _drawFormat.LineAlignment = StringAlignment.Far
                _drawFormat.Alignment = StringAlignment.Near
            Case ContentAlignment.MiddleLeft
                _drawFormat.LineAlignment = StringAlignment.Center
                _drawFormat.Alignment = StringAlignment.Near
            Case ContentAlignment.TopLeft
                _drawFormat.LineAlignment = StringAlignment.Near
                _drawFormat.Alignment = StringAlignment.Near
            Case ContentAlignment.BottomCenter
                _drawFormat.LineAlignment = StringAlignment.Far
                _drawFormat.Alignment = StringAlignment.Center
            Case ContentAlignment.MiddleCenter
                _drawFormat.LineAlignment = StringAlignment.Center
                _drawFormat.Alignment = StringAlignment.Center
            Case ContentAlignment.TopCenter
                _drawFormat.LineAlignment = StringAlignment.Near
                _drawFormat.Alignment = StringAlignment.Center
            Case ContentAlignment.BottomRight
                _drawFormat.LineAlignment = StringAlignment.Far
                _drawFormat.Alignment = StringAlignment.Far
            Case ContentAlignment.MiddleRight
                _drawFormat.LineAlignment = StringAlignment.Center
                _drawFormat.Alignment = StringAlignment.Far
            Case ContentAlignment.TopRight
                _drawFormat.LineAlignment = StringAlignment.Near
                _drawFormat.Alignment = StringAlignment.Far
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' The text is drawn inside the client area less the padding.
    ''' </summary>
    Private Sub ResetRect()
        ' Example: a 100x30 client area with a padding of 5 on each side gives the rectangle (5,
        ' 5, 90, 20).
        _textRect = New RectangleF(Padding.Left, Padding.Top, ClientSize.Width - Padding.Horizontal, ClientSize.Height - Padding.Vertical)
    End Sub

    Private Sub Parent_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        ' Queues a label repaint that runs after the parent has finished painting its background.
        Me.Invalidate()
    End Sub

    Private m_HelpControl As Control

    '-------------------------------------------------------------------------------
    ' @brief ヘルプ時に表示する元のコントロールを設定します。
    ' @param HelpControl ヘルプ時に表示する元のコントロール
    '-------------------------------------------------------------------------------
    Public Sub SetHelpControl(HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
        ' When a control is set here, the help-mode click in OnClick shows help for it instead of
        ' for the label.
        m_HelpControl = HelpControl
    End Sub

    '-------------------------------------------------------------------------------
    ' @brief ヘルプ時に表示する元のコントロールを取得します。
    ' @return ヘルプ時に表示する元のコントロール
    '-------------------------------------------------------------------------------
    Public Function GetHelpControl() As Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function


    Private holdCursor As Cursor          'ヘルプ前のカーソル状態

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' ヘルプ中なら処理を抜ける
        If HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If

        ' Runs only before help mode starts, so the saved cursor is the one from normal use and
        ' not the help cursor.
        holdCursor = Me.Cursor
        Me.Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' ヘルプでないなら処理を抜ける
        If Not HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If

        ' Runs only while help mode is still active, so it must be called before help mode ends;
        ' it restores the cursor saved by SetHelpCursor.
        MyBase.Cursor = holdCursor
    End Sub

#End Region
End Class
