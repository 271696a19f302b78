' Runs read-only SQL Server queries and returns each result as a DataSet whose first table is
' renamed for the caller. Each public Select method builds its query text and passes it to
' SelectDS. SelectDS either opens its own connection and transaction through CreateSqlCon or
' reuses ones the caller supplies. CreateSqlCon builds the connection string from a local-machine
' registry key or from shared cloud settings. The stored password is decrypted with Rijndael
' through DecodeString and StringEncoder, or with DES through DecryptString and ResizeBytesArray.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports EpapWebapi.Model

Public Class ScanSnapDataLogic

#Region " Public Methods "

    ''' <summary>
    ''' The derived table keeps, for each KomonsakiID, only the row with the largest FromJigyoNendo;
    ''' rows for 2022 and 2023 keep only 2023. Rows also need an enabled 'Nen' entry in
    ''' M_CmmKomonsakiShoriKbn on the same JimushoID and NaibuID. DataVersion is compared as text,
    ''' so '2025' passes and '2023' does not.
    ''' </summary>
    Public Function SelectKomonsaki(ByVal cloudInfo As NenAIOCRSupportTool.ScanSnapCommonUtil.strcCloudInfo) As DataSet
        Dim sqlSelect As String = "SELECT KmnInf.NaibuID, KmnInf.KomonsakiID," & _
                                        " KmnInf.KomonsakiName, KmnInf.FromJigyoNendo," & _
                                        " KmnInf.ToJigyoNendo," & _
                                        " KmnShori.FromJigyoNendo as FromJigyoNendoNen," & _
                                        " KmnShori.ToJigyoNendo as ToJigyoNendoNen," & _
                                        " KmnShori.DataVersion as DataVersionNen" & _
                                        " FROM M_CmmKomonsakiInfo as KmnInf" & _
                                        " INNER JOIN (SELECT KomonsakiID AS MaxKomonsakiID," & _
                                                    " MAX(FromJigyoNendo) AS MaxFromJigyoNendo" & _
                                                    " FROM M_CmmKomonsakiInfo GROUP BY KomonsakiID)" & _
                                                    " AS MaxKmnInf ON KmnInf.KomonsakiID = MaxKmnInf.MaxKomonsakiID" & _
                                                    " AND KmnInf.FromJigyoNendo = MaxKmnInf.MaxFromJigyoNendo" & _
                                        " INNER JOIN M_CmmKomonsakiShoriKbn AS KmnShori" & _
                                        " ON KmnInf.JimushoID = KmnShori.JimushoID" & _
                                        " AND KmnInf.NaibuID = KmnShori.NaibuID" & _
                                        " WHERE KmnShori.SubSystemID = 'Nen'" & _
                                        " AND KmnShori.SubSystemUseFlg = 'True'" & _
                                        " AND KmnShori.DataVersion >= '2024'" & _
                                        "ORDER BY KomonsakiID"
        Return SelectDS(cloudInfo, "KomonsakiList", sqlSelect, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' dvNen is appended to the table name and also names the returned table, so "2024" reads
    ''' M_NenShainInfo2024 into a table named "2024". Only rows whose TeiseiTaihiKbn is '0' are
    ''' returned.
    ''' </summary>
    Public Function SelectNenShainInfo(ByVal cloudInfo As NenAIOCRSupportTool.ScanSnapCommonUtil.strcCloudInfo, ByVal dvNen As String) As DataSet
        Dim sqlSelect As String = "SELECT NaibuID, KanriID, ShainCode, ShainName" & _
                                   " FROM M_NenShainInfo" & dvNen & _
                                   " WHERE JimushoID = 'Jalnorex00'" & _
                                   " AND TeiseiTaihiKbn = '0'"
        Return SelectDS(cloudInfo, dvNen.ToString, sqlSelect, Nothing, Nothing, Nothing)
    End Function

    Public Function SelectJimushoInfo(ByVal cloudInfo As NenAIOCRSupportTool.ScanSnapCommonUtil.strcCloudInfo) As DataSet
        Dim sqlSelect As String = "SELECT *" & _
                                   " FROM M_CmmJimushoInfo" & _
                                   " WHERE JimushoID = 'Jalnorex00'"
        Return SelectDS(cloudInfo, "JimushoInfo", sqlSelect, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' A Nothing jimushoID is sent as an empty string, because a parameter whose value is Nothing
    ''' counts as not supplied and the command would fail.
    ''' </summary>
    Public Function SelectUserInfo(ByVal cloudInfo As NenAIOCRSupportTool.ScanSnapCommonUtil.strcCloudInfo, ByVal jimushoID As String) As DataSet
        Dim sqlSelect As String = "SELECT * FROM M_FwkUser" & _
                                  " WHERE JimushoID = @JimushoID"
        Dim paramList As New List(Of SqlParameter)
        paramList.Add(New SqlParameter("@JimushoID", If(jimushoID, String.Empty)))
        Return SelectDS(cloudInfo, "UserInfoList", sqlSelect, paramList, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Callers that pass con must also pass a live trans on that connection, because the command is
    ''' created from localTran.Connection. Those callers keep ownership of both objects, and this
    ''' method neither rolls back nor disposes them.
    ''' </summary>
    Public Function SelectDS(ByVal cloudInfo As ScanSnapCommonUtil.strcCloudInfo,
                             ByVal tableName As String,
                             ByVal sql As String,
                             ByVal paramList As List(Of SqlParameter),
                             Optional ByVal con As SqlConnection = Nothing,
                             Optional ByVal trans As SqlTransaction = Nothing) As DataSet
        Dim adapter As New SqlDataAdapter
        Dim ds As New DataSet
        Dim localCon As SqlConnection
        Dim localTran As SqlTransaction
        ' With no caller connection, a new connection is opened and a transaction is begun on it.
        ' That transaction is never committed; disposing it in Finally ends it, which does not
        ' matter for SELECT text.
        If con Is Nothing Then
            localCon = New SqlConnection
            localCon = CreateSqlCon(cloudInfo)
            localCon.Open()
            localTran = localCon.BeginTransaction
        Else
            localCon = con
            localTran = trans
        End If

        Try
            Dim cmd As SqlCommand = localTran.Connection.CreateCommand
            cmd.Transaction = localTran
            cmd.CommandType = CommandType.Text
            ' A timeout of zero lets the query run without a time limit.
            cmd.CommandTimeout = 0
            cmd.CommandText = sql

            ' パラメータの設定
            If paramList IsNot Nothing AndAlso paramList.Count > 0 Then
                cmd.Parameters.AddRange(paramList.ToArray())
            End If

            adapter.SelectCommand = cmd
            adapter.Fill(ds)
            ' Fill names its first table "Table"; renaming it lets callers find the result by
            ' name. tableName must not be Nothing.
            ds.Tables(0).TableName = tableName

            Return ds
        Catch ex As Exception
            ' Only a connection this method opened is rolled back and closed before the exception
            ' is rethrown.
            If con Is Nothing Then
                localTran.Rollback()
                localCon.Close()
            End If
            Throw ex
        Finally
            If con Is Nothing Then
                If localTran IsNot Nothing Then
                    localTran.Dispose()
                End If
                If localCon IsNot Nothing Then
                    localCon.Dispose()
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' The connection is returned unopened, and SelectDS opens it. The settings come from shared
    ''' members of strcCloudInfo, not from the cloudInfo argument, and the dataBase argument is not
    ''' read. The registry key is opened read-only and disposed once the string is built, even in
    ''' the cloud branch that does not use it.
    ''' </summary>
    Private Function CreateSqlCon(ByVal cloudInfo As ScanSnapCommonUtil.strcCloudInfo, Optional ByVal dataBase As String = "Pap05DB") As SqlConnection
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\JalnorexSoftware\ePap\DataBase\Pap05DB", False)
        Dim sb As New StringBuilder
        If Not ScanSnapCommonUtil.strcCloudInfo.isCloud Then
            sb.Append("Server=")
            sb.Append(DirectCast(key.GetValue("Server"), String))
            sb.Append(";Database=")
            sb.Append(DirectCast(key.GetValue("DataBase"), String))
            sb.Append(";password=")
            ' The registry stores the password as a byte array encrypted by StringEncoder. The
            ' cloud password is a Base64 string handled by DecryptString.
            sb.Append(DecodeString(DirectCast(key.GetValue("Password"), Byte()), "<DECRYPTION_KEY>"))
            sb.Append(";user id=")
            sb.Append(DirectCast(key.GetValue("UserID"), String))
        Else
            sb.Append("Server=")
            sb.Append(ScanSnapCommonUtil.strcCloudInfo.dbServer)
            sb.Append(";Database=")
            sb.Append(ScanSnapCommonUtil.strcCloudInfo.pap05DBName)
            sb.Append(";password=")
            sb.Append(DecryptString(ScanSnapCommonUtil.strcCloudInfo.dbPassWord, "<DECRYPTION_KEY>"))
            sb.Append(";user id=")
            sb.Append(ScanSnapCommonUtil.strcCloudInfo.dbUserID)
        End If
        Return New SqlClient.SqlConnection(sb.ToString)
        End Using
    End Function

    ''' <summary>
    ''' The decrypted bytes are read as UTF-16, so the stored value must have been encrypted from
    ''' UTF-16 text.
    ''' </summary>
    Private Function DecodeString(ByVal sourceBinary() As Byte, ByVal key As String) As String
        Dim encoder As New Text.UnicodeEncoding
        Return encoder.GetString(StringEncoder(sourceBinary, key, False))
    End Function

    ''' <summary>
    ''' isEncode picks encryption or decryption with the same key and IV, so the two directions are
    ''' inverse. The result is whatever bytes the crypto stream writes into memory.
    ''' </summary>
    Protected Function StringEncoder(ByVal sourceData() As Byte, ByVal key As String, ByVal isEncode As Boolean) As Byte()
        Dim IV() As Byte = New Byte() {&HB, &H3, &HF, &H6, _
                                       &H0, &H1, &HA, &H5, _
                                       &HE, &H7, &H4, &H2, _
                                       &HC, &H9, &HD, &H8}
        Dim tmpKey() As Byte
        Dim oRD As New RijndaelManaged
        Dim _txt As New System.Text.UnicodeEncoding
        Dim msEnc As MemoryStream = Nothing
        Dim opCry As CryptoStream = Nothing
        Dim objSHA As New System.Security.Cryptography.SHA256Managed
        Dim ICT As ICryptoTransform

        Try
            ' SHA-256 turns any key text into 32 bytes, a valid Rijndael key length. The default
            ' 128-bit block needs the 16-byte IV above.
            tmpKey = objSHA.ComputeHash(_txt.GetBytes(key))
            If isEncode Then
                ICT = oRD.CreateEncryptor(tmpKey, IV)
            Else
                ICT = oRD.CreateDecryptor(tmpKey, IV)
            End If
            msEnc = New MemoryStream
            opCry = New CryptoStream(msEnc, ICT, CryptoStreamMode.Write)

            Dim baretArry() As Byte
            opCry.Write(sourceData, 0, sourceData.Length)
            ' FlushFinalBlock processes the last padded block; without it the final bytes would be
            ' missing from msEnc.
            opCry.FlushFinalBlock()
            ReDim baretArry(sourceData.Length)
            Return msEnc.ToArray
        Catch ex As Exception
            Throw ex
        Finally
            If Not opCry Is Nothing Then
                opCry.Close()
            End If
            If Not msEnc Is Nothing Then
                msEnc.Close()
            End If
        End Try
    End Function

    Public Function DecryptString(str As String, ByVal key As String) As String
        ' VB's = treats Nothing as equal to String.Empty, so a Nothing input also returns an empty
        ' string.
        If str = String.Empty Then
            Return String.Empty
        End If

        Dim des As New DESCryptoServiceProvider()
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        ' DES needs 8-byte Key and IV, and both are derived from the same UTF-8 key bytes, so they
        ' are equal.
        des.Key = ResizeBytesArray(keyBytes, des.Key.Length)
        des.IV = ResizeBytesArray(keyBytes, des.IV.Length)

        ' The input must be Base64; the decrypted bytes are then read back as UTF-8 text.
        Dim bytes As Byte() = Convert.FromBase64String(str)
        Dim ms As New MemoryStream(bytes)
        Dim decryptor As ICryptoTransform = des.CreateDecryptor()
        Dim cs As New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
        Dim sr As New StreamReader(cs, System.Text.Encoding.UTF8)
        Dim decrypted As String = sr.ReadToEnd()
        sr.Close()
        cs.Close()
        ms.Close()

        Return decrypted
    End Function
    ''' <summary>
    ''' Fits bytes to exactly newSize bytes. Shorter input is copied and padded with zeros. Longer
    ''' input is XOR-folded cyclically: with 10 bytes and newSize 8, bytes 8 and 9 are XORed into
    ''' positions 0 and 1.
    ''' </summary>
    Private Function ResizeBytesArray(bytes As Byte(), newSize As Integer) As Byte()
        Dim newBytes As Byte() = New Byte(newSize - 1) {}
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            Dim j As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                newBytes(j) = newBytes(j) Xor bytes(i)
                j += 1
                If j >= newBytes.Length Then
                    j = 0
                End If
            Next
        End If
        Return newBytes
    End Function

#End Region

End Class
