' While the box has focus it grows to a size computed from MaxLength and MaxRow, switches to a
' fixed font and a 3D border, and is placed so that the chosen corner of its original bounds stays
' put. On Enter it stores the original font, size, border, location and the expanded location in
' the protected fields, and on Leave it restores them. Leave also carries over any move made while
' the box was expanded, so Enter must run before Leave for the stored values to hold anything.
Imports System.ComponentModel


Public Class JalnorexMultiLineTextBox2

#Region " 列挙定義 "

    ''' <summary>
    ''' Names the corner of the original bounds that stays fixed, and the box grows away from it.
    ''' </summary>
    Public Enum ExpansionBasePoint As Integer
        TopLeft
        TopRight
        BottomLeft
        BottomRight
    End Enum

#End Region


#Region " フィールドプロパティ定義 "

    '旧フォント
    Protected holdFont As System.Drawing.Font
    '旧コントロール位置
    Protected holdLocation As System.Drawing.Point
    '旧コントロールサイズ
    Protected holdSize As System.Drawing.Size
    '旧ボーダースタイル
    Protected holdBorderStyle As System.Windows.Forms.BorderStyle
    '拡大後の位置
    Protected holdExpansionLocation As System.Drawing.Point
#End Region


#Region "プロパティ"

    ''' <summary>
    ''' ExpansionBasePoint
    ''' </summary>
    <Category("Jalnorex")> _
    <DefaultValue(0)> _
    <Description("拡大基点を設定します。拡大基点に対し、反対方向に向かって拡大します。")> _
    Public Property ExpansionBasePointSetting() As ExpansionBasePoint

#End Region


#Region " コンストラクタ "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

#Region " メソッド定義 "
    Private Sub JalnorexMultiLineTextBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        holdFont = Me.Font
        holdSize = Me.Size
        holdBorderStyle = Me.BorderStyle

        '変更後の行列数、フォントサイズで計算
        Dim newwidth As Integer = MaxLength * 8 + 7
        ' For example, MaxLength 10 and MaxRow 3 give a width of 10*8+7=87 and a height of
        ' 3*15+2*2+6=55.
        Dim newheigth As Integer = MaxRow * 15 + (MaxRow - 1) * 2 + 6
        Dim newSize As New Size(newwidth, newheigth)
        '新しいフォントに変更
        Me.Font = New Font("ＭＳ ゴシック", 11.25!)
        Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        Me.Size = newSize
        'メモしてから前面に持ってくる。
        holdLocation = Me.Location

        ' Location has not moved yet, so the corners built from it and holdSize describe the
        ' pre-expansion bounds even though Size has already changed.
        Dim topleft As Point = Me.Location
        Dim topright As New Point(Me.Location.X + holdSize.Width, Me.Location.Y)
        Dim bottomleft As New Point(Me.Location.X, Me.Location.Y + holdSize.Height)
        Dim bottomright As New Point(Me.Location.X + holdSize.Width, Me.Location.Y + holdSize.Height)

        'Select ExpansionBasePoint 
        Select Case Me.ExpansionBasePointSetting
            Case ExpansionBasePoint.TopLeft
                Me.Location = topleft
            Case ExpansionBasePoint.TopRight
                ' Subtracting the new Width keeps the old right edge in place: old X 100, old
                ' width 50 and new width 87 give X 63.
                Me.Location = New Point(topright.X - Me.Width, topright.Y)
            Case ExpansionBasePoint.BottomLeft
                Me.Location = New Point(bottomleft.X, bottomleft.Y - Me.Height)
            Case ExpansionBasePoint.BottomRight
                Me.Location = New Point(bottomright.X - Me.Width, bottomright.Y - Me.Height)
        End Select
        ' Stored so that Leave can tell whether the box was moved while it was expanded.
        holdExpansionLocation = Me.Location
        Me.BringToFront()
    End Sub

    Private Sub JalnorexMultiLineTextBox2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.Font = holdFont
        Me.Size = holdSize
        Me.BorderStyle = holdBorderStyle
        Dim widthPlus As Integer
        Dim heigthPlus As Integer
        ' The move made while expanded is added to the restored position, so a shift from X 63 to
        ' X 73 adds 10 to holdLocation.X.
        If Not Me.holdExpansionLocation.X = Me.Location.X Then
            widthPlus = Me.Location.X - Me.holdExpansionLocation.X
        End If
        If Not Me.holdExpansionLocation.Y = Me.Location.Y Then
            heigthPlus = Me.Location.Y - Me.holdExpansionLocation.Y
        End If

        Me.Location = New Point(holdLocation.X + widthPlus, holdLocation.Y + heigthPlus)

    End Sub

#End Region

End Class
