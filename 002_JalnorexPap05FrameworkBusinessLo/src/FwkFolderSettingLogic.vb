' Stores and reads a folder path in one of two places depending on the login. Cloud logins use the
' ExportPath setting in the SystemInfo section through RegUtil, and other logins use
' FolderSettingDac keyed by column name. Unlike the other logic classes here, this class does not
' inherit BusinessLogicBase.
Imports System
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Data

Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("13.0.0")> _
Public Class FwkFolderSettingLogic
    Public Sub New()
    End Sub

    Public Function GetFolderPath(ByVal MyContext As UserContextData, ByVal ColumnName As String) As String
        Dim prm As FwkAccessControllerLogic = New FwkAccessControllerLogic

        'rev20
        Dim MyResult As String
        ' In the cloud branch ColumnName is ignored, so every column shares the single ExportPath
        ' value, both when reading and when saving.
        If prm.isCloud(MyContext) Then

            'エクスポート保存ディレクトリからの取得
            MyResult = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("ExportPath", "SystemInfo")
            'システム情報が保持しているパスがなければ、デフォルトパスを返す
            If MyResult = String.Empty Then
                ' An empty stored setting falls back to a fixed subfolder of the user's My
                ' Documents folder.
                MyResult = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\" & "ePAPCloud"
            End If

        Else

            Dim Dac As New FolderSettingDac()
            MyResult = Dac.GetFolderPath(MyContext, ColumnName)

        End If
        Return MyResult

    End Function

    Public Sub SetFolderPath(ByVal MyContext As UserContextData, ByVal ColumnName As String, ByVal FolderPath As String)

        Dim prm As FwkAccessControllerLogic = New FwkAccessControllerLogic
        'rev20
        If prm.isCloud(MyContext) Then
            Jalnorex.Pap05.Framework.Library.RegUtil.SaveSettingString("ExportPath", FolderPath, "SystemInfo")
        Else

            Dim Dac As New FolderSettingDac()
            Dac.SetFolderPath(MyContext, ColumnName, FolderPath)

        End If
    End Sub
End Class
