''' <summary>
''' NewWindow3 of the browser: the new window's dispatch object (a handler may hand another
''' back), the URL of the frame that asked and the URL to open. Cancel keeps the window from
''' opening.
''' </summary>
Public Class WebBrowserNewWindow3EventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Public Sub New(ByVal ppDisp As Object, ByVal bstrUrlContext As String, ByVal bstrUrl As String)
        Me.ppDisp = ppDisp
        Me.bstrUrlContext = bstrUrlContext
        Me.bstrUrl = bstrUrl
    End Sub

    Public Property ppDisp As Object

    Public ReadOnly Property bstrUrlContext As String

    Public ReadOnly Property bstrUrl As String

End Class
