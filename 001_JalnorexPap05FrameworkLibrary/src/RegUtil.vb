Imports Microsoft.Win32

''' <summary>
''' e-PAP のレジストリ設定 (HKCU/HKLM の SOFTWARE\JalnorexSoftware\ePap\&lt;section&gt;) を読み書きします。
''' クラウド (EPAPCLOUD.EXE として起動したとき、または ForceCloud) では ePAPCloud の枝を使います。section は "SystemInfo" と "\SystemInfo" のどちらの形でも、
''' Nothing (ルート) でも渡せます。
''' </summary>
Public Class RegUtil

    ''' <summary>
    ''' Every key path starts here, and KeyPath appends the ePap or ePAPCloud branch and then the
    ''' section.
    ''' </summary>
    Private Const RootKey As String = "SOFTWARE\JalnorexSoftware\"

    ''' <summary>True のとき ePAPCloud の枝を読み書きします。</summary>
    Public Shared Property ForceCloud As Boolean

    ''' <summary>section からキーのパスを作ります。</summary>
    Private Shared Function KeyPath(ByVal section As String) As String
        ' The branch is ePAPCloud when either ForceCloud is set or PathInfo.IsCloud reports cloud;
        ' the executable name is checked again on each call.
        Dim path As String = RootKey & If(ForceCloud OrElse PathInfo.IsCloud(), "ePAPCloud", "ePap")
        ' Trimming backslashes makes "SystemInfo" and "\SystemInfo\" give the same
        ' ...\ePap\SystemInfo, while Nothing, "" or "\" leave the branch root.
        If section IsNot Nothing AndAlso section.Trim("\"c) <> "" Then
            path &= "\" & section.Trim("\"c)
        End If
        Return path
    End Function

    Private Shared Function ReadValue(ByVal hive As RegistryKey, ByVal name As String, ByVal section As String) As Object
        ' The key is opened read-only and disposed after the read; a missing key returns Nothing
        ' here, and GetValue returns Nothing for a missing value, which NStr and NInt turn into ""
        ' or 0.
        Using key As RegistryKey = hive.OpenSubKey(KeyPath(section), False)
            If key Is Nothing Then Return Nothing
            Return key.GetValue(name)
        End Using
    End Function

    ''' <summary>HKCU の値を文字列で返します。ないときは "" です。</summary>
    Public Shared Function GetSettingString(ByVal name As String, ByVal section As String) As String
        Return NStr(ReadValue(Registry.CurrentUser, name, section))
    End Function

    ''' <summary>HKCU の値を整数で返します。ないときは 0 です。</summary>
    Public Shared Function GetSettingInteger(ByVal name As String, ByVal section As String) As Integer
        ' A stored "" becomes 0, but a non-numeric string throws from CInt inside NInt.
        Return NInt(ReadValue(Registry.CurrentUser, name, section))
    End Function

    ''' <summary>HKLM の値を文字列で返します。ないときは "" です。</summary>
    Public Shared Function GetSettingLocalMachineString(ByVal name As String, ByVal section As String) As String
        Return NStr(ReadValue(Registry.LocalMachine, name, section))
    End Function

    ''' <summary>HKCU に文字列を書き込みます。キーがなければ作ります。</summary>
    Public Shared Sub SaveSettingString(ByVal name As String, ByVal value As String, ByVal section As String)
        ' CreateSubKey opens the key for writing and creates any missing part of the path; a
        ' Nothing value is stored as "".
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyPath(section))
            key.SetValue(name, If(value, String.Empty))
        End Using
    End Sub

    ''' <summary>"HKEY_CURRENT_USER\..." の形の完全なキーから値を読みます。ないときは Nothing です。</summary>
    Public Shared Function GetGeneralSettingString(ByVal keyName As String, ByVal name As String) As String
        ' Registry.GetValue returns Nothing both for an absent key and for an absent value,
        ' because Nothing is the default here; callers can therefore tell absent from empty, which
        ' GetSettingString does not allow.
        Dim value As Object = Registry.GetValue(keyName, name, Nothing)
        If value Is Nothing Then Return Nothing
        Return value.ToString()
    End Function

    ''' <summary>HKLM の 64 ビットビューにサブキーがあるかを返します。</summary>
    Public Shared Function Has64SubKey(ByVal path As String) As Boolean
        ' Opening the 64-bit view explicitly means a 32-bit process sees the same keys as a 64-bit
        ' one, instead of the redirected WOW6432Node view.
        Using hive As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
            Using key As RegistryKey = hive.OpenSubKey(path, False)
                Return key IsNot Nothing
            End Using
        End Using
    End Function

End Class
