' Passes module-download queries to data-access objects: each method creates a fresh object and
' returns its result unchanged, reading system information for the user's office, the update
' history of one subsystem, or the HasUpdateNoticeKbn flag. No state is kept between calls.
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library

Public Class FwkModuleDownLoadLogic
	Inherits BusinessLogicBase

#Region "Method"

	''' <summary>
	''' システム管理情報からデータを取得する
	''' </summary>
	''' <param name="UserContext"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetSystemInfo(ByVal UserContext As UserContextData) As DataSet
		Dim da As SystemInfoDac = New SystemInfoDac()
           Return da.GetSystemInfo(UserContext.JimushoID, Nothing, Nothing, 0)

	End Function

	''' <summary>
	''' [履歴]データの取得
	''' </summary>
	''' <param name="UserContext"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetUpdateHistory(ByVal UserContext As UserContextData, ByVal SubSystemID As String) As DataSet
		Dim da As ModuleDownLoadDac = New ModuleDownLoadDac
		Return da.GetUpdateHistory(UserContext.JimushoID, SubSystemID)
	End Function

	''' <summary>
	''' The whole user context goes down to the data-access call, not just the office ID as in the
	''' other two methods.
	''' </summary>
	Public Function HasUpdateNoticeKbn(ByVal UserContext As UserContextData) As Boolean
		Dim da As SystemInfoDac = New SystemInfoDac
		Return da.HasUpdateNoticeKbn(UserContext)
	End Function

#End Region

End Class
