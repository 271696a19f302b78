' Switches the machine between mobile (local database) execution and server execution by rewriting
' registry settings, and keeps a backup so the server values can be restored later. SetLocalType
' reads the stored LocalType and does nothing if it already matches. Otherwise it either calls
' SetupDatabaseSettingToLocal or SetupDatabaseSettingToServer, and then records the new type.
' Going local copies the five database "Server" entries and the ePAPFolder value under MobileInfo,
' then points them at "(local)\Pap05" and the mobile program folder. Going back to the server
' copies those saved entries back. ProcessOfProgramTermination re-runs SetLocalType at exit,
' choosing the type from whether the user is a mobile user.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway


''' -----------------------------------------------------------------------------
''' <summary>
''' モバイル関連ユーティリティークラス
''' </summary>
''' -----------------------------------------------------------------------------
<ClassVersion("11.1.0")> _
Public Class MobileUtil

    ''' <summary>
    ''' モバイルプログラムのフォルダ
    ''' </summary>
    Public Shared Property MobileProgramFolder() As String
        Get
            ' Falls back to a MobilePrograms folder under the application's startup path when
            ' nothing is stored.
            Dim programFolder As String = RegUtil.GetSettingString("ProgramFolder", "MobileInfo")
            If programFolder = "" Then
                programFolder = IO.Path.Combine(Application.StartupPath, "MobilePrograms\")
                ' Assigning the property from inside its own getter runs the setter, which
                ' persists the default, so later reads return the same path.
                MobileProgramFolder = programFolder
            End If
            Return programFolder
        End Get
        Set(ByVal value As String)
            RegUtil.SaveSettingString("ProgramFolder", value, "MobileInfo")
        End Set
    End Property

    ''' <summary>
    ''' 実行形態を設定します。
    ''' </summary>
    Public Shared Sub SetLocalType(ByVal localType As FwkConst.LocalType, ByVal userContext As UserContextData)

        ' The stored LocalType must be numeric text, or CInt throws. Returning early keeps a
        ' repeated call from re-copying settings.
        If CInt(RegUtil.GetSettingString("LocalType", "SystemInfo")) = localType Then Exit Sub

        ' Only Mobile switches to local settings; Server, Local and every other value take the
        ' restore branch.
        If localType = FwkConst.LocalType.Mobile Then
            '実行形態がモバイルの場合

            'ローカル設定に変更
            SetupDatabaseSettingToLocal()

            '最終モバイル操作者としてユーザIDを入力
            RegUtil.SaveSettingString("UserID", userContext.User.UserID, "MobileInfo")
        Else
            'サーバに設定
            SetupDatabaseSettingToServer()
        End If

        '実行形態の情報を更新
        RegUtil.SaveSettingString("LocalType", CInt(localType).ToString, "SystemInfo")

    End Sub

    ''' <summary>
    ''' Builds the export path by plain string concatenation onto the roaming application-data
    ''' folder and saves it under the key ExportFolderPath through the folder-setting gateway.
    ''' </summary>
    Public Shared Sub SetLocalExportFolder(ByVal UserContext As UserContextData)
        Dim fwkFolderLG As New FwkFolderSettingLogicGW
        Dim strPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                                            & "\JalnorexSoftware\ePAP\DataLib"

        fwkFolderLG.SetFolderPath(UserContext, "ExportFolderPath", strPath)
    End Sub

    Public Shared Sub SetupDatabaseSettingToLocal()

        ' This guard is why SetLocalType must call this before saving LocalType as Mobile. Running
        ' it a second time while in mobile mode would overwrite the MobileInfo backup with the
        ' "(local)" values.
        If CInt(RegUtil.GetSettingString("LocalType", "SystemInfo")) = FwkConst.LocalType.Mobile Then Exit Sub

        ' Backs up each of the five database server entries under MobileInfo before they are
        ' replaced.
        Dim server = RegUtil.GetSettingString("Server", "\DataBase\Pap05DB")
        RegUtil.SaveSettingString("Server", server, "\MobileInfo\DataBase\Pap05DB")
        server = RegUtil.GetSettingString("Server", "\DataBase\Pap05LogDB")
        RegUtil.SaveSettingString("Server", server, "\MobileInfo\DataBase\Pap05LogDB")
        server = RegUtil.GetSettingString("Server", "\DataBase\NMDB")
        RegUtil.SaveSettingString("Server", server, "\MobileInfo\DataBase\NMDB")
        server = RegUtil.GetSettingString("Server", "\DataBase\NMLogDB")
        RegUtil.SaveSettingString("Server", server, "\MobileInfo\DataBase\NMLogDB")
        server = RegUtil.GetSettingString("Server", "\DataBase\ShareDB")
        RegUtil.SaveSettingString("Server", server, "\MobileInfo\DataBase\ShareDB")

        ' Backs up the program folder in the same way, so SetupDatabaseSettingToServer can put it
        ' back.
        Dim pgmFolder = RegUtil.GetSettingString("ePAPFolder", "\SystemInfo")
        RegUtil.SaveSettingString("ePAPFolder", pgmFolder, "\MobileInfo\SystemInfo")

        ' With the backup in place, every database now points at the local Pap05 instance.
        RegUtil.SaveSettingString("Server", "(local)\Pap05", "\DataBase\Pap05DB")
        RegUtil.SaveSettingString("Server", "(local)\Pap05", "\DataBase\Pap05LogDB")
        RegUtil.SaveSettingString("Server", "(local)\Pap05", "\DataBase\NMDB")
        RegUtil.SaveSettingString("Server", "(local)\Pap05", "\DataBase\NMLogDB")
        RegUtil.SaveSettingString("Server", "(local)\Pap05", "\DataBase\ShareDB")
        ' Reading MobileProgramFolder may itself write the default folder to the registry.
        RegUtil.SaveSettingString("ePAPFolder", MobileProgramFolder, "\SystemInfo")

    End Sub

    Public Shared Sub SetupDatabaseSettingToServer()

        ' Only the Pap05DB backup is checked. If it exists, the other four entries and ePAPFolder
        ' are copied back without individual checks.
        Dim server = RegUtil.GetSettingString("Server", "\MobileInfo\DataBase\Pap05DB")
        If server = "" Then Exit Sub  '最初は無いので処理抜け

        RegUtil.SaveSettingString("Server", server, "\DataBase\Pap05DB")
        server = RegUtil.GetSettingString("Server", "\MobileInfo\DataBase\Pap05LogDB")
        RegUtil.SaveSettingString("Server", server, "\DataBase\Pap05LogDB")
        server = RegUtil.GetSettingString("Server", "\MobileInfo\DataBase\NMDB")
        RegUtil.SaveSettingString("Server", server, "\DataBase\NMDB")
        server = RegUtil.GetSettingString("Server", "\MobileInfo\DataBase\NMLogDB")
        RegUtil.SaveSettingString("Server", server, "\DataBase\NMLogDB")
        server = RegUtil.GetSettingString("Server", "\MobileInfo\DataBase\ShareDB")
        RegUtil.SaveSettingString("Server", server, "\DataBase\ShareDB")

        Dim pgmFolder = RegUtil.GetSettingString("ePAPFolder", "\MobileInfo\SystemInfo")
        RegUtil.SaveSettingString("ePAPFolder", pgmFolder, "\SystemInfo")

    End Sub

    ''' <summary>
    ''' Worked case: with LocalType stored as Local and a non-mobile user, SetLocalType(Server)
    ''' finds Local differs from Server, restores the server settings, and stores Server. When the
    ''' stored type is Mobile, nothing is changed.
    ''' </summary>
    Public Shared Sub ProcessOfProgramTermination(ByVal userContext As UserContextData)

        'NOTE: ローカル実行時
        'アプリケーション終了時にロールバックを行っているため、 
        'ログアウト処理が実行される。
        'そのため、モバイル操作者の設定が解除されてしまう。
        '上記の現象を防ぐため、モバイル操作者の判定を行い、上記の処理を行う。

        Dim localType As FwkConst.LocalType
        ' The integer is converted implicitly to the enum, and the Select below only acts on
        ' Server and Local.
        localType = CInt(RegUtil.GetSettingString("LocalType", "SystemInfo"))
        Select Case localType

            Case FwkConst.LocalType.Server, FwkConst.LocalType.Local

                Dim mobileCtrlLG As New FwkMobileControlLogicGW
                If Not mobileCtrlLG.IsMobileUser(userContext, userContext.JimushoID, userContext.User.UserID) Then
                    SetLocalType(FwkConst.LocalType.Server, userContext)
                Else
                    SetLocalType(FwkConst.LocalType.Mobile, userContext)
                End If

        End Select

    End Sub


End Class
