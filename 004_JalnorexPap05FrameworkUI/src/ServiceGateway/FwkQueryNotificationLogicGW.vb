Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkQueryNotificationLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkQueryNotificationLogicGW
        ''' <summary>
        ''' Any state the logic keeps between calls belongs to this gateway instance, so
        ''' SetBaseCondition, SqlConnection, SqlDependencyRestart and BrokerDisconnect must go
        ''' through one gateway to act on the same state.
        ''' </summary>
        Private ReadOnly logic As New FwkQueryNotificationLogic

        Public Sub BrokerDisconnect(ByVal usercontext As UserContextData)
            logic.BrokerDisconnect(usercontext)
        End Sub
        Public Function IsEnabled(ByVal usercontext As UserContextData) As Boolean
            Return logic.IsEnabled(usercontext)
        End Function
        Public Sub SetBaseCondition(ByVal usercontext As UserContextData, ByVal jimushoIDList As String, ByVal naibuIDList As String)
            logic.SetBaseCondition(usercontext, jimushoIDList, naibuIDList)
        End Sub
        ''' <summary>
        ''' SqlConnection is a method name here, not the ADO.NET connection type; isNoConnect is
        ''' passed through as given.
        ''' </summary>
        Public Sub SqlConnection(ByVal usercontext As UserContextData, ByVal isNoConnect As Boolean)
            logic.SqlConnection(usercontext, isNoConnect)
        End Sub
        ''' <summary>
        ''' instanceObject and methodName go through unchecked, so the gateway does not confirm that
        ''' the named method exists.
        ''' </summary>
        Public Sub SqlDependencyRestart(ByVal usercontext As UserContextData, ByVal instanceObject As Object, ByVal methodName As String)
            logic.SqlDependencyRestart(usercontext, instanceObject, methodName)
        End Sub
    End Class

End Namespace
