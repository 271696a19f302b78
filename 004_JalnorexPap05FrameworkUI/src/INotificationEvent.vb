''' <summary>
''' Friend interface, visible only within this assembly, that exposes a single NotificationEvent.
''' </summary>
Friend Interface INotificationEvent

    Event NotificationEvent As NotificationEventHandler

End Interface
