Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkFolderSettingLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkFolderSettingLogicGW
        Private ReadOnly logic As New FwkFolderSettingLogic

        Public Function GetFolderPath(ByVal MyContext As UserContextData, ByVal ColumnName As String) As String
            Return logic.GetFolderPath(MyContext, ColumnName)
        End Function
        Public Sub SetFolderPath(ByVal MyContext As UserContextData, ByVal ColumnName As String, ByVal FolderPath As String)
            logic.SetFolderPath(MyContext, ColumnName, FolderPath)
        End Sub
    End Class

End Namespace
