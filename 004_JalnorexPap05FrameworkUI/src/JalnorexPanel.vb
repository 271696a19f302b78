' A panel tagged with ClassVersion that passes a wheel event to its own scrolling only while a
' vertical scroll bar is shown, and repaints synchronously after each scroll.
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("11.7.0")> Public Class JalnorexPanel
    Inherits Panel

    Sub New()

    End Sub

    ''' <summary>
    ''' 先祖コントロールとマウス動作の競合を防ぐためOnMouseWheelを発動。
    ''' </summary>
    ''' <param name="e">消費するイベント</param>
    ''' <remarks></remarks>
    Public Sub MouseWheelControll(ByVal e As MouseEventArgs)
        If Me.VScroll Then
            ' Without a vertical scroll bar, the wheel event is not processed here at all.
            MyBase.OnMouseWheel(e)
        End If
    End Sub

    Protected Overrides Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)
        MyBase.OnScroll(se)
        ' Forces invalidated areas to paint immediately so the content keeps up with the scroll.
        Update()
    End Sub
End Class
