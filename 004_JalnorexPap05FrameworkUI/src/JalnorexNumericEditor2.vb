' Enlarges the editor while it has focus and puts it back when focus leaves. On Enter it saves the
' font, size, border style and location into the hold fields. It then applies a larger font, a 3D
' border and a size derived from DisplayFormat.Digit, and shifts the control so the corner chosen
' by ExpansionBasePointSetting stays where it was. On Leave it restores the saved values and
' carries over any move made while enlarged. Leave relies on the hold fields that Enter filled, so
' the two handlers must run in that order.
Imports System.ComponentModel

Public Class JalnorexNumericEditor2

#Region "クラス独自で使用するメンバー変数"
    ''' <summary>
    ''' Appearance saved on Enter so that Leave can restore it; the location is kept separately
    ''' because Enter may move the control.
    ''' </summary>
    Protected holdFont As Font
    Protected holdLocation As Point
    Protected holdSize As Size
    Protected holdBorderStyle As BorderStyle
    ''' <summary>
    ''' Location right after enlarging; Leave compares against it to see whether the control was
    ''' moved while focused.
    ''' </summary>
    Protected holdExpansionLocation As Point
#End Region

#Region "Essamテキストボックス拡張用クラスプロパティ定義"
    ''' <summary>
    ''' 拡大基点が何処を起点に広がるかを設定できます。
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ExpansionBasePoint
        ''' <summary>
        ''' 左上基点
        ''' </summary>
        ''' <remarks></remarks>
        TopLeft
        ''' <summary>
        ''' 右上基点
        ''' </summary>
        ''' <remarks></remarks>
        TopRight
        ''' <summary>
        ''' 左下基点
        ''' </summary>
        ''' <remarks></remarks>
        BottomLeft
        ''' <summary>
        ''' 右下基点
        ''' </summary>
        ''' <remarks></remarks>
        BottomRight
    End Enum

    ''' <summary>
    ''' Starts as TopLeft, the enum's first (zero) value, which matches the DefaultValue attribute
    ''' on the property.
    ''' </summary>
    Private _ExpansionBasePointSetting As ExpansionBasePoint
    ''' <summary>
    ''' 拡大基点を設定します。拡大基点に対し、<br />
    ''' 反対方向に向かって拡大します。
    ''' </summary>
    <DefaultValue(ExpansionBasePoint.TopLeft)> _
    <Description("拡大基点を設定します。拡大基点に対し、反対方向に向かって拡大します。")> _
    <System.ComponentModel.Category("Jalnorex")> _
    Public Property ExpansionBasePointSetting() As ExpansionBasePoint
        Get
            Return _ExpansionBasePointSetting
        End Get
        Set(ByVal value As ExpansionBasePoint)
            _ExpansionBasePointSetting = value
        End Set
    End Property


#End Region

#Region "フォーカス取得時・喪失時のコントロールサイズ拡大・縮小用メソッド"
    '*****************************************************************
    ' MethodName   : フォーカス取得時・喪失時のコントロールサイズ拡大・縮小用メソッド
    ' Description  : フォーカス取得時・喪失時のコントロールサイズ拡大・縮小用メソッド
    ' Parameter    : 
    '                
    ' ReturnValue  : なし
    '*****************************************************************
    ''' <summary>
    ''' フォーカス取得時・喪失時のコントロールサイズ拡大・縮小用メソッド
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub JalnorexNumericEditor2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        holdFont = Me.Font
        holdSize = Me.Size
        holdBorderStyle = Me.BorderStyle

        Dim Width As Integer
        Dim Height As Integer
        Dim sz As Size

        ' Width grows by 8 per unit of Len(DisplayFormat.Digit) plus 15; for example, a length of
        ' 5 gives 5*8+15 = 55 with the fixed height of 22.
        Width = Len(DisplayFormat.Digit) * 8 + 15
        Height = 22

        sz = New Size(Width, Height)

        ' Captured before any move, so every corner case restores from the pre-enlargement
        ' position.
        holdLocation = Me.Location
        Font = New Font("ＭＳ ゴシック", 11.25!)
        Me.BorderStyle = BorderStyle.Fixed3D
        Me.Size = sz

        Select Case Me.ExpansionBasePointSetting
            Case ExpansionBasePoint.TopLeft
                holdLocation = Me.Location
            Case ExpansionBasePoint.TopRight
                ' Keeps the right edge fixed. For example, with X=100, an old width of 40 and a
                ' new width of 55, X becomes 100-55+40 = 85 and the right edge stays at 140.
                Me.Location = New Point(Me.Location.X - Me.Width + holdSize.Width, Me.Location.Y)
            Case ExpansionBasePoint.BottomLeft
                holdLocation = Me.Location
                ' Keeps the bottom edge fixed by moving up by the growth in height.
                Me.Location = New Point(Me.Location.X, Me.Location.Y - Me.Height + holdSize.Height)
            Case ExpansionBasePoint.BottomRight
                Me.Location = New Point(Me.Location.X - Me.Width + holdSize.Width, Me.Location.Y - Me.Height + holdSize.Height)
        End Select

        holdExpansionLocation = Me.Location
        ' Raised so the enlarged editor draws over neighbouring controls it now overlaps.
        Me.BringToFront()
    End Sub

    Private Sub JalnorexNumericEditor2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        Dim enterFont As Font = Me.Font
        Me.Font = holdFont
        ' The enlarged font is created in Enter, so it is released here once the saved font is
        ' back; it is only disposed when it is a different object.
        If enterFont IsNot holdFont Then enterFont.Dispose()
        Me.Size = holdSize
        Me.BorderStyle = holdBorderStyle

        Dim moveX, moveY As Integer

        ' If the control was not moved while enlarged, moveX stays 0 and the original X is
        ' restored exactly.
        If holdExpansionLocation.X <> Me.Location.X Then
            moveX = Me.Location.X - holdExpansionLocation.X
        End If

        If holdExpansionLocation.Y <> Me.Location.Y Then
            moveY = Me.Location.Y - holdExpansionLocation.Y
        End If

        ' Returns to the pre-enlargement position plus any offset applied during focus, e.g. saved
        ' X 100 with a 10-pixel shift gives 110.
        Me.Location = New Point(holdLocation.X + moveX, holdLocation.Y + moveY)

    End Sub
#End Region


End Class
