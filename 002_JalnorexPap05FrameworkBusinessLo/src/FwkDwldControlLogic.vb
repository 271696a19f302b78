' Reads the download control setting for the user's JimushoID from DwldControlDac and returns its
' DownloadType as a string code.
Imports System
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("4.0.0")> _
Public Class FwkDwldControlLogic
    Inherits BusinessLogicBase

#Region "[ 公開メソッド ]"

    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     ダウンロード制御情報取得します。</summary>
    '' <param name="user">User情報</param>
    '' <returns>
    ''     制御区分(String)</returns>
    ''-------------------------------------------------------------------------------
    Public Function GetDwldControlInfo(user As UserContextData) As String
        ' 制御対象（通常は管理区分としておく）

        Dim result As String = "9"

        Dim dwldDt As DataSet
        Dim dac As New DwldControlDac()
        dwldDt = dac.GetDwldControl(user.JimushoID, Nothing, Nothing)

        ' Only the first row is used. When the office has no row, the default "9" is returned,
        ' which the comment above describes as the management class.
        If dwldDt.Tables("M_FwkDwldControl").Rows.Count > 0 Then
            result = NullReplace.NStr(dwldDt.Tables("M_FwkDwldControl").Rows(0).Item("DownloadType"))
        End If

        Return result
    End Function

#End Region


End Class
