' Holds the per-machine input-control settings (Num Lock handling, right Ctrl key replacement and
' ten-key period replacement) as one shared instance loaded from and saved to an XML file in
' Shift-JIS. GetInstance resolves the file path once, on a remote session on the Remote Desktop
' redirected client C: drive and otherwise on local C:, then deserializes the file and overlays
' the option licence state. Save writes the shared instance back, but only from the listed host
' executables. The two CanUse checks combine the remote-drive readiness flag, the licence and the
' stored setting. Dispose clears the instance so the next access reloads from disk.
Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Text
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data

<ClassVersionAttribute("11.0.0")> _
<XmlRootAttribute("ePapInputControl")> _
Public NotInheritable Class FwkEPapInputControlData
    Implements IDisposable

    Private Const CONFIG_PATH_WITHOUT_ROOT As String = "JalnorexSoftware\Setting\"
    Private Const CONFIG_FILE_NAME As String = "ePapInputControl.config"

    ''' <summary>
    ''' Shared singleton; it stays Nothing until the first GetInstance call and again after Dispose.
    ''' </summary>
    Private Shared m_Instance As FwkEPapInputControlData
    ''' <summary>
    ''' Computed on the first GetInstance call only, so a later change in remote state does not move
    ''' the file.
    ''' </summary>
    Private Shared m_fileName As String = String.Empty

    ''' <summary>
    ''' Refreshed from the access controller on every GetInstance call, including each read of
    ''' Instance.
    ''' </summary>
    Private Shared m_isRS As Boolean = False
    Private Shared m_isReadyConfigRemoteDrive As Boolean = False

    ''' <summary>
    ''' Public, so it is written to the file, but on load it is replaced by the expiry from the
    ''' licence check.
    ''' </summary>
    Private m_licenceExpirationDate As Date = Date.MinValue

    Private m_numLockSettingState As NumLockSettingStates
    Private m_numLockFixType As NumLockFixTypes
    Private m_numLockNoticeEventType As NumLockNoticeEventTypes
    Private m_isUseNumLockReplace As Boolean
    Private m_isUseRightControlKeyReplace As Boolean = False
    Private m_tenKeyPeriodReplaceType As TenKeyPadPeriodKeyReplaceTypes

    ''' <summary>
    ''' Stays UnRegistered unless a settings file exists and loads, so both CanUse checks return
    ''' False until then.
    ''' </summary>
    Private m_optionLicenceState As FwkConst.OptionLicenceKbn = FwkConst.OptionLicenceKbn.UnRegistered
    Public Shared ReadOnly RemoteClientConfigPathRoot As String = "\\tsclient\c\"
    Public Shared ReadOnly LocalClientConfigPathRoot As String = "C:\"


#Region " プロパティ定義 "
    Public Enum NumLockSettingStates
        Windows
        Fix
        Notice
    End Enum

    Public Enum NumLockFixTypes
        NotSetting
        AlwaysOn
        AlwaysOff
    End Enum

    Public Enum NumLockNoticeEventTypes
        NotSetting
        ChangedOn
        ChangedOff
        Both
    End Enum

    Public Enum TenKeyPadPeriodKeyReplaceTypes
        ''' <summary>
        ''' CanUseTenKeyPadPeriodKeyReplace treats only the two nonzero members as enabled.
        ''' </summary>
        NotSetting = 0
        Hundredfold = 100
        Thousandfold = 1000
    End Enum

    Public Property LicenceExpirationDate() As Date
        Get
            Return m_licenceExpirationDate
        End Get
        Set(ByVal value As Date)
            m_licenceExpirationDate = value
        End Set
    End Property

    '2014/02/25 テンキーパッド小数点キー置換につき　Zai.Ver27 ここから
    '入力時のナンバーロック制御
    Public Property NumLockSettingState() As NumLockSettingStates
        Get
            Return m_numLockSettingState
        End Get
        Set(ByVal value As NumLockSettingStates)
            m_numLockSettingState = value
        End Set
    End Property
    'ナンバーロック固定時の状態
    Public Property NumLockFixType() As NumLockFixTypes
        Get
            Return m_numLockFixType
        End Get
        Set(ByVal value As NumLockFixTypes)
            m_numLockFixType = value
        End Set
    End Property
    'ナンバーロック通知時の通知タイミング
    Public Property NumLockNoticeEventType() As NumLockNoticeEventTypes
        Get
            Return m_numLockNoticeEventType
        End Get
        Set(ByVal value As NumLockNoticeEventTypes)
            m_numLockNoticeEventType = value
        End Set
    End Property

    '通電中ナンバーロック設定固定ロックにてナンバーロックを戻す為の情報
    Public Property IsUseNumLockReplace() As Boolean
        Get
            Return m_isUseNumLockReplace
        End Get
        Set(ByVal value As Boolean)
            m_isUseNumLockReplace = value
        End Set
    End Property
    Public Property IsUseRightControlKeyReplace() As Boolean
        Get
            Return m_isUseRightControlKeyReplace
        End Get
        Set(ByVal value As Boolean)
            m_isUseRightControlKeyReplace = value
        End Set
    End Property

    'テンキーパッド.キーの置換タイプ
    Public Property TenKeyPadPeriodKeyReplaceType() As TenKeyPadPeriodKeyReplaceTypes
        Get
            Return m_tenKeyPeriodReplaceType
        End Get
        Set(ByVal value As TenKeyPadPeriodKeyReplaceTypes)
            m_tenKeyPeriodReplaceType = value
        End Set
    End Property
    '2014/02/25 テンキーパッド小数点キー置換につき　Zai.Ver27 ここまで

    <XmlIgnore()> _
    Public Shared Property IsReadyConfigRemoteDrive() As Boolean
        Get
            Return m_isReadyConfigRemoteDrive
        End Get
        Set(ByVal value As Boolean)
            m_isReadyConfigRemoteDrive = value
        End Set
    End Property


    <XmlIgnore()> _
    Private Property OptionLicenceState() As FwkConst.OptionLicenceKbn
        Get
            Return m_optionLicenceState
        End Get
        Set(ByVal value As FwkConst.OptionLicenceKbn)
            m_optionLicenceState = value
        End Set
    End Property

    <XmlIgnore()> _
    Private ReadOnly Property HasLicence() As Boolean
        Get
            ' Only Registered counts as licensed; every other licence state disables both
            ' replacement features.
            Return (Me.OptionLicenceState = FwkConst.OptionLicenceKbn.Registered)
        End Get
    End Property

#End Region

    <XmlIgnore()> _
    Public Shared ReadOnly Property Instance() As FwkEPapInputControlData
        Get
            Return GetInstance()
        End Get
    End Property

    ''' <summary>
    ''' These defaults apply when no file exists or loading fails.
    ''' </summary>
    Private Sub New()
        m_numLockSettingState = NumLockSettingStates.Windows
        m_numLockFixType = NumLockFixTypes.NotSetting
        m_numLockNoticeEventType = NumLockNoticeEventTypes.NotSetting
        m_isUseNumLockReplace = False

        m_isUseRightControlKeyReplace = False
        m_tenKeyPeriodReplaceType = TenKeyPadPeriodKeyReplaceTypes.NotSetting

        m_optionLicenceState = FwkConst.OptionLicenceKbn.UnRegistered
        m_licenceExpirationDate = Date.MinValue
    End Sub

    Public Shared Function GetInstance() As FwkEPapInputControlData
        m_isRS = AccessController.Instance.isRemote()

        If String.Empty.Equals(m_fileName) Then
            If m_isRS = True Then
                ' A remote session reads and writes the file through the client's redirected C:
                ' drive.
                m_fileName = Path.Combine(Path.Combine(RemoteClientConfigPathRoot, CONFIG_PATH_WITHOUT_ROOT), CONFIG_FILE_NAME)
            Else
                m_fileName = Path.Combine(Path.Combine(LocalClientConfigPathRoot, CONFIG_PATH_WITHOUT_ROOT), CONFIG_FILE_NAME)
            End If
        End If

        If m_Instance Is Nothing Then
            Try
                If File.Exists(m_fileName) Then
                    ' Read with the same Shift-JIS encoding that Save writes with.
                    Using reader As New StreamReader(m_fileName, System.Text.Encoding.GetEncoding("SHIFT-JIS"))
                        Dim serializer As New XmlSerializer(GetType(FwkEPapInputControlData))
                        m_Instance = DirectCast(serializer.Deserialize(reader), FwkEPapInputControlData)
                        reader.Close()
                    End Using
                    ' Licence data is fetched only after a successful load; the file holds no
                    ' trustworthy licence values.
                    Dim optionLicence As OptionLicenceData = AccessController.Instance.HasOptionLicence(FormController.Instance.UserContext, "Zai", "Ver27")
                    ' Instance calls GetInstance again, which returns the object just deserialized
                    ' because m_Instance is now set.
                    Instance.m_optionLicenceState = optionLicence.LicenceState
                    Instance.m_licenceExpirationDate = optionLicence.ToKigen
                End If
            Catch ex As Exception
                ' Any load failure removes the file; attributes are reset first so a read-only
                ' file can still be deleted.
                File.SetAttributes(m_fileName, FileAttributes.Normal)
                File.Delete(m_fileName)
            Finally
                ' Runs on success, failure or missing file, so callers always get a non-Nothing
                ' instance.
                If m_Instance Is Nothing Then
                    m_Instance = New FwkEPapInputControlData()
                End If
            End Try
        End If

        Return m_Instance
    End Function

    Public Sub Save()

        ' Upper-casing makes the executable-name comparison case-insensitive, e.g. "ePapR.exe"
        ' matches "EPAPR.EXE".
        Dim strModuleName As String = (System.IO.Path.GetFileName(Environment.GetCommandLineArgs(0))).ToUpper

        'e-PAPモジュール一式起動時以外は保存しない
        If (strModuleName.Equals("PAP05.EXE") = False) _
        AndAlso (strModuleName.Equals("EPAPR.EXE") = False) _
        AndAlso (strModuleName.Equals("EPAPCLOUD.EXE") = False) Then
            Exit Sub
        End If

        If Not m_Instance Is Nothing Then
            SyncLock m_Instance
                Try
                    ' Deleted first because the writer below opens in append mode; without this a
                    ' second XML document would follow the old one.
                    If File.Exists(m_fileName) Then
                        File.SetAttributes(m_fileName, FileAttributes.Normal)
                        File.Delete(m_fileName)
                    End If

                    Dim directoryPath As String = Path.GetDirectoryName(m_fileName)
                    If Directory.Exists(directoryPath) = False Then
                        ' The setting folder may not exist on first save, so it is created before
                        ' writing.
                        Directory.CreateDirectory(directoryPath)
                    End If

                    Using writer As New StreamWriter(m_fileName, True, System.Text.Encoding.GetEncoding("SHIFT-JIS"))
                        Dim serializer As New XmlSerializer(GetType(FwkEPapInputControlData))
                        serializer.Serialize(writer, m_Instance)
                        writer.Close()
                    End Using
                Catch ex As Exception
                    ' Wraps any I/O or serialization failure, keeping the original as the inner
                    ' exception.
                    Throw New Exception("コントロール設定の保存時にエラーが発生しました。", ex)
                End Try
            End SyncLock
        End If

    End Sub

#Region " パブリックメソッド "

    Public Function CanUseRightControlKeyReplace() As Boolean

        Dim bRet As Boolean = False

        ' On a remote session the feature stays off until the remote drive is marked ready,
        ' whatever the licence or setting.
        If (m_isRS = True) AndAlso (IsReadyConfigRemoteDrive = False) Then
            bRet = False
        ElseIf (Not Me.HasLicence) Then
            bRet = False
        ElseIf (Me.IsUseRightControlKeyReplace) Then
            bRet = True
        Else
            bRet = False
        End If

        Return bRet
    End Function

    Public Function CanUseTenKeyPadPeriodKeyReplace() As Boolean
        Dim bRet As Boolean = False

        ' Same gating order as CanUseRightControlKeyReplace: remote-drive readiness, then licence,
        ' then the stored replace type.
        If (m_isRS = True) AndAlso (IsReadyConfigRemoteDrive = False) Then
            bRet = False
        ElseIf (Not Me.HasLicence) Then
            bRet = False
        ElseIf (Me.TenKeyPadPeriodKeyReplaceType = TenKeyPadPeriodKeyReplaceTypes.Hundredfold _
        OrElse Me.TenKeyPadPeriodKeyReplaceType = TenKeyPadPeriodKeyReplaceTypes.Thousandfold) Then
            bRet = True
        Else
            bRet = False
        End If

        Return bRet
    End Function

#End Region

    'インスタンス削除
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        ' Only the instance is cleared; the file path and remote flag remain, so the next
        ' GetInstance reloads from the same file.
        m_Instance = Nothing
    End Sub
End Class
