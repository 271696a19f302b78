Imports System.ComponentModel.Design


Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' The designer type is named by string; it is JalnorexLineDesigner.
''' </summary>
<Designer("Jalnorex.Pap05.Framework.UI.JalnorexLineDesigner")> _
Public Class JalnorexLine
  Inherits Control
  ' Lineのスタイル
  <Flags()> _
  Public Enum LineTypes
    ''' <summary>
    ''' Each value is a single bit, so values can be combined. OnPaint tests each bit and draws
    ''' every line whose bit is set.
    ''' </summary>
    Horizontal = 1
    Vertical = 2
    RightLower = 4
    LeftLower = 8
    Box = 16
  End Enum

  ' 変数
  Private m_LineWidth As Integer = 1
  Private m_LineType As LineTypes
  Private m_LineColor As Color = Color.Black
  Private m_LineStyle As DashStyle


  ' 使用する変数
  ''' <summary>マウスカーソルのホールド用変数</summary>
  Private holdCursor As Cursor


  <DefaultValue(1), Category("Jalnorex")> _
  <Description("線の太さ")> _
  Public Property LineWidth() As Integer
    Get
      Return m_LineWidth
    End Get
    Set(ByVal Value As Integer)
      m_LineWidth = Value
      Invalidate()
    End Set
  End Property

  <DefaultValue(0), Category("Jalnorex")> _
  <Description("線の傾き方向（水平、垂直、右下がり、左下がり）を設定または参照する")> _
  Public Property LineType() As LineTypes
    Get
      Return m_LineType
    End Get
    Set(ByVal Value As LineTypes)

      ' 右下がりか左下がりなら幅おぼえとく
      If (Value And (LineTypes.Box Or LineTypes.LeftLower Or LineTypes.RightLower)) Then
        ' Switching to a diagonal or box from a straight line makes the control square using the
        ' old line's length, since m_LineType still holds the previous type here.
        If m_LineType = LineTypes.Horizontal Then
          Height = Width
        ElseIf m_LineType = LineTypes.Vertical Then
          Width = Height
        End If
      ElseIf Value = LineTypes.Horizontal Then
        ' Switching to horizontal keeps the old length as Width and shrinks Height to the line
        ' width; a vertical 3 x 50 line becomes 50 x 3.
        Dim tmpWidth As Integer = m_LineWidth
        If (m_LineType = LineTypes.Vertical) Then Width = Height
        Height = tmpWidth
      ElseIf Value = LineTypes.Vertical Then
        ' The vertical case mirrors the horizontal one, keeping the length as Height and setting
        ' Width to the line width.
        Dim tmpHeight As Integer = m_LineWidth
        If (m_LineType = LineTypes.Horizontal) Then Height = Width
        Width = tmpHeight
      End If
      ' The type is stored only after resizing because the branches above compare against the
      ' previous type.
      m_LineType = Value
      Invalidate()
    End Set
  End Property

  <DefaultValue(GetType(Color), "Black"), Category("Jalnorex")> _
  <Description("線の色を設定または参照する")> _
  Public Property LineColor() As Color
    Get
      Return m_LineColor
    End Get
    Set(ByVal Value As Color)
      m_LineColor = Value
      Invalidate()
    End Set
  End Property

  <DefaultValue(0), Category("Jalnorex")> _
  <Description("線の種別（実線、点線、破線）を設定または参照する。")> _
  Public Property LineStyle() As DashStyle ' DashStyle 列挙
    Get
      Return m_LineStyle
    End Get
    Set(ByVal Value As DashStyle)
      m_LineStyle = Value
      Invalidate()
    End Set
  End Property

  Public Sub New()
    MyBase.New()
    m_LineWidth = 1
    m_LineColor = Color.Black
    m_LineStyle = DashStyle.Solid
    m_LineType = LineTypes.Horizontal

    '====================
    '  TabStopプロパティの設定をしない  
    '====================
    Me.TabStop = False
  End Sub

  Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
    Dim graph As Graphics = e.Graphics
    MyBase.OnPaint(e)

    Dim pen As New Pen(m_LineColor)
    pen.Width = m_LineWidth
    pen.DashStyle = m_LineStyle

    Dim pt1 As Point
    Dim pt2 As Point

    ' Only a pure Horizontal or Vertical value forces the control's thickness to the line width on
    ' each paint; combined values keep the size the user set.
    If m_LineType And LineTypes.Horizontal Then ' 水平？
      ' Placing the line at LineWidth \ 2 keeps the pen stroke, which is centered on the line,
      ' inside the control. Width 3 gives y = 1, covering rows 0 to 2.
      pt1 = New Point(0, m_LineWidth \ 2)
      pt2 = New Point(MyBase.Width, m_LineWidth \ 2)
      If m_LineType = LineTypes.Horizontal Then
        MyBase.Height = m_LineWidth
      End If
      graph.DrawLine(pen, pt1, pt2)
    End If
    If m_LineType And LineTypes.Vertical Then ' 垂直？
      pt1 = New Point(m_LineWidth \ 2, 0)
      pt2 = New Point(m_LineWidth \ 2, MyBase.Height)
      If m_LineType = LineTypes.Vertical Then
        MyBase.Width = m_LineWidth
      End If
      graph.DrawLine(pen, pt1, pt2)
    End If
    If m_LineType And LineTypes.RightLower Then ' 右下がり？
      pt1 = New Point(0, 0)
      pt2 = New Point(MyBase.Width, MyBase.Height)
      graph.DrawLine(pen, pt1, pt2)
    End If
    If m_LineType And LineTypes.LeftLower Then ' 左下がり？
      pt1 = New Point(0, MyBase.Height)
      pt2 = New Point(MyBase.Width, 0)
      graph.DrawLine(pen, pt1, pt2)
    End If
    If m_LineType And LineTypes.Box Then ' 囲い枠？
      pt1 = New Point(0, m_LineWidth \ 2)
      pt2 = New Point(MyBase.Width, m_LineWidth \ 2)
      graph.DrawLine(pen, pt1, pt2)
      pt1 = New Point(m_LineWidth \ 2, 0)
      pt2 = New Point(m_LineWidth \ 2, MyBase.Height)
      graph.DrawLine(pen, pt1, pt2)
      ' The bottom and right edges subtract (LineWidth + 1) \ 2 so odd widths also stay inside.
      ' With width 3 and height 20 the bottom line sits at y = 18, covering rows 17 to 19.
      pt1 = New Point(0, MyBase.Height - (m_LineWidth + 1) \ 2)
      pt2 = New Point(MyBase.Width, MyBase.Height - (m_LineWidth + 1) \ 2)
      graph.DrawLine(pen, pt1, pt2)
      pt1 = New Point(MyBase.Width - (m_LineWidth + 1) \ 2, 0)
      pt2 = New Point(MyBase.Width - (m_LineWidth + 1) \ 2, MyBase.Height)
      graph.DrawLine(pen, pt1, pt2)
    End If
    ' The pen is created for each paint and released here.
    pen.Dispose()
  End Sub

  Protected Overrides Sub OnResize(ByVal e As EventArgs)
    MyBase.OnResize(e)
    ' Redraws after a size or position change so the lines follow the new bounds.
    Invalidate()
  End Sub

  Protected Overrides Sub OnMove(ByVal e As EventArgs)
    MyBase.OnMove(e)
    Invalidate()
  End Sub

End Class
