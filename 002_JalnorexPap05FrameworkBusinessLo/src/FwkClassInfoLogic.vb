' Returns class-information records wrapped in a ClassInfoResultData, in two variants: one reads
' the UI class list and the other the business-logic class list from ClassInfoDac. Both write
' enter and leave trace entries around a single read, and neither uses the user context.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library.Attribute

Public Class FwkClassInfoLogic
    Inherits BusinessLogicBase

    Public Function GetClassInfoAboutForm(ByVal UserContext As UserContextData) As ClassInfoResultData
        Logger.Instance.WriteTrace(LogLevel.Trace, "enter")
        Dim result As ClassInfoData()
        Dim DaoClass As New ClassInfoDac()
        'クラス情報にのデータを取得
        result = DaoClass.GetUIClassInfoData()
        ' The DAC's array is stored by reference in the result, so an empty or missing array
        ' reaches the caller unchanged.
        Dim ReturnData As New ClassInfoResultData
        ReturnData.ClassInfoDatas = result
        Logger.Instance.WriteTrace(LogLevel.Trace, "leave")
        Return ReturnData
    End Function

    Public Function GetClassInfoAboutBusinessLogic(ByVal UserContext As UserContextData) As ClassInfoResultData
        Logger.Instance.WriteTrace(LogLevel.Trace, "enter")
        Dim result As ClassInfoData()
        Dim DaoClass As New ClassInfoDac()
        'クラス情報にのデータを取得
        result = DaoClass.GetBLClassInfoData()
        Dim ReturnData As New ClassInfoResultData
        ReturnData.ClassInfoDatas = result
        Logger.Instance.WriteTrace(LogLevel.Trace, "leave")
        Return ReturnData
    End Function

End Class
