''' <summary>
''' Handler type whose argument is a QueryNotificationEventArgs, and INotificationEvent uses it.
''' </summary>
Public Delegate Sub NotificationEventHandler(ByVal sender As Object, ByVal e As QueryNotificationEventArgs)
