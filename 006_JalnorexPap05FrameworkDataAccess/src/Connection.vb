Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32

''' <summary>
''' 接続の生成。Create は開いていない SqlConnection を返し、Open と BeginTransaction は呼び出し側が行う。
''' </summary>
Public Class Connection

    ''' <summary>dbKey ("Pap05DB", "Pap05LogDB", "NMDB", "NMLogDB", "ShareDB"。大小文字は問わない) のデータベースへの接続</summary>
    Public Shared Function Create(ByVal dbKey As String) As SqlConnection
        ' The connection string comes from the shared ServerConfiguration instance, so the most
        ' recent SetCloudServerConfiguration or SetServerConfiguration call decides the server and
        ' credentials for every connection created after it.
        Return New SqlConnection(ServerConfiguration.Instance.ConnectionString(dbKey))
    End Function

End Class

''' <summary>
''' 接続先の設定。オンプレミスではレジストリ HKLM\SOFTWARE\WOW6432Node\JalnorexSoftware\ePap\DataBase\&lt;dbKey&gt;
''' (Server, DataBase, UserID, 暗号化した Password) から、クラウドでは SetCloudServerConfiguration で受けた値から接続文字列を作る。
''' SetServerConfiguration で接続文字列を受けたときは、そのサーバと資格情報を使う。
''' Server は HKCU の DataBase\&lt;dbKey&gt; (RegUtil。モバイル切替が書き換える) にあればそちらを使う。
''' </summary>
Public Class ServerConfiguration

    Private Const DataBaseKey As String = "SOFTWARE\WOW6432Node\JalnorexSoftware\ePap\DataBase\"
    Private Const CryptKey As String = "<DECRYPTION_KEY>"
    ''' <summary>
    ''' These are the canonical spellings: ConnectionString maps a dbKey given in any case onto one
    ''' of them, e.g. "nmdb" becomes "NMDB". This lets the case-sensitive cloud dictionary lookup
    ''' and the "Pap05DB" comparison both work.
    ''' </summary>
    Private Shared ReadOnly DbKeys As String() = {"Pap05DB", "Pap05LogDB", "NMDB", "NMLogDB", "ShareDB"}

    Public Shared ReadOnly Property Instance As New ServerConfiguration

    ''' <summary>コマンドのタイムアウト秒 (0 は既定)</summary>
    Public Property Timeout As Integer

    ''' <summary>
    ''' Only SetCloudServerConfiguration assigns this, and SetServerConfiguration does not clear it.
    ''' After a cloud setup, later connection strings therefore keep the cloud database names.
    ''' </summary>
    Private m_CloudNames As Dictionary(Of String, String)
    ''' <summary>
    ''' When this is set, it supplies the server and credentials for every dbKey and the registry
    ''' Server, UserID and Password are not read. When it is Nothing, the registry mode is used.
    ''' </summary>
    Private m_Server As SqlConnectionStringBuilder

    Private Sub New()
    End Sub

    Public Sub SetCloudServerConfiguration(ByVal dbServer As String, ByVal pap05DbName As String, ByVal pap05LogDbName As String,
                                           ByVal nmDbName As String, ByVal nmLogDbName As String, ByVal shareDbName As String,
                                           ByVal dbUserID As String, ByVal dbPassword As String, ByVal timeout As Integer)
        ' A database name passed as Nothing here falls back to the registry DataBase value in
        ' ConnectionString. An empty string skips the registry and falls back to the dbKey itself.
        m_CloudNames = New Dictionary(Of String, String) From {
            {"Pap05DB", pap05DbName}, {"Pap05LogDB", pap05LogDbName}, {"NMDB", nmDbName}, {"NMLogDB", nmLogDbName}, {"ShareDB", shareDbName}}
        ' パスワードは NenAIOCRSupportTool が受け取ったままの暗号文で届く
        m_Server = New SqlConnectionStringBuilder With {.DataSource = dbServer, .UserID = dbUserID,
                                                        .Password = Library.Strings.DecryptString(dbPassword, CryptKey)}
        ' DacUtil.Command applies this to each command; 0 or a negative value leaves the
        ' SqlCommand default.
        Me.Timeout = timeout
    End Sub

    Public Sub SetServerConfiguration(ByVal connectionString As String, ByVal timeout As Integer)
        ' The string is taken as given. Its Initial Catalog is replaced per dbKey in
        ' ConnectionString and is kept only as the fallback name for Pap05DB.
        m_Server = New SqlConnectionStringBuilder(connectionString)
        Me.Timeout = timeout
    End Sub

    ''' <summary>dbKey のデータベースへの接続文字列</summary>
    Public Function ConnectionString(ByVal dbKey As String) As String
        ' Array.Find returns Nothing when no key matches, so an unknown key passes through
        ' unchanged.
        dbKey = If(Array.Find(DbKeys, Function(k) String.Equals(k, dbKey, StringComparison.OrdinalIgnoreCase)), dbKey)
        Dim name As String = Nothing
        If m_CloudNames IsNot Nothing Then m_CloudNames.TryGetValue(dbKey, name)
        ' The HKLM subkey is opened in every mode because its DataBase value can still name the
        ' catalog. If the subkey is missing, key is Nothing.
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(DataBaseKey & dbKey, False)
            Dim builder As SqlConnectionStringBuilder
            If m_Server IsNot Nothing Then
                ' Building a new builder from the connection string means setting InitialCatalog
                ' below never changes the shared m_Server.
                builder = New SqlConnectionStringBuilder(m_Server.ConnectionString)
            Else
                If key Is Nothing Then Throw New Library.Pap05DBException("データベースの接続情報がありません。(" & dbKey & ")", Nothing)
                ' A Server value under HKCU takes priority over the HKLM one. An empty result
                ' falls back to HKLM.
                Dim server As String = Library.RegUtil.GetSettingString("Server", "DataBase\" & dbKey)
                builder = New SqlConnectionStringBuilder With {.DataSource = If(server <> "", server, NStr(key.GetValue("Server"))), .UserID = NStr(key.GetValue("UserID"))}
                Dim password As Byte() = TryCast(key.GetValue("Password"), Byte())
                If password IsNot Nothing Then builder.Password = DecodePassword(password)
                ' An empty UserID switches to Windows integrated security. If the Password value
                ' is missing or is not binary, no password is set.
                builder.IntegratedSecurity = builder.UserID = ""
            End If
            If name Is Nothing AndAlso key IsNot Nothing Then name = NStr(key.GetValue("DataBase"))
            ' The name is chosen in this order: cloud name, registry DataBase, then for Pap05DB
            ' only the connection string's catalog, and finally the dbKey itself. Example: a
            ' connection string with Initial Catalog=X and no registry subkey gives "X" for
            ' Pap05DB but "NMDB" for NMDB.
            If String.IsNullOrEmpty(name) Then name = If(dbKey = "Pap05DB" AndAlso builder.InitialCatalog <> "", builder.InitialCatalog, dbKey)
            builder.InitialCatalog = name
            Return builder.ConnectionString
        End Using
    End Function

    ''' <summary>レジストリの Password (UTF-16 の平文を AES-256-CBC で暗号化したもの。鍵は CryptKey の SHA-256) を復号する</summary>
    Private Shared Function DecodePassword(ByVal data As Byte()) As String
        ' This fixed 16-byte IV matches the 128-bit block size and has to be the same IV used when
        ' the registry value was encrypted.
        Dim iv As Byte() = {&HB, &H3, &HF, &H6, &H0, &H1, &HA, &H5, &HE, &H7, &H4, &H2, &HC, &H9, &HD, &H8}
        Using sha As New SHA256Managed, aes As New RijndaelManaged
            ' SHA-256 of the UTF-16 key text yields 32 bytes, which selects AES-256.
            ' RijndaelManaged defaults to CBC with PKCS7 padding, and bad data makes
            ' TransformFinalBlock throw a CryptographicException.
            Dim keyBytes As Byte() = sha.ComputeHash(System.Text.Encoding.Unicode.GetBytes(CryptKey))
            Using decryptor As ICryptoTransform = aes.CreateDecryptor(keyBytes, iv)
                Return System.Text.Encoding.Unicode.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Using
    End Function

End Class
