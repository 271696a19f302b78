''' <summary>
''' Delegate for handlers receiving a WebBrowserNewWindow3EventArgs along with the raising object.
''' </summary>
Public Delegate Sub WebBrowserNewWindow3EventHandler(ByVal sender As Object, ByVal e As WebBrowserNewWindow3EventArgs)
