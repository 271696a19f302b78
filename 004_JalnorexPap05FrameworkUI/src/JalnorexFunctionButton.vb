' Draws a function-key button whose caption and left-side image switch between a normal set and a
' shifted set. The four image and text properties only store a value and request a repaint. The
' Paint handler then chooses the set by the shift flag that ChangeShiftKey records, enables or
' disables the button by whether the chosen caption is empty, and draws the image followed by the
' centred caption. Resizing also repaints, and SetMyToolTip attaches a single tooltip that is
' created on first use.
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Infragistics.Win.Misc

''' <summary>
''' JalnorexFunctionButton
''' </summary>
<ClassVersionAttribute("10.0.0")> _
Public Class JalnorexFunctionButton
    Inherits JalnorexButton

    ''' <summary>定数定義：ボタン上の左右のマージン幅</summary>
    Private Const ConstImageMargin As Integer = 1

    ''' <summary>
    ''' Caption and image for the current paint, overwritten from the shift or normal set at the
    ''' start of every Paint, so they carry nothing between paints.
    ''' </summary>
    Private m_ButtonText As String
    Private m_FuncButtonText As String
    Private m_ShiftButtonText As String
    Private m_BtnBackImage As Image = Nothing
    Private m_FunctionImage As Image
    Private m_ShiftImage As Image
    ''' <summary>
    ''' Set only by ChangeShiftKey, and read only by Paint to pick the shift text and image.
    ''' </summary>
    Private m_OnShift As Boolean = False

    ''' <summary>ツールチップ用変数</summary>
    Private m_MyToolTip As ToolTip

    ''' <summary>
    ''' ファンクションキーに表示する画像を設定する
    ''' </summary>
    ''' <value>画像イメージ</value>
    ''' <returns>現在の画像イメージ</returns>
    <Description("ファンクションキーに表示する画像"), Category("Jalnorex")> _
    Public Property FunctionImage() As Image
        Get
            Return m_FunctionImage
        End Get
        Set(ByVal Value As Image)
            ' Invalidating makes the next Paint pick up the new value; the other three setters do
            ' the same.
            m_FunctionImage = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' シフトキー押下時にファンクションキーに表示する画像を設定する
    ''' </summary>
    ''' <value>画像イメージ</value>
    ''' <returns>現在の画像イメージ</returns>
    <Description("シフトキー押下時にファンクションキーに表示する画像"), Category("Jalnorex")> _
    Public Property ShiftImage() As Image
        Get
            Return m_ShiftImage
        End Get
        Set(ByVal Value As Image)
            m_ShiftImage = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ファンクションキーに表示するテキストを設定する
    ''' </summary>
    ''' <value>テキスト文字列</value>
    ''' <returns>現在のテキスト文字列</returns>
    <Description("ファンクションキーに表示する文字列"), Category("Jalnorex"), DefaultValue("")> _
    Public Property FunctionButtonText() As String
        Get
            Return m_FuncButtonText
        End Get
        Set(ByVal Value As String)
            m_FuncButtonText = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' シフトキー押下時にファンクションキーに表示するテキストを設定する
    ''' </summary>
    ''' <value>テキスト文字列</value>
    ''' <returns>現在のテキスト文字列</returns>
    <Description("シフトキー押下時にファンクションキーに表示する文字列"), Category("Jalnorex"), DefaultValue("")> _
    Public Property ShiftButtonText() As String
        Get
            Return m_ShiftButtonText
        End Get
        Set(ByVal Value As String)
            m_ShiftButtonText = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' ボタンの強調表示を設定 または取得する
    ''' </summary>
    ''' <value>表示・非表示を設定するBoolean値</value>
    ''' <returns>表示・非表示を示すBoolean値</returns>
    <Description("ボタンの強調表示を設定 または取得する"), Category("Jalnorex"), DefaultValue(False)> _
    Public Property IsHighlight() As Boolean = False

    ''' <summary>
    ''' ボタンの強調表示の色を設定 または取得する
    ''' </summary>
    ''' <value>色</value>
    ''' <returns>現在の色</returns>
    <Description("ボタンの強調表示の色を設定 または取得する"), Category("Jalnorex"), DefaultValue(GetType(Color), "OrangeRed")> _
    Public Property HighlightColor() As Color = Color.OrangeRed

    Private Sub JalnorexFunctionButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim locFuncID As JalnorexFunctionButton
        Dim bText As StringFormat
        Dim txtBrush As Brush
        Dim m_TextFont As Font
        Dim txtRect As RectangleF

        locFuncID = sender

        If m_OnShift Then
            m_ButtonText = m_ShiftButtonText
            m_BtnBackImage = m_ShiftImage
        Else
            m_ButtonText = m_FuncButtonText
            m_BtnBackImage = m_FunctionImage
        End If
        ' If the chosen set has no image, the sender's FunctionImage is used, so a shifted button
        ' without a ShiftImage still shows its normal image.
        If m_BtnBackImage Is Nothing Then
            m_BtnBackImage = locFuncID.FunctionImage
        End If
        ' In VB a Nothing string compares equal to "", so an unset caption disables the button
        ' just like an empty one. The enabled state is recomputed from the caption on every paint.
        If m_ButtonText = "" Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If

        ' 画像が設定されている場合は、ボタンの描画を行う。
        If Not m_BtnBackImage Is Nothing Then
            ' The image sits 2 px in from the left and is centred vertically by integer division:
            ' a 30 px high area with a 16 px image places it 7 px below the top.
            Dim locPoint As Point
            '描画座標計算
            locPoint = New Point(locFuncID.DisplayRectangle.Left + (ConstImageMargin * 2), locFuncID.DisplayRectangle.Top + ((locFuncID.DisplayRectangle.Height - m_BtnBackImage.Height) \ 2))
            ' 画像描画
            e.Graphics.DrawImage(m_BtnBackImage, locPoint)
        End If

        ' 文字列描画(中央）
        bText = New StringFormat
        bText.Alignment = StringAlignment.Center
        bText.LineAlignment = StringAlignment.Center
        m_TextFont = locFuncID.Font

        ' Highlight colour and bold apply only while enabled; a disabled button always uses the
        ' system grey text colour.
        If Me.Enabled Then
            If Me.IsHighlight = True Then
                txtBrush = New System.Drawing.SolidBrush(Me.HighlightColor)   ' 文字色を指定色に設定する
                m_TextFont = New Font(m_TextFont, FontStyle.Bold)             ' 文字を太字に設定する
            Else
                txtBrush = New System.Drawing.SolidBrush(locFuncID.ForeColor) ' 文字色を戻す
            End If
        Else
            txtBrush = New System.Drawing.SolidBrush(SystemColors.GrayText)
        End If

        If Not m_BtnBackImage Is Nothing Then
            ' The text area starts just right of the image: an 80 px wide button with a 16 px
            ' image gives x 17 and width 62, with a 1 px band kept at top and bottom.
            txtRect = New RectangleF(m_BtnBackImage.Width + ConstImageMargin, 1, locFuncID.Width - (m_BtnBackImage.Width + (ConstImageMargin * 2)), locFuncID.Height - (1 * 2))
        Else
            txtRect = New RectangleF(1, 1, locFuncID.Width - (1 * 2), locFuncID.Height - (1 * 2))
        End If

        e.Graphics.DrawString(m_ButtonText, m_TextFont, txtBrush, txtRect, bText)
        txtBrush.Dispose()
        bText.Dispose()
        ' Only the bold copy made for highlighting is disposed; the control's own Font must stay
        ' alive.
        If m_TextFont IsNot locFuncID.Font Then
            m_TextFont.Dispose()
        End If

    End Sub

    Private Sub JalnorexFunctionButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Image position and text area both depend on the size, so the whole button is repainted.
        Me.Invalidate()
    End Sub

    Public Sub ChangeShiftKey(ByVal ShiftKeyStatus As Boolean)
        m_OnShift = ShiftKeyStatus
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' ボタンに表示するツールチップを設定する
    ''' </summary>
    ''' <param name="TipText">表示するテキスト</param>
    Public Sub SetMyToolTip(ByVal TipText As String)
        ' One ToolTip is created on the first call and reused; later calls only replace this
        ' button's text.
        If m_MyToolTip Is Nothing Then
            m_MyToolTip = New ToolTip()

            ' ToolTipの各プロパティを設定する
            '   ToolTipの持続時間を5秒に設定する
            '   ToolTipが表示されるまでの時間を100ミリ秒に設定する
            m_MyToolTip.AutoPopDelay = 5000
            m_MyToolTip.InitialDelay = 100
        End If

        m_MyToolTip.SetToolTip(Me, TipText)

    End Sub

End Class
