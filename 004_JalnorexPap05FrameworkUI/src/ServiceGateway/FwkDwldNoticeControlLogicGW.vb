Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkDwldNoticeControlLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkDwldNoticeControlLogicGW
        ''' <summary>
        ''' Each gateway builds one logic object, and all three methods use it; ReadOnly stops it
        ''' from being replaced after construction.
        ''' </summary>
        Private ReadOnly logic As New FwkDwldNoticeControlLogic

        ''' <summary>
        ''' UseNoticeFlg arrives as a String, not a Boolean, and is passed on unconverted next to
        ''' the IsDownloadType2 switch.
        ''' </summary>
        Public Function DwldNoticeControlInfo(ByVal user As UserContextData, ByVal UseNoticeFlg As String, ByVal IsDownloadType2 As Boolean) As DataSet
            Return logic.DwldNoticeControlInfo(user, UseNoticeFlg, IsDownloadType2)
        End Function
        ''' <summary>
        ''' Both ePAP lookups return the logic layer's DataSet as received; nothing here checks it
        ''' for Nothing or for empty tables.
        ''' </summary>
        Public Function GetePAPInfo(ByVal user As UserContextData) As DataSet
            Return logic.GetePAPInfo(user)
        End Function
        Public Function GetJuyoDispePAPInfo(ByVal UserContext As UserContextData) As DataSet
            Return logic.GetJuyoDispePAPInfo(UserContext)
        End Function
    End Class

End Namespace
