' Holds state and helpers shared by the tool's forms. Cloud connection settings are kept as Shared
' fields of a structure, so each instance and the cloudInfo property see one set of values. An
' error list of per-record entries is exposed through a property. The registry helpers build a
' path under JalnorexSoftware from a cloud or non-cloud base name plus an optional suffix, then
' open the key for reading or create it for writing. Other helpers find the checked radio button
' in a group box and reject komonsaki users with an error dialog.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.BusinessLogic

''' <summary>
''' ScanSnapツール共通処理
''' </summary>
Public Class ScanSnapCommonUtil
    ''' <summary>
    ''' Every field is Shared, so the values belong to the type, not to an instance. Assigning a new
    ''' instance neither stores nor clears them.
    ''' </summary>
    Public Structure strcCloudInfo
        Shared isCloud As Boolean
        Shared userID As String
        Shared passWord As String
        Shared authKey As String
        Shared groupID As String
        Shared groupKbn As String
        Shared groupName As String
        Shared dbServer As String
        Shared pap05DBName As String
        Shared pap05LogDBName As String
        '*** 追加(2017/11/17) ***
        Shared nMDBName As String
        Shared nMLogDBName As String
        Shared shareDBName As String
        '*** 追加（ここまで）***
        Shared dbUserID As String
        Shared dbPassWord As String
    End Structure
    Public Shared Property cloudInfo As strcCloudInfo = Nothing
    ''' <summary>
    ''' Stays Nothing until a caller assigns errList. The getter does not create a list.
    ''' </summary>
    Private Shared _errList As List(Of strcErrList)

    Public Structure strcErrList
        Public komonsakiID As String
        Public komonsakiName As String
        Public shainCode As String
        Public shainName As String
        Public exError As String
    End Structure

    Public Shared Property errList As List(Of strcErrList)
        Get
            Return _errList
        End Get
        Set(value As List(Of strcErrList))
            _errList = value
        End Set
    End Property

    ''' <summary>
    ''' レジストリの情報を取得する(HKEY_LOCAL_MACHINE)
    ''' </summary>
    ''' <param name="cloudFlag">クラウドフラグ(trueクラウド)</param>
    ''' <param name="keyFlagKbn">キーの開き方(読み込み:0、書き込み:1)</param>
    ''' <param name="addKey">追加するサブキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegistryKeyLocalMachine(cloudFlag As Boolean, Optional keyFlagKbn As Integer = 0, Optional addKey As String = "") As RegistryKey

        ' addKey is appended with no separator, so callers must include the leading backslash.
        ' Example: cloudFlag True and addKey "\Sub" give
        ' "SOFTWARE\WOW6432Node\JalnorexSoftware\ePAPCloud\Sub".
        Dim _regBaseSubKey As String = "ePAP"
        If cloudFlag Then
            _regBaseSubKey = "ePAPCloud"
        End If

        'レジストリキーを開く
        Select Case keyFlagKbn
            '読み込み
            Case 0
                '64bit環境/32ビット環境の際、HKEY_LOCAL_MACHINE\SOFTWAREに作成される
                Dim regKeyWow64 As String = "SOFTWARE\WOW6432Node\JalnorexSoftware\" + _regBaseSubKey + addKey

                'HKEY_LOCAL_MACHNE\SOFTWAREのサブキーを開く
                Dim regKeySystemWow64 As RegistryKey = Registry.LocalMachine.OpenSubKey(regKeyWow64, False)
                ' Reading tries the WOW6432Node path first and falls back to the plain SOFTWARE
                ' path. The result is Nothing if neither key exists.
                If (regKeySystemWow64 Is Nothing) Then
                    Dim regKey As String = "SOFTWARE\JalnorexSoftware\" + _regBaseSubKey + addKey
                    regKeySystemWow64 = Registry.LocalMachine.OpenSubKey(regKey, False)
                End If

                Return regKeySystemWow64
            '書込み
            Case 1
                Dim regKeyWow64 As String = "SOFTWARE\WOW6432Node\JalnorexSoftware\" + _regBaseSubKey + addKey

                ' CreateSubKey opens the key if it exists and creates it otherwise. The fallback
                ' path is used only when this call returns Nothing.
                Dim regKeySystemWow64 As RegistryKey = Registry.LocalMachine.CreateSubKey(regKeyWow64)
                If (regKeySystemWow64 Is Nothing) Then
                    Dim regKey As String = "SOFTWARE\JalnorexSoftware\" + _regBaseSubKey + addKey
                    regKeySystemWow64 = Registry.LocalMachine.CreateSubKey(regKey)
                End If

                Return regKeySystemWow64
        End Select
        ' Reached only when keyFlagKbn is neither 0 nor 1.
        Return Nothing
    End Function

    ''' <summary>
    ''' レジストリの情報を取得する(HKEY_CURRENT_USER)
    ''' </summary>
    ''' <param name="cloudFlag">クラウドフラグ(trueクラウド)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegistryKeyCurrentUser(cloudFlag As Boolean, Optional keyFlagKbn As Integer = 0, Optional addKey As String = "") As RegistryKey
        Dim _regBaseSubKey As String = "ePAP"
        If cloudFlag Then
            _regBaseSubKey = "ePAPCloud"
        End If

        'レジストリキーを開く
        Select Case keyFlagKbn
            '読み込み
            Case 0
                ' Current-user lookups use a single path with no WOW6432Node fallback. The result
                ' is Nothing when the key is missing.
                Dim regKeyUser As String = "Software\JalnorexSoftware\" + _regBaseSubKey + addKey
                'HKEY_CURRENT_USERのサブキーを開く
                Return Registry.CurrentUser.OpenSubKey(regKeyUser, False)
            '書込み
            Case 1
                Dim regKeyUser As String = "Software\JalnorexSoftware\" + _regBaseSubKey + addKey
                'HKEY_CURRENT_USERのサブキーを開く
                Return Registry.CurrentUser.CreateSubKey(regKeyUser)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Only direct children of the group box are checked, and the first checked RadioButton is
    ''' returned. Controls inside nested containers are skipped.
    ''' </summary>
    Public Shared Function GetRadioButtonSelectCtrl(gpbCtril As GroupBox) As Control

        For Each ctrl As Control In gpbCtril.Controls
            If TypeOf ctrl Is RadioButton AndAlso CType(ctrl, RadioButton).Checked = True Then
                Return ctrl
            End If
        Next

        ' Returned when no radio button in the group is checked.
        Return Nothing
    End Function

    ''' <summary>
    ''' 顧問先顧問先が不正である場合
    ''' </summary>
    ''' <param name="userID"></param>
    ''' <returns></returns>
    ''' <remarks>true:不正</remarks>
    Public Shared Function CheckKomonsakiUserID(userID As String) As Boolean

        ' The lookup runs in a new context with a fixed JimushoID, not in the signed-in user's
        ' context.
        Dim uc = New UserContextData With {.JimushoID = "Jalnorex00"}
        Dim fwkLogic = New FwkAccessControllerLogic

        ' True means the ID is rejected. The message box has already been shown by the time the
        ' caller sees the result.
        If fwkLogic.IsKomonsakiUser(uc, userID) Then
            MessageBox.Show("顧問先ユーザは本ツールを使用することはできません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End If

        Return False
    End Function

End Class
