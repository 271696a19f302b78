' Lets screens subscribe to data-change push notifications and forwards matching change rows to
' them. Each FwkQueryNotificationUtil instance is one subscriber. Connect builds a key from the
' office ID in the user context plus the internal ID, subsystem ID, version and identifier, and
' registers it with the singleton FwkQueryNotification. Disconnect drops that subscriber's
' entries. The singleton keeps one shared map of keys to owners and rebuilds the gateway's filter
' condition on every add and remove. The first add starts the gateway connection, and removing the
' last entry shuts it down. NotificationEvent, whose name is handed to the gateway, looks up each
' incoming row's key and raises the owner's event asynchronously.
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Reflection

''' <summary>
''' N+1問い合わせに通知するクラス
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class FwkQueryNotificationUtil

    Implements INotificationEvent

    ''' <summary>
    ''' Nothing here raises this event with RaiseEvent; FwkQueryNotification.NotificationEvent reads
    ''' its handler field by reflection and invokes it.
    ''' </summary>
    Public Event NotificationEvent As NotificationEventHandler Implements INotificationEvent.NotificationEvent

    ''' <summary>
    ''' Disconnect matches entries against this context's JimushoID and Komonsaki.NaibuID, and
    ''' NotificationEvent compares its User.UserID with the row's UserID.
    ''' </summary>
    Friend usercontext As UserContextData

    Public Function IsEnabled(ByVal usercontext As UserContextData) As Boolean
        Return FwkQueryNotification.Instance.IsEnabled(usercontext)
    End Function

    Public Function Connect(ByVal usercontext As UserContextData, _
                            ByVal naibuID As Integer, _
                            ByVal subSystemID As String, _
                            ByVal subSystemVersion As Integer, _
                            ByVal identifier As String) As Boolean
        ' Kept on the instance before registering so the singleton can read it back later through
        ' the SendInfo owner.
        Me.usercontext = usercontext
        Dim Notification As New FwkQueryNotificationUtil.NotificationRegisterInfo()
        Notification.JimushoID = usercontext.JimushoID
        Notification.NaibuID = naibuID
        Notification.SubSystemID = subSystemID
        Notification.SubSystemVersion = subSystemVersion
        Notification.Identifier = identifier

        ' True means an identical key was already registered, so nothing was added; False means a
        ' new registration.
        Return FwkQueryNotification.Instance.AddNotification(usercontext, Notification, Me)
    End Function

    Public Sub Disconnect()
        FwkQueryNotification.Instance.Disconnect(Me)
    End Sub


    ''' <summary>
    ''' Used as the Dictionary key; default structure equality compares all five fields by value. A
    ''' second Connect with the same five values, even from another instance, therefore returns True
    ''' and is not registered.
    ''' </summary>
    Friend Structure NotificationRegisterInfo
        Public JimushoID As String
        Public NaibuID As Integer
        Public SubSystemID As String
        Public SubSystemVersion As Integer
        Public Identifier As String
    End Structure


End Class

''' <summary>
''' N+1問い合わせ通知するイベント引数クラス
''' </summary>
''' <remarks></remarks>
Public Class QueryNotificationEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' Filled from the row columns Identifier and Paramater1 to Paramater3 of the change row that
    ''' triggered the event.
    ''' </summary>
    Public Property Identifier As String
    Public Property Paramater1 As String
    Public Property Paramater2 As String
    Public Property Paramater3 As String
End Class


''' <summary>
''' N+1問い合わせに通知するクラス
''' </summary>
''' <remarks>TcpServerにデータ変更通知イベントをすると</remarks>
Friend NotInheritable Class FwkQueryNotification

    ''' <summary>
    ''' Maps each registered key to its owning subscriber. Add, remove and lookup are done inside
    ''' SyncLock on this dictionary.
    ''' </summary>
    Private notificationData As New Dictionary(Of FwkQueryNotificationUtil.NotificationRegisterInfo, SendInfo)
    ''' <summary>
    ''' True before the first registration and again after the last removal. It decides whether
    ''' SqlDependencyRestart runs and is passed to SqlConnection.
    ''' </summary>
    Private isNoConnect As Boolean = True

    Private notificationLogic As New FwkQueryNotificationLogicGW

    ''' <summary>
    ''' A copy of the first caller's context is taken once and used for every gateway call
    ''' afterwards. Later Connect calls only contribute their key fields.
    ''' </summary>
    Private m_UserContext As UserContextData

    ''' <summary>
    ''' 通知通過用インスタンスメソッド
    ''' </summary>
    ''' <remarks>通知に用いるインスタンス</remarks>
    Private Shared m_FwkQueryNotification As New FwkQueryNotification()

    ''' <summary>
    ''' プライベートコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' シングルトンクラス
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend Shared ReadOnly Property Instance() As FwkQueryNotification
        Get
            Return m_FwkQueryNotification
        End Get
    End Property

    Friend Function IsEnabled(ByVal usercontext As UserContextData) As Boolean
        Return notificationLogic.IsEnabled(usercontext)
    End Function

    ''' <summary>
    ''' 通知を登録する
    ''' </summary>
    ''' <param name="Notification">通知の登録内容</param>
    ''' <param name="method">通知を受信するイベント</param>
    ''' <returns>登録するパラメータが重複した場合True。重複しない場合False</returns>
    ''' <remarks></remarks>
    Friend Function AddNotification(ByVal usercontext As UserContextData, _
                                    ByVal Notification As FwkQueryNotificationUtil.NotificationRegisterInfo, _
                                    ByVal method As FwkQueryNotificationUtil) As Boolean

        ' The copy is made only once, so the context of the first registering screen stays in use.
        If m_UserContext Is Nothing Then
            m_UserContext = FormController.Instance.Copy2NewUserContext(usercontext)
        End If

        ' A duplicate key returns True without touching the gateway or the filter condition.
        If Not notificationData.ContainsKey(Notification) Then
            SyncLock notificationData
                notificationData.Add(Notification, New SendInfo With {.Method = method})
            End SyncLock
            ' The condition is rebuilt before connecting so the new key is already included in the
            ' filter.
            SetBaseCondition()
            If isNoConnect Then
                ' Runs only when no connection is active, handing the gateway the singleton and
                ' the handler method name.
                notificationLogic.SqlDependencyRestart(m_UserContext, m_FwkQueryNotification, "NotificationEvent")
            End If
            ' isNoConnect is passed before it is cleared, so the gateway can tell a first
            ' connection from a later one.
            notificationLogic.SqlConnection(m_UserContext, isNoConnect)
            isNoConnect = False
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 通知を解除する
    ''' </summary>
    ''' <param name="method">通知を受信している機能のイベント</param>
    ''' <remarks></remarks>
    Friend Sub Disconnect(ByVal method As FwkQueryNotificationUtil)
        ' Matches are collected first and removed afterwards, because a Dictionary cannot be
        ' changed while it is being enumerated.
        Dim removeList As New List(Of FwkQueryNotificationUtil.NotificationRegisterInfo)

        ' An entry matches only if its owner is this instance and its key's office and internal
        ' IDs equal the owner's current context. For example, a key registered with naibuID 5
        ' while Komonsaki.NaibuID is 7 is left in place.
        For Each keyValue As KeyValuePair(Of FwkQueryNotificationUtil.NotificationRegisterInfo, SendInfo) _
                               In From item In notificationData
                                  Where item.Value.Method Is method AndAlso _
                                        item.Key.JimushoID = method.usercontext.JimushoID AndAlso _
                                        item.Key.NaibuID = method.usercontext.Komonsaki.NaibuID

            removeList.Add(keyValue.Key)
        Next

        SyncLock notificationData
            For Each removeInfo As FwkQueryNotificationUtil.NotificationRegisterInfo In removeList
                ' Keys already gone by the time the lock is taken are skipped.
                If notificationData.ContainsKey(removeInfo) Then
                    notificationData.Remove(removeInfo)
                End If
            Next
        End SyncLock

        ' With the last entry gone, the broker is closed and the flag is reset so the next
        ' AddNotification restarts the dependency.
        If 0 = notificationData.Count Then
            isNoConnect = True
            notificationLogic.BrokerDisconnect(m_UserContext)
        Else
            SetBaseCondition()
        End If
    End Sub

    ''' <summary>
    ''' 通知ベースとなるSQL文字列作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetBaseCondition()
        ' Office IDs become distinct SQL string literals with embedded quotes doubled. For
        ' example, offices A, A and B'C give 'A','B''C'.
        Dim juhatushoIDCondition As List(Of String) _
            = (From searchitem In notificationData.Select(Function(x) "'" & Replace(x.Key.JimushoID, "'", "''") & "'") Distinct).ToList()
        Dim naibuIDCondition As List(Of String) = (From searchitem In notificationData.Select(Function(x) x.Key.NaibuID.ToString) Distinct).ToList()

        ' 通知時に内部管理者ＩＤ「0」をDelete通知として受け付ける
        naibuIDCondition.Add("0")

        ' Lists are joined with commas. For example, internal IDs 5, 5 and 9 give "5,9,0" after
        ' the extra 0 is appended.
        notificationLogic.SetBaseCondition(m_UserContext, String.Join(",", juhatushoIDCondition.ToArray), _
                                                        String.Join(",", naibuIDCondition.ToArray))

        Return
    End Sub

    ''' <summary>
    ''' Any exception is logged as a warning, and it also stops processing of the remaining rows.
    ''' </summary>
    Private Sub NotificationEvent(ByVal ds As DataSet)
        Try
            ' Every row of the first table must carry the key columns plus UserID and the three
            ' parameter columns. A DBNull in any of them makes CStr or CInt throw into the Catch.
            For Each row As DataRow In ds.Tables(0).Rows
                Dim notificationInfo As New FwkQueryNotificationUtil.NotificationRegisterInfo()
                notificationInfo.JimushoID = CStr(row("JimushoID"))
                notificationInfo.NaibuID = CInt(row("NaibuID"))
                notificationInfo.SubSystemID = CStr(row("SubSystemID"))
                notificationInfo.SubSystemVersion = CInt(row("SubSystemVersion"))
                notificationInfo.Identifier = CStr(row("Identifier"))

                Dim info As SendInfo
                Dim found As Boolean
                SyncLock notificationData
                    ' The key rebuilt from the row must equal a registered key on all five fields
                    ' to be found.
                    found = notificationData.TryGetValue(notificationInfo, info)
                End SyncLock
                If found Then
                    ' Changes made by the subscriber's own user are not reported back to that
                    ' user.
                    If CStr(row("UserID")) <> info.Method.usercontext.User.UserID Then

                        Dim evt As EventInfo = GetType(FwkQueryNotificationUtil).GetEvent("NotificationEvent", BindingFlags.Instance Or _
                                                                                                              BindingFlags.Public Or _
                                                                                                              BindingFlags.NonPublic)


                        ' The first non-public instance field of the handler's delegate type on
                        ' the subscriber class is taken as the field holding the event's current
                        ' subscribers.
                        Dim handlerField As FieldInfo = _
                            (From field As FieldInfo In evt.DeclaringType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic) Where field.FieldType Is GetType(NotificationEventHandler)).FirstOrDefault()

                        If Not handlerField Is Nothing Then
                            Dim notificationHandler As NotificationEventHandler = CType(handlerField.GetValue(info.Method), NotificationEventHandler)
                            Dim args As New QueryNotificationEventArgs()
                            args.Identifier = CStr(row("Identifier"))
                            args.Paramater1 = CStr(row("Paramater1"))
                            args.Paramater2 = CStr(row("Paramater2"))
                            args.Paramater3 = CStr(row("Paramater3"))
                            ' BeginInvoke runs the handlers asynchronously off the caller's
                            ' thread, so UI handlers must marshal back themselves. The sender
                            ' passed is the Type object, not the subscriber.
                            notificationHandler.BeginInvoke(GetType(FwkQueryNotificationUtil), args, Nothing, Nothing)
                        End If
                    End If
                End If
            Next row
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Warn, "プッシュ通知取得イベントで例外が発生しました。" + System.Environment.NewLine + ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the subscriber instance that owns a registration, so Disconnect and NotificationEvent
    ''' can reach its context and event.
    ''' </summary>
    Friend Structure SendInfo
        Public Method As FwkQueryNotificationUtil
    End Structure

End Class
