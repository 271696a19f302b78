' Reads and replaces stored voucher scan data for two scopes, the office (Jimusho) and the client
' (Komonsaki). Every call builds a new ShohyoDac and keeps no state between calls. Each setter
' replaces the scan for its scope rather than adding one: it deletes the existing scan before
' inserting the new bytes.
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' 証憑マスタ
''' </summary>
''' <remarks>
''' 証憑マスタのロジッククラス
''' </remarks>
Public Class FwkShohyoLogic
	Inherits BusinessLogicBase

       ''' <summary>
       ''' 事務所証憑スキャンデータを帰します。
       ''' </summary>
       Public Function GetJimushoShohyo(ByVal userContext As Jalnorex.Pap05.Framework.Data.UserContextData) As System.Data.DataSet

           Dim ShohyoDac As New ShohyoDac
           ' Returns the DataSet exactly as ShohyoDac produces it; only the user context selects
           ' the rows.
           Return ShohyoDac.Select_JimushoShohyo(userContext, Nothing, Nothing, 0)

       End Function

       ''' <summary>
       ''' 顧問先証憑スキャンデータを帰します。
       ''' </summary>
       Public Function GetKomonsakiShohyo(ByVal userContext As Jalnorex.Pap05.Framework.Data.UserContextData) As System.Data.DataSet

           Dim ShohyoDac As New ShohyoDac
           Return ShohyoDac.Select_KomonsakiShohyo(userContext, Nothing, Nothing, 0)

       End Function

	''' <summary>
	''' 事務所証票のスキャンデータを保存します。
	''' </summary>
	''' <param name="image">証票のスキャンデータ</param>
	Public Sub SetJimushoShohyo(ByVal userContext As Jalnorex.Pap05.Framework.Data.UserContextData, ByVal image As Byte())

           Dim ShohyoDac As New ShohyoDac
           ' The delete runs first, so the insert that follows leaves the given image in place of
           ' the scan stored for this context.
           ShohyoDac.Delete_JimushoShohyo(userContext, Nothing, Nothing, 0)
           ShohyoDac.Insert_JimushoShohyo(userContext, image, Nothing, Nothing, 0)

	End Sub

	''' <summary>
       ''' 顧問先証票のスキャンデータを保存します。
	''' </summary>
	''' <param name="image">証票のスキャンデータ</param>
	Public Sub SetKomonsakiShohyo(ByVal userContext As Jalnorex.Pap05.Framework.Data.UserContextData, ByVal image As Byte())

           Dim ShohyoDac As New ShohyoDac
           ShohyoDac.Delete_KomonsakiShohyo(userContext, Nothing, Nothing, 0)
           ShohyoDac.Insert_KomonsakiShohyo(userContext, image, Nothing, Nothing, 0)

	End Sub

End Class
