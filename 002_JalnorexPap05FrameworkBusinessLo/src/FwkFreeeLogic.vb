' Reads and writes FreeeLoginData for one user of the current office through UserInfoDac. It takes
' only JimushoID from the user context, and the user ID comes in as a separate argument.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports System.Data.SqlClient


Public Class FwkFreeeLogic
    Inherits BusinessLogicBase

    Public Function GetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String) As FreeeLoginData
        Dim MyUserInfoConn As New UserInfoDac
        Return MyUserInfoConn.GetFreeeLoginInfo(UserContext.JimushoID, UserID, Nothing, Nothing, 0)
    End Function

    Public Sub SetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal FreeeData As FreeeLoginData)
        Dim MyUserInfoConn As New UserInfoDac
        MyUserInfoConn.SetFreeeLoginInfo(UserContext.JimushoID, UserID, FreeeData, Nothing, Nothing, 0)
    End Sub

End Class
