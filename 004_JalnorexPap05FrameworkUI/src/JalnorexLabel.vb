Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Label that can draw its own text spread evenly across its width by acting as its own
''' Infragistics draw filter. It also routes clicks to item help while help mode is on.
''' </summary>
Public Class JalnorexLabel
  Inherits UltraLabel
  Implements IJalnorexHelpControl
  Implements IUIElementDrawFilter

  ' 使用する変数

  ''' <summary>マウスカーソルのホールド用変数</summary>
  Private holdCursor As Cursor


  ' 変数
  ' 均等割付けするかどうか
  Private m_JustifyFull As Boolean = False

  ' 均等割付けする場合の左余白
  Private m_JustifyPaddingLeft As Integer = 0

  ' 均等割付けする場合の右余白
  Private m_JustifyPaddingRight As Integer = 0

  ''' <summary>
  ''' FWK独自仕様: マウスカーソルのアイコンを?にする
  ''' </summary>
  Private m_HelpControl As Control

  <Category("Jalnorex")> _
  <Description("均等割付けする場合はTrue、しない場合はFalse")> _
  <DefaultValue(False)> _
  Public Property JustifyFull() As Boolean ' Justify=均等割付け
    Get
      Return m_JustifyFull
    End Get
    Set(ByVal Value As Boolean)
      ' Installing this instance as DrawFilter is what turns justification on. Clearing it returns
      ' the label to normal text drawing.
      m_JustifyFull = Value
      If m_JustifyFull Then
        DrawFilter = Me
      Else
        DrawFilter = Nothing
      End If
    End Set
  End Property

  <Category("Jalnorex")> _
  <Description("均等割付けする場合の左側余白")> _
  <DefaultValue(0)> _
  Public Property JustifyPaddingLeft() As Integer
    Get
      Return m_JustifyPaddingLeft
    End Get
    Set(ByVal Value As Integer)
      m_JustifyPaddingLeft = Value
      ' The padding affects output only while JustifyFull is on; Invalidate makes a new value show
      ' at once.
      Invalidate()
    End Set
  End Property

  <Category("Jalnorex")> _
  <Description("均等割付けする場合の右側余白")> _
  <DefaultValue(0)> _
  Public Property JustifyPaddingRight() As Integer
    Get
      Return m_JustifyPaddingRight
    End Get
    Set(ByVal Value As Integer)
      m_JustifyPaddingRight = Value
      Invalidate()
    End Set
  End Property

  ''' <summary>
  ''' The default matches the Arrow cursor set in the constructor, so the designer does not persist
  ''' it as a change.
  ''' </summary>
  <DefaultValue(GetType(Cursor), "Arrow")> _
  Public Overrides Property Cursor() As Cursor
    Get
      Return MyBase.Cursor
    End Get
    Set(ByVal Value As Cursor)
      MyBase.Cursor = Value
    End Set
  End Property


  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  Public Sub New()
    Cursor = Cursors.Arrow
  End Sub

  ''' <summary>標準機能のクリックを無効に（フォームクローズの抑止）</summary>
  Protected Overrides Sub OnClick(ByVal e As EventArgs)
    ' In item help mode the click shows help for the linked control if one was set, otherwise for
    ' the label itself. The base OnClick is skipped, so Click handlers do not run.
    If HelpController.Instance.IsItemHelp Then
      If m_HelpControl Is Nothing Then
        HelpController.Instance.ShowItemHelp(Me)
      Else
        HelpController.Instance.ShowItemHelp(m_HelpControl)
      End If
      Return
    End If
    MyBase.OnClick(e)
  End Sub

  ''' <summary>標準機能のマウスダウンを無効に</summary>
  Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
    ' Mouse-down is swallowed in help mode for the same reason.
    If HelpController.Instance.IsItemHelp Then Return
    MyBase.OnMouseDown(e)
  End Sub

  Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
    m_HelpControl = HelpControl
  End Sub

  Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
    Return m_HelpControl
  End Function

  ''' <summary>
  ''' マウスを合わせた時に、カーソルを?にする
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
    ' SetHelpCursor acts only while help mode is off, and ClearHelpCursor only while it is on. The
    ' cursor must therefore be saved before the mode starts and restored before it ends; otherwise
    ' holdCursor is stale or the Help cursor stays.
    If HelpController.Instance.IsItemHelp Then Return
    ' カーソル設定
    holdCursor = Me.Cursor
    Me.Cursor = Cursors.Help
  End Sub

  ''' <summary>
  ''' マウスを離した時に、カーソルを元に戻す
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
    If HelpController.Instance.IsItemHelp = False Then Return
    Me.Cursor = holdCursor
  End Sub

  ''' <summary>
  ''' Returning True tells the filter the element has been drawn, so the per-character drawing below
  ''' replaces the standard text output.
  ''' </summary>
  Public Function DrawElement(ByVal drawPhase As Infragistics.Win.DrawPhase, ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Boolean Implements Infragistics.Win.IUIElementDrawFilter.DrawElement
    ' 文字を1つ1つ描画（文字間隔指定）

    Dim returnValue As Boolean = True
    Dim graphic As Graphics = drawParams.Graphics
    Dim fontBrush As Brush
    ' Disabled labels are drawn dark gray. Otherwise the Appearance fore color is used, unless it
    ' is empty, in which case the control's ForeColor applies.
    If Me.Enabled = False Then
      fontBrush = New SolidBrush(Color.DarkGray)
    Else
      If Me.Appearance.ForeColor.IsEmpty Then
        fontBrush = New SolidBrush(ForeColor)
      Else
        fontBrush = New SolidBrush(Me.Appearance.ForeColor)
      End If
    End If
    Dim MojiHaba As Single
    Dim StrMoji As String = ""
    ' Drawing starts after the label's padding plus JustifyPaddingLeft.
    Dim defaultLeft As Single = Me.Padding.Width + JustifyPaddingLeft
    Dim defaultTop As Single = 0

    ' Middle and Bottom position the measured height of the whole text; any other setting leaves
    ' the text at the top.
    Select Case Me.Appearance.TextVAlign
      Case VAlign.Middle
        defaultTop = (Me.Height - graphic.MeasureString(Me.Text, Me.Font).Height) / 2
      Case VAlign.Bottom
        defaultTop = Me.Height - graphic.MeasureString(Me.Text, Me.Font).Height
    End Select

    ' TextLineWidth sums each character's measured width, and the space left after both paddings
    ' is split into Length - 1 equal gaps. Example: width 100, Padding.Width 2, no justify padding
    ' and three 12-wide characters give (100 - 4 - 36) / 2 = 30, so the characters start at 2, 44
    ' and 86, and the last ends at 98.
    Dim TextLineWidth As Single = 0
    For intLoop As Integer = 0 To Me.Text.Length - 1
      StrMoji = Me.Text.Chars(intLoop).ToString()
      TextLineWidth += graphic.MeasureString(StrMoji, Me.Font).Width
    Next
    ' 残りの幅を文字数で分割
    MojiHaba = (Me.Width - JustifyPaddingLeft - JustifyPaddingRight - (Me.Padding.Width * 2) - TextLineWidth) / (Me.Text.Length - 1)

    ' 文字を1文字ずつ描画
    For intLoop As Integer = 0 To Me.Text.Length - 1
      ' Each character is drawn, then the position advances by its own width plus the gap. With a
      ' single character the zero-divisor gap is only added after that character is drawn, and
      ' empty text draws nothing.
      StrMoji = Me.Text.Chars(intLoop).ToString()
      ' 文字を描画
      graphic.DrawString(StrMoji, Me.Font, fontBrush, defaultLeft, defaultTop)
      ' つぎの位置を計算
      defaultLeft = defaultLeft + MojiHaba + graphic.MeasureString(StrMoji, Me.Font).Width
    Next intLoop
    ' The brush is created for each draw and released here.
    fontBrush.Dispose()
    Return returnValue
  End Function

  Public Function GetPhasesToFilter(ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Infragistics.Win.DrawPhase Implements Infragistics.Win.IUIElementDrawFilter.GetPhasesToFilter
    ' Only text elements are filtered, at the two listed phases. Every other element gets no
    ' filtered phase and draws normally.
    If TypeOf (drawParams.Element) Is TextUIElementBase Then
      Return DrawPhase.BeforeDrawImageBackground Or DrawPhase.BeforeDrawChildElements
    Else
      Return Nothing
    End If
  End Function
End Class
