Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkProcessLoggingLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkProcessLoggingLogicGW
        ''' <summary>
        ''' One logic instance is created per gateway object and is shared by every call made
        ''' through that gateway.
        ''' </summary>
        Private ReadOnly logic As New FwkProcessLoggingLogic

        ''' <summary>
        ''' DeleteDay goes through unchecked, so zero, negative or very large values reach the logic
        ''' as given.
        ''' </summary>
        Public Sub DeleteOldLog(ByVal UserContext As UserContextData, ByVal DeleteDay As Integer)
            logic.DeleteOldLog(UserContext, DeleteDay)
        End Sub
        Public Sub EntryLog(ByVal Context As UserContextData, ByVal LoggingData As ProcessLoggingData, ByVal ClassName As String)
            logic.EntryLog(Context, LoggingData, ClassName)
        End Sub
        ''' <summary>
        ''' The gateway has no Try block, so any exception from the logic reaches the caller
        ''' unchanged.
        ''' </summary>
        Public Function GetStartLogInfo(ByVal UserContext As UserContextData, ByVal CallLogData As ProcessLoggingData) As ProcessLoggingData
            Return logic.GetStartLogInfo(UserContext, CallLogData)
        End Function
    End Class

End Namespace
