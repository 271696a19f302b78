Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkMessageBoardLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkMessageBoardLogicGW
        ''' <summary>
        ''' All six message board calls share this one logic object, which is created with the
        ''' gateway.
        ''' </summary>
        Private ReadOnly logic As New FwkMessageBoardLogic

        ''' <summary>
        ''' The untyped ArrayList of board GUIDs is passed on unchecked; the Integer count or status
        ''' from the logic layer is returned directly.
        ''' </summary>
        Public Function DeleteData(ByVal userContext As UserContextData, ByVal MessageBoardGUIDList As ArrayList) As Integer
            Return logic.DeleteData(userContext, MessageBoardGUIDList)
        End Function
        Public Function GetData(ByVal userContext As UserContextData) As DataSet
            Return logic.GetData(userContext)
        End Function
        ''' <summary>
        ''' A single String for the status bar is returned, rather than the DataSet that GetData
        ''' gives.
        ''' </summary>
        Public Function GetDataForStatusBar(ByVal userContext As UserContextData) As String
            Return logic.GetDataForStatusBar(userContext)
        End Function
        ''' <summary>
        ''' Title and contents are both Strings, so their order matters. The String result of the
        ''' insert is returned to the caller unchanged.
        ''' </summary>
        Public Function InsertBoard(ByVal userContext As UserContextData, ByVal title As String, ByVal contents As String, ByVal jimushoNameAddKbn As Boolean) As String
            Return logic.InsertBoard(userContext, title, contents, jimushoNameAddKbn)
        End Function
        ''' <summary>
        ''' MessageBoardGUID comes before title and contents; all three are Strings, so argument
        ''' order must be kept.
        ''' </summary>
        Public Function UpdateBoard(ByVal userContext As UserContextData, ByVal MessageBoardGUID As String, ByVal title As String, ByVal contents As String, ByVal jimushoNameAddKbn As Boolean) As Integer
            Return logic.UpdateBoard(userContext, MessageBoardGUID, title, contents, jimushoNameAddKbn)
        End Function
        ''' <summary>
        ''' The DataSet is handed over by reference, so the logic layer works on the caller's own
        ''' object.
        ''' </summary>
        Public Function UpdateUser(ByVal userContext As UserContextData, ByVal ds As DataSet) As Integer
            Return logic.UpdateUser(userContext, ds)
        End Function
    End Class

End Namespace
