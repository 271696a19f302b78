' Gathers notice and version information for the user's office from DwldNoticeControlDac.
' GetJuyoDispePAPInfo builds one DataSet in stages: the DAC fills it first, Zaimu logins then get
' extra system rows, and finally a Dss row is appended to T_FwkVersionControl when VersionInfo.ini
' under the Dss server root holds a revision.
Imports System
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

Public Class FwkDwldNoticeControlLogic
    Inherits BusinessLogicBase

#Region "[ 公開メソッド ]"
    Public Function DwldNoticeControlInfo(ByVal user As UserContextData, ByVal UseNoticeFlg As String, ByVal IsDownloadType2 As Boolean) As DataSet
        Dim DwldNoticeTable As DataSet
        Dim dao As New DwldNoticeControlDac()
        DwldNoticeTable = dao.GetDwldNoticeControl(user.JimushoID, UseNoticeFlg, IsDownloadType2, Nothing, Nothing)
        Return DwldNoticeTable
    End Function

    Public Function GetePAPInfo(ByVal user As UserContextData) As DataSet
        Dim DwldNoticeTable As DataSet
        Dim dao As New DwldNoticeControlDac()
        DwldNoticeTable = dao.GetePAPInfo(user.JimushoID)
        Return DwldNoticeTable
    End Function

    '本格導入用：最新メール取得
    Public Function GetJuyoDispePAPInfo(ByVal UserContext As UserContextData) As DataSet

        Dim result As New DataSet


        Dim dao As New DwldNoticeControlDac()

        ' The empty DataSet is handed to the DAC and the returned DataSet is kept. Later steps add
        ' to whatever the DAC produced, including the T_FwkVersionControl table that the Dss row
        ' needs.
        result = dao.GetJuyoDispePAPInfo(UserContext.JimushoID, result)


        'ログインコントラクト種別をチェックする
        Dim AccessCont As FwkAccessControllerLogic = New FwkAccessControllerLogic
        ' The ZaiSystemKbn value is tested as a Boolean, so any non-zero value triggers the extra
        ' read.
        Dim ZaiKbn As Jalnorex.Pap05.Framework.Data.FwkConst.ZaiSystemKbn = AccessCont.isZaimu(UserContext)
        'ログインコントラクト種別が財務である場合
        If ZaiKbn Then
            result = dao.GetZaiSystemInfo(UserContext.JimushoID, result)
        End If

        'DSS Revision取得
        Dim revision As String = GetDssRevision()
        If revision <> "" Then
            Dim row As DataRow = result.Tables("T_FwkVersionControl").NewRow
            row("SubSystemID") = "Dss"
            row("DataVersion") = 0
            row("Revision") = revision
            row("DisplayVersion") = ""
            result.Tables("T_FwkVersionControl").Rows.Add(row)
        End If

        Return result
    End Function

    ''' <summary>
    ''' VersionInfo.iniファイルからDSSのリビジョン取得
    ''' </summary>
    ''' <returns>リビジョン</returns>
    Private Function GetDssRevision() As String
        Try
            Dim dirPath As String = PathInfo.GetDssServerRootPath()
            ' The file name is appended directly to the root path, so that path must already end
            ' with a separator.
            Dim iniFilePath As String = dirPath & "VersionInfo.ini"

            Dim revision As String = IniFileUtil.GetIni("VersionInfo", "Revision", "", iniFilePath)
            ' A blank or whitespace-only value counts as missing, but a value that is found is
            ' returned untrimmed.
            If revision.Trim() = "" Then
                Return ""
            End If
            Return revision
        Catch ex As Exception
            ' Any failure while reading the path or the file is logged and turned into an empty
            ' revision, so the caller just skips the Dss row.
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            Return ""
        End Try
    End Function

#End Region

End Class
