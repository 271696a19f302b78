Imports System
Imports System.Windows.Forms
Imports System.Collections
Imports System.Reflection
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Net
Imports System.Net.Sockets
Imports System.Web
Imports Microsoft.Win32
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Data.FwkConst
Imports Jalnorex.Pap05.Framework.UI.HirobaWebService
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports System.Net.NetworkInformation
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports System.Runtime.InteropServices.Marshal
Imports System.Management
Imports System.ServiceProcess
Imports System.Xml.Serialization
Imports Jalnorex.Pap05.Framework.Access
''' <summary>
''' Launches member web pages in a browser, drives an external share-box upload tool, lists and
''' downloads share-box files, and synchronises advisory-client records with a remote web service.
''' Most page methods load a URL XML through GetYurikagoUrl, classify the stored login with
''' GetHirobaLogin or GetLogin, then either build an auto-login URL or fall back to the iURL node.
''' Client sync gets a key from GetAttestationKey, which caches it in shared fields across all
''' instances. GetShareBoxList fills the shared service client and user info that ShareBoxDownLoad
''' reuses, so a listing must run before any download.
''' </summary>
Public Class YurikagoUtil

    ''' <summary>
    ''' Shared by every instance, so one cached key serves the whole process; GetAttestationKey
    ''' returns it while the server still accepts it and clears it whenever the stored link ID or
    ''' password changes.
    ''' </summary>
    Private Shared m_Attestationkey As String             '個人認証キー
    ''' <summary>
    ''' Together with the next field, records which link ID and password the cached key was issued
    ''' for; GetAttestationKey compares them with the current system settings on every call.
    ''' </summary>
    Private Shared m_YurikagoID As String             '認証キー取得するときにrequestに設定するID。
    Private Shared m_YurikagoPass As String             '認証キー取得するときにrequestに設定するパスワード。

    ''' <summary>
    ''' Passed unchanged as the first argument of each clientOperator call (linkageOffice,
    ''' getClientList, setClient).
    ''' </summary>
    Private webVersion As String = "1"                  'WebServiceのバージョン

    ''' <summary>
    ''' Sent as the tenantId query value in every Hiroba auto-login URL built by the Show methods,
    ''' GetWebMenuContext, GetDwldHirobaInfoContext and GetYurikagoUrlNode.
    ''' </summary>
    Private Const Con_TenantID As String = "jalnorex"
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Boolean
    '連携クライアントの実行
    Private Shared m_wsOazukari As OazukariWebService
    ''' <summary>
    ''' Holds the latest Restore response so the FTP file name it carries can be used after the
    ''' download for the rename step.
    ''' </summary>
    Private Shared m_fileDownloadResponse As FileDownloadResponse = Nothing
    ''' <summary>
    ''' Rebuilt for each download from m_userInfo, so it always uses the FTP credentials of the most
    ''' recent share-box login.
    ''' </summary>
    Private Shared m_ftpClient As HirobaWebFtpClient
    ''' <summary>
    ''' Filled by GetShareBoxList from the login response (ticket, FTP user, password and host split
    ''' from FtpInfo); ShareBoxDownLoad hands it to the FTP client, so a download before any listing
    ''' has no login data.
    ''' </summary>
    Private Shared m_userInfo As HirobaWebDataClass.UserClass

#Region "集い"
    ''' <summary>
    ''' Opens the Tsudoi page; when the stored Hiroba login is usable it goes through the Hiroba
    ''' login endpoint with href and authenticated both set to the Tsudoi URL, otherwise it opens
    ''' the Tsudoi iURL directly.
    ''' </summary>
    Public Sub ShowTsudoi(ByVal UserContext As UserContextData, ByVal UserID As String, Optional ByVal HirobaUserID As String = "", Optional ByVal HirobaPassword As String = "")
        ' Hiroba URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        ' GetYurikagoUrl has already shown an error message and logged the cause when it returns
        ' Nothing, so this method just stops without a second message.
        If lrsXmlDom Is Nothing Then
            Exit Sub
        Else
            Try
                Dim YurikagoData As HirobaLoginData
                Dim yurikagoLogic As New FwkHirobaLogicGW
                ' Reads the Hiroba member setting, user ID and password stored for the given user;
                ' these decide below whether an auto-login URL can be built.
                YurikagoData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
                'ユーザー指定がある場合は、その顧問先のIDで検索だけするように変える
                If Trim(HirobaUserID) <> "" Then
                    ' A caller-supplied ID replaces both stored values, so the password is taken
                    ' from the argument even when that argument is empty; a blank or
                    ' whitespace-only ID keeps the stored login.
                    YurikagoData.HirobaUserID = HirobaUserID
                    YurikagoData.HirobaPassword = HirobaPassword
                End If
                ' GetHirobaLogin yields None when the user is not a Hiroba member or has no Hiroba
                ' ID, so either condition leads to the plain iURL page.
                Dim YurikagoState As HirobaLoginSetting = GetHirobaLogin(YurikagoData.HirobaMemberSetting, YurikagoData.HirobaUserID)
                '該当するサービスがある時
                Dim url As String = ""
                Dim webName As String = ""
                Dim para As String = String.Empty
                ' The query is assembled as
                ' tenantId=<tenant>&memberId=<ID>&password=<password>&href=<Tsudoi
                ' URL>&authenticated=<Tsudoi URL> and appended after a question mark to the
                ' HirobaLogin URL.
                If YurikagoState <> HirobaLoginSetting.None Then
                    url = lrsXmlDom("Yurikago")("HirobaLogin")("URL").InnerText
                    para = para & "tenantId=" & Con_TenantID
                    para = para & "&"
                    para = para & "memberId=" & YurikagoData.HirobaUserID
                    para = para & "&"
                    para = para & "password=" & YurikagoData.HirobaPassword
                    para = para & "&"
                    para = para & "href=" & lrsXmlDom("Yurikago")("Tsudoi")("URL").InnerText
                    para = para & "&"
                    para = para & "authenticated=" & lrsXmlDom("Yurikago")("Tsudoi")("URL").InnerText
                    ' Process.Start with a URL string hands it to the shell, which opens it in the
                    ' default browser.
                    Process.Start(url & "?" & para)
                Else
                    '該当サービスなしの場合はURL変更
                    url = lrsXmlDom("Yurikago")("Tsudoi")("iURL").InnerText
                    Process.Start(url)
                End If
            Catch ex As System.Exception
                ' Any failure inside the block, including a missing XML node (the element indexer
                ' returns Nothing, so the next member access throws), is logged with its stack
                ' trace and reported with the exception message.
                Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                UIUtil.ShowErrorMessage("ページの表示処理に失敗しました。" & vbNewLine & ex.Message)
                Exit Sub
            End Try
        End If
    End Sub
#End Region

#Region "文書管理"
    ''' <summary>
    ''' Opens the share-box page through the Hiroba login endpoint or its iURL, using the same
    ''' decision as ShowTsudoi but without the ID override; a non-blank CorporateID selects that
    ''' client's box.
    ''' </summary>
    Public Sub ShowShareBox(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal CorporateID As String)
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()

        If lrsXmlDom Is Nothing Then
            Exit Sub
        Else
            Try
                Dim YurikagoData As HirobaLoginData
                Dim yurikagoLogic As New FwkHirobaLogicGW
                YurikagoData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
                Dim YurikagoState As HirobaLoginSetting = GetHirobaLogin(YurikagoData.HirobaMemberSetting, YurikagoData.HirobaUserID)
                '該当するサービスがある時
                Dim url As String = ""
                Dim webName As String = ""
                Dim para As String = String.Empty
                If YurikagoState <> HirobaLoginSetting.None Then
                    url = lrsXmlDom("Yurikago")("HirobaLogin")("URL").InnerText
                    para = para & "tenantId=" & Con_TenantID
                    para = para & "&"
                    para = para & "memberId=" & YurikagoData.HirobaUserID
                    para = para & "&"
                    para = para & "password=" & YurikagoData.HirobaPassword
                    para = para & "&"
                    ' Example: CorporateID "123" gives href=<ShareBox
                    ' URL>?customerID=123&authenticated=<ShareBox URL>?customerID=123, so the
                    ' second question mark sits inside the href value; a whitespace-only ID is
                    ' treated as absent.
                    If Trim(CorporateID) <> "" Then
                        '顧問先指定ありの処理
                        'リダイレクト先はsharebox/Login発行先と統一する
                        para &= "href=" & lrsXmlDom("Yurikago")("ShareBox")("URL").InnerText & "?customerID=" & CorporateID
                        para &= "&"
                        para &= "authenticated=" & lrsXmlDom("Yurikago")("ShareBox")("URL").InnerText & "?customerID=" & CorporateID
                    Else
                        '通常処理
                        para = para & "href=" & lrsXmlDom("Yurikago")("ShareBox")("URL").InnerText
                        para = para & "&"
                        para = para & "authenticated=" & lrsXmlDom("Yurikago")("ShareBox")("URL").InnerText
                    End If
                    Process.Start(url & "?" & para)
                Else
                    '該当サービスなしの処理
                    url = lrsXmlDom("Yurikago")("ShareBox")("iURL").InnerText
                    Process.Start(url)
                End If
            Catch ex As System.Exception
                Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                UIUtil.ShowErrorMessage("ページの表示処理に失敗しました。" & vbNewLine & ex.Message)
                Exit Sub
            End Try
        End If
    End Sub
    ''' <summary>
    ''' 顧問先BOXアップロード
    ''' </summary>
    ''' <param name="UserContext"></param>
    ''' <param name="UploadFilePath"></param>
    ''' <param name="DocumentName"></param>
    ''' <param name="Comment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShareBoxUpload(ByVal UserContext As UserContextData, ByVal UploadFilePath As String, ByVal DocumentName As String, ByVal Comment As String, ByVal CorporateID As String) As Boolean
        ' Declared before the Try so the Finally block can still delete the parameter file, which
        ' holds the encrypted credentials, whichever path the method leaves by; it stays Nothing
        ' if an exception occurs before it is set.
        Dim LinkParamFilePath As String = Nothing

        Try
            '広場ユーザ、パスワードは登録が必須の為、存在する前提で処理を行う
            '広場IDを取得
            Dim hirobaLogic As New FwkHirobaLogicGW
            Dim HirobaData As HirobaLoginData
            ' Credentials come from the signed-in user in the context, not from a parameter; both
            ' must be non-blank or the method stops with a message and returns False.
            HirobaData = hirobaLogic.GetLoginSetting(UserContext, UserContext.User.UserID)

            '広場IDが空の場合
            If Trim(HirobaData.HirobaUserID) = "" Then
                'メッセージ処理にて「Cmm_Err_ShareBoxNotUserID」を表示し、処理終了
                UIUtil.ShowMessage(UserContext, "Cmm_Err_ShareBoxNotUserID")
                Return False
            End If
            'パスワードが空の場合
            If Trim(HirobaData.HirobaPassword) = "" Then
                'メッセージ処理にて「Cmm_Err_ShareBoxNotPassword」を表示し、処理終了
                UIUtil.ShowMessage(UserContext, "Cmm_Err_ShareBoxNotPassword")
                Return False
            End If

            'レジストリよりインストール先を取得し、
            'Tools\JalnorexShareBox\LocalToolShareBox.exeが存在しない場合、
            'メッセージ処理にて「Cmm_Err_ShareBoxNotTool」を表示し、処理終了
            Dim YurikagoTool As String = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("InstallPosition", "InstallInfo")
            '2015ver4.0.3 SaaS対応 start
            If AccessController.Instance.isCloud = False Then
                YurikagoTool = YurikagoTool & "ePAP\Tools\JalnorexShareBox\LocalToolShareBox.exe"
            Else
                YurikagoTool = YurikagoTool & "ePAPCloud\Tools\JalnorexShareBox\LocalToolShareBox.exe"
            End If
            '2015ver4.0.3 SaaS対応 end
            If System.IO.File.Exists(YurikagoTool) = False Then
                UIUtil.ShowMessage(UserContext, "Cmm_Err_ShareBoxNotTool")
                Return False
            End If

            'ApplicationDataフォルダ内のoazukari(shareBox)フォルダフルパスを取得する
            'oazukari(shareBox)フォルダ内にSystemLinkParam/SystemLinkResult.xmlが存在した場合、それらのファイルを削除する
            'フォルダが存在しなかった場合、フォルダを新規作成する

            Dim LinkParamFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\oazukari(shareBox)\"
            LinkParamFilePath = LinkParamFile & "SystemLinkParam.xml"
            Dim LinkResultFilePath As String = LinkParamFile & "SystemLinkResult.xml"
            ' Old parameter and result files are removed before the run, so a result left from an
            ' earlier upload can never be read as the outcome of this one.
            If Directory.Exists(LinkParamFile) Then
                If File.Exists(LinkParamFilePath) Then
                    File.Delete(LinkParamFilePath)
                End If
                If File.Exists(LinkResultFilePath) Then
                    File.Delete(LinkResultFilePath)
                End If
            Else
                ' A fresh folder cannot hold stale files, so it only needs creating.
                Directory.CreateDirectory(LinkParamFile)
            End If

            'ネットワークに接続されているかどうかを確認
            '接続されていない場合、
            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
                'エラーメッセージを表示し、処理終了
                UIUtil.ShowErrorMessage("インターネットに接続できませんでした。インターネット設定を確認した後に再度おこなってください。")
                Return False
            End If

            '主処理
            'SystemLinkParamファイルを生成する
            Call CreateLinkParamFile(LinkParamFilePath, HirobaData.HirobaUserID, HirobaData.HirobaPassword, UploadFilePath, DocumentName, Comment, CorporateID)

            '次に、ローカルアップロードツールのアプリケーションを実行し、終了まで待機する
            Call procStart(YurikagoTool, "")

            '次に、ローカルアップロードツールより受け渡されるSystemLinkResult.xml内のCodeを取得する
            Dim strOutval As String = ""

            ' When the tool exits without writing a result file, a generic exception message
            ' reporting no response is shown and False returned.
            If File.Exists(LinkResultFilePath) = True Then
                strOutval = GetXMLValue(LinkResultFilePath, "Code")
                'CodeがNOR_ENDの場合は正常終了

                If strOutval = "NOR_END" Then
                    Return True
                ElseIf strOutval = "CANCEL" Then
                    UIUtil.ShowMessage(UserContext, "Cmm_Inf_ShareBox" & strOutval, "1", strOutval)
                    Return False
                Else
                    If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
                        UIUtil.ShowErrorMessage("インターネットに接続できませんでした。インターネット設定を確認した後に再度おこなってください。")
                        Return False
                    Else
                        UIUtil.ShowMessage(UserContext, "Cmm_Err_ShareBox" & strOutval, "1", strOutval)
                        Return False
                    End If
                End If
            Else
                UIUtil.ShowMessage(UserContext, "Cmm_Err_ShareBoxException", "1", "アップロードプログラムからの応答がありません。連携結果ファイルが出力されませんでした。")
                Return False
            End If

        Catch ex As Exception
            Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
            UIUtil.ShowMessage(UserContext, "Cmm_Err_ShareBoxException", "1", ex.Message)
            Return False
        Finally
            '連携パラメータファイル内のパスワード情報を削除する為、シリアライズしたファイルを削除
            If File.Exists(LinkParamFilePath) Then
                File.Delete(LinkParamFilePath)
            End If
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Serialises a SystemLinkParam to the given path; FileMode.Create truncates any existing file,
    ''' and the stream is closed in Finally even when serialisation throws.
    ''' </summary>
    Private Sub CreateLinkParamFile(ByVal LinkParamFilePath As String, ByVal UserID As String, ByVal Password As String, ByVal UploadFilePath As String, ByVal DocumentName As String, ByVal Comment As String, ByVal CorporateID As String)

        Dim lobjFStream As FileStream = Nothing
        Dim strtmpErrCode As New StringBuilder

        Dim linkParam = New SystemLinkParam

        Try
            ' SystemLinkParamの設定
            linkParam.UserId = EncryptString(UserID)
            linkParam.Password = EncryptString(Password)
            ' Matches the field default, so the written file carries 1 whether or not this line
            ' runs.
            linkParam.LogSaveSpan = 1
            linkParam.Param1 = UploadFilePath
            linkParam.Param2 = DocumentName
            linkParam.Param3 = Comment
            linkParam.Param4 = CorporateID

            ' 作成したデータをXML出力
            lobjFStream = New FileStream(LinkParamFilePath, FileMode.Create)
            Dim xs = New XmlSerializer(GetType(SystemLinkParam))
            xs.Serialize(lobjFStream, linkParam)
        Catch exp As Exception
            Throw exp
        Finally
            '完了
            If lobjFStream IsNot Nothing Then
                Call lobjFStream.Close()
            End If
        End Try

    End Sub


    Private Function DecryptString(ByVal str As String) As String
        '共有キー
        Const password As String = "<ENCRYPTION_KEY>"
        Dim bs As Byte()
        Dim decStr As String = String.Empty

        'TripleDESCryptoServiceProviderオブジェクトを作成
        Dim TripleDES As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
        '共有キーとIVをバイト型配列に変換
        Dim key As Byte() = System.Text.Encoding.UTF8.GetBytes(password)
        TripleDES.Key = ResizeBytesArray(key, TripleDES.Key.Length)
        TripleDES.IV = ResizeBytesArray(key, TripleDES.IV.Length)
        '文字列をバイト型配列に変換する
        bs = System.Convert.FromBase64String(str)

        '復号化する
        '復号されたデータを取得するためのストリーム
        Using msDecrypt As New System.IO.MemoryStream(bs)
            '復号するためのオブジェクト
            Dim desStream As New System.Security.Cryptography.CryptoStream(msDecrypt, TripleDES.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Read)
            '復号されたデータを取得するためのストリーム
            Using srDecrypt As New System.IO.StreamReader(desStream, System.Text.Encoding.UTF8)

                decStr = srDecrypt.ReadToEnd()
            End Using
        End Using

        Return decStr
    End Function
    ''' <summary>
    ''' Encrypts UTF-8 text with Triple DES and returns Base64; key and IV are both derived from the
    ''' same constant through ResizeBytesArray, so the same input always yields the same output.
    ''' </summary>
    Private Function EncryptString(ByVal str As String) As String

        Const password As String = "<ENCRYPTION_KEY>"

        Dim buf As Byte() = Nothing

        '文字列をバイト型配列に変換
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(str)


        ' TripleDESCryptoServiceProviderオブジェクトの作成
        Dim TripleDES As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
        '共有キーとIVをバイト型配列に変換
        Dim key As Byte() = System.Text.Encoding.UTF8.GetBytes(password)
        ' The provider's default key is 24 bytes and its IV 8 bytes, so the constant's bytes are
        ' folded or padded to those sizes; mode and padding stay at the provider defaults, CBC and
        ' PKCS7.
        TripleDES.Key = ResizeBytesArray(key, TripleDES.Key.Length)
        TripleDES.IV = ResizeBytesArray(key, TripleDES.IV.Length)

        '暗号化する
        '暗号化されたデータを取得するためのストリーム
        Using msEncrypt As New System.IO.MemoryStream()
            '暗号化するためのオブジェクト
            Dim desStream As New System.Security.Cryptography.CryptoStream(msEncrypt, TripleDES.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
            Try
                '書き込み
                desStream.Write(strBytes, 0, strBytes.Length)
                ' FlushFinalBlock writes the padded last block; reading the memory stream before
                ' it would lose that block and produce ciphertext that cannot be decrypted.
                desStream.FlushFinalBlock()

                ' Taken before desStream is closed, because closing the crypto stream also closes
                ' the memory stream it wraps.
                buf = msEncrypt.ToArray()
            Finally
                desStream.Close()
            End Try
        End Using

        Return System.Convert.ToBase64String(buf)
    End Function
    ''' <summary>
    ''' Resizes by zero-padding a shorter array or XOR-folding a longer one cyclically into the new
    ''' size.
    ''' </summary>
    Private Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        Dim newBytes As Byte() = New Byte(newSize - 1) {}
        ' Example for the short case: 5 input bytes into size 8 gives those 5 bytes followed by
        ' three zero bytes.
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            ' Example for the long case: 10 bytes into size 8 puts bytes 0 to 7 in place, then
            ' byte 8 is XORed into position 0 and byte 9 into position 1.
            Dim pos As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                newBytes(pos) = CByte(newBytes(pos) Xor bytes(i))
                pos += 1
                If pos >= newBytes.Length Then
                    pos = 0
                End If
            Next
        End If
        Return newBytes
    End Function

    '$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
    '結果ファイルからＸＭＬデータを取得する
    '$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
    Private Function GetXMLValue(ByVal ArgXmlPath As String, ByVal ArgNodePath As String) As String

        Dim WkXmlDocument As XmlDocument = Nothing
        Dim WkXmlNodeList As XmlNodeList

        Try
            WkXmlDocument = New XmlDocument
            ' With no resolver, DTDs and external entities referenced from the file are not
            ' fetched while it is loaded.
            WkXmlDocument.XmlResolver = Nothing

            Call WkXmlDocument.Load(ArgXmlPath)
            WkXmlNodeList = WkXmlDocument.GetElementsByTagName(ArgNodePath)

            ' GetElementsByTagName matches at any depth, so a Code element nested anywhere in the
            ' result file is found, and only the first match counts.
            If WkXmlNodeList Is Nothing OrElse WkXmlNodeList.Count < 1 Then
                Return ""
            End If

            Return WkXmlNodeList(0).InnerText
        Catch exp As Exception
            Throw exp
        Finally
            If WkXmlDocument IsNot Nothing Then
                WkXmlDocument = Nothing
            End If
        End Try

    End Function

    '$$$$$$$$$$$$$$$$$$$$$$$$$$$
    '外部アプリケーションを起動する
    '$$$$$$$$$$$$$$$$$$$$$$$$$$$
    Private Function procStart(ByVal FileName As String, ByVal Arguments As String) As Integer

        Dim ReturnCode As Integer = -1
        Dim lobjProcessInfo As ProcessStartInfo
        Dim lobjProcess As Process = Nothing

        Try
            lobjProcessInfo = New ProcessStartInfo()
            lobjProcessInfo.FileName = FileName
            lobjProcessInfo.Arguments = Arguments
            ' Shell execution lets the file name be resolved the way the shell does rather than
            ' requiring a plain executable path.
            lobjProcessInfo.UseShellExecute = True
            lobjProcess = Process.Start(lobjProcessInfo)

            'Process終了まで待機
            Call lobjProcess.WaitForExit()
            ReturnCode = lobjProcess.ExitCode


            If ReturnCode <> 0 Then
                Logger.Instance.WriteLine(LogLevel.Warning, FileName & ":" & Arguments & "リターンコード[" & ReturnCode & "]")
            End If

            Return ReturnCode
        Catch exp As Exception
            Logger.Instance.WriteLine(LogLevel.Warning, FileName & ":" & Arguments & vbNewLine & exp.ToString())
            Throw exp
        Finally
            If lobjProcess IsNot Nothing Then
                ' Disposing releases the process handle; it runs on both success and failure
                ' because it sits in Finally.
                Call lobjProcess.Dispose()
                lobjProcess = Nothing
            End If
        End Try

    End Function

    '$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$

#Region "文書共有"
    ''' <summary>
    ''' Opens the Hiroba top page, with href and authenticated both set to the Hiroba URL when the
    ''' login is usable, otherwise the Hiroba iURL; the flow matches ShowShareBox without a
    ''' corporate ID.
    ''' </summary>
    Public Sub ShowHirobaTopPage(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        Else
            Try
                Dim YurikagoData As HirobaLoginData
                Dim yurikagoLogic As New FwkHirobaLogicGW
                YurikagoData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
                Dim YurikagoState As HirobaLoginSetting = GetHirobaLogin(YurikagoData.HirobaMemberSetting, YurikagoData.HirobaUserID)
                '該当するサービスがある時
                Dim url As String = ""
                Dim webName As String = ""
                Dim para As String = String.Empty
                If YurikagoState <> HirobaLoginSetting.None Then
                    url = lrsXmlDom("Yurikago")("HirobaLogin")("URL").InnerText
                    para = para & "tenantId=" & Con_TenantID
                    para = para & "&"
                    para = para & "memberId=" & YurikagoData.HirobaUserID
                    para = para & "&"
                    para = para & "password=" & YurikagoData.HirobaPassword
                    para = para & "&"
                    para = para & "href=" & lrsXmlDom("Yurikago")("Hiroba")("URL").InnerText
                    para = para & "&"
                    para = para & "authenticated=" & lrsXmlDom("Yurikago")("Hiroba")("URL").InnerText
                    Process.Start(url & "?" & para)
                Else
                    '該当サービスなしの場合はiURL
                    url = lrsXmlDom("Yurikago")("Hiroba")("iURL").InnerText
                    Process.Start(url)
                End If
            Catch ex As System.Exception
                Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                UIUtil.ShowErrorMessage("ページの表示処理に失敗しました。" & vbNewLine & ex.Message)
                Exit Sub
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same flow as ShowHirobaTopPage but targets the HirobaStorage node for both the auto-login
    ''' target and the fallback iURL.
    ''' </summary>
    Public Sub ShowHirobaStorage(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' Hiroba URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        Else
            Try
                Dim YurikagoData As HirobaLoginData
                Dim yurikagoLogic As New FwkHirobaLogicGW
                YurikagoData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
                Dim YurikagoState As HirobaLoginSetting = GetHirobaLogin(YurikagoData.HirobaMemberSetting, YurikagoData.HirobaUserID)
                '該当するサービスがある時
                Dim url As String = ""
                Dim webName As String = ""
                Dim para As String = String.Empty
                If YurikagoState <> HirobaLoginSetting.None Then
                    url = lrsXmlDom("Yurikago")("HirobaLogin")("URL").InnerText
                    para = para & "tenantId=" & Con_TenantID
                    para = para & "&"
                    para = para & "memberId=" & YurikagoData.HirobaUserID
                    para = para & "&"
                    para = para & "password=" & YurikagoData.HirobaPassword
                    para = para & "&"
                    para = para & "href=" & lrsXmlDom("Yurikago")("HirobaStorage")("URL").InnerText
                    para = para & "&"
                    para = para & "authenticated=" & lrsXmlDom("Yurikago")("HirobaStorage")("URL").InnerText
                    Process.Start(url & "?" & para)
                Else
                    '該当サービスなしの場合はURL変更
                    url = lrsXmlDom("Yurikago")("HirobaStorage")("iURL").InnerText
                    Process.Start(url)
                End If
            Catch ex As System.Exception
                Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                UIUtil.ShowErrorMessage("ページの表示処理に失敗しました。" & vbNewLine & ex.Message)
                Exit Sub
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same flow as ShowHirobaTopPage but targets the HirobaLounge node for both the auto-login
    ''' target and the fallback iURL.
    ''' </summary>
    Public Sub ShowHirobaLounge(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' Hiroba URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        Else
            Try
                Dim YurikagoData As HirobaLoginData
                Dim yurikagoLogic As New FwkHirobaLogicGW
                YurikagoData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
                Dim YurikagoState As HirobaLoginSetting = GetHirobaLogin(YurikagoData.HirobaMemberSetting, YurikagoData.HirobaUserID)
                '該当するサービスがある時
                Dim url As String = ""
                Dim webName As String = ""
                Dim para As String = String.Empty
                If YurikagoState <> HirobaLoginSetting.None Then
                    url = lrsXmlDom("Yurikago")("HirobaLogin")("URL").InnerText
                    para = para & "tenantId=" & Con_TenantID
                    para = para & "&"
                    para = para & "memberId=" & YurikagoData.HirobaUserID
                    para = para & "&"
                    para = para & "password=" & YurikagoData.HirobaPassword
                    para = para & "&"
                    para = para & "href=" & lrsXmlDom("Yurikago")("HirobaLounge")("URL").InnerText
                    para = para & "&"
                    para = para & "authenticated=" & lrsXmlDom("Yurikago")("HirobaLounge")("URL").InnerText
                    Process.Start(url & "?" & para)
                Else
                    '該当サービスなしの場合はiURL
                    url = lrsXmlDom("Yurikago")("HirobaLounge")("iURL").InnerText
                    Process.Start(url)
                End If
            Catch ex As System.Exception
                Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                UIUtil.ShowErrorMessage("ページの表示処理に失敗しました。" & vbNewLine & ex.Message)
                Exit Sub
            End Try
        End If
    End Sub
#End Region


#Region "Yurikago"
    ''' <summary>
    ''' Opens the top page using the three-state result of GetLogin; unlike the Hiroba methods there
    ''' is no Try here, so a missing XML node or a failing login lookup raises to the caller.
    ''' </summary>
    Public Sub ShowTopPage(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はiURL
                url = lrsXmlDom("Yurikago")("TopPage")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("TopPage")("URL").InnerText
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("TopPage")("URL").InnerText
        End Select

        ' The private ShowWeb logs and swallows launch failures, so the caller does not learn that
        ' the browser failed to open.
        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    ''' <summary>
    ''' Same three-way choice as ShowTopPage, applied to the Report node.
    ''' </summary>
    Public Sub ShowReport(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)
        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はiURL
                url = lrsXmlDom("Yurikago")("Report")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("Report")("URL").InnerText
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("Report")("URL").InnerText
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    Public Sub ShowTodokede(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal myOwner As FormBase)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はiURL
                url = lrsXmlDom("Yurikago")("Todokede")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("Todokede")("URL").InnerText
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("Todokede")("URL").InnerText
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    ''' <summary>
    ''' Same three-way choice as ShowTopPage, applied to the Storage node.
    ''' </summary>
    Public Sub ShowStorage(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はURL変更
                url = lrsXmlDom("Yurikago")("Storage")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("Storage")("URL").InnerText
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("Storage")("URL").InnerText
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    ''' <summary>
    ''' Same three-way choice as ShowTopPage, applied to the ZeimuDB node.
    ''' </summary>
    Public Sub ShowZeimuDB(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal myOwner As FormBase)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はiURL
                url = lrsXmlDom("Yurikago")("ZeimuDB")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("ZeimuDB")("URL").InnerText
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("ZeimuDB")("URL").InnerText
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    Public Sub ShowFormHelp(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal HelpID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はURL変更
                url = lrsXmlDom("Yurikago")("Todokede")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("FormHelp")("URL").InnerText & HelpID
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("FormHelp")("URL").InnerText & HelpID
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    Public Sub ShowFormRenkei(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal OpenURL As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はURL変更
                url = lrsXmlDom("Yurikago")("Todokede")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("FormRenkei")("URL").InnerText & OpenURL
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("FormRenkei")("URL").InnerText & OpenURL
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    Public Sub ShowFormRireki(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はiURL
                url = lrsXmlDom("Yurikago")("Todokede")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("FormRireki")("URL").InnerText
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("FormRireki")("URL").InnerText
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    Public Sub ShowPdfFormHelp(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal HelpID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はURL変更
                url = lrsXmlDom("Yurikago")("Todokede")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("PdfFormHelp")("URL").InnerText & HelpID
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("PdfFormHelp")("URL").InnerText & HelpID
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    Public Sub ShowPdfFormKisai(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal KisaiID As String)
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        Dim yurikagoLogic As New FwkYurikagoLogicGW
        Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(UserContext, UserID)
        Dim url As String = ""
        '該当するサービスがある時
        Dim YurikagoDatas As FwkConst.YurikagoLoginSetting = GetLogin(YurikagoData.YurikagoMemberSetting, YurikagoData.YurikagoUserID)

        Select Case YurikagoDatas
            Case Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoLoginSetting.None
                '該当サービスなしの場合はURL変更
                url = lrsXmlDom("Yurikago")("Todokede")("iURL").InnerText
            Case YurikagoLoginSetting.Customer
                'Yurikagoユーザーのみ
                url = lrsXmlDom("Yurikago")("PdfFormKisai")("URL").InnerText & KisaiID
            Case YurikagoLoginSetting.CustomerAndLogin
                'Yurikago会員＋顧問先
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("PdfFormKisai")("URL").InnerText & KisaiID
        End Select

        ShowWeb(url, YurikagoData, YurikagoDatas)
    End Sub

    ''' <summary>
    ''' Returns the FormDB Update text from the URL XML; when the XML cannot be loaded, Exit
    ''' Function leaves the result at Nothing.
    ''' </summary>
    Public Function GetServerFormUpdate(ByVal UserContext As UserContextData) As String
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Function
        End If

        Dim Update As String = ""

        Update = lrsXmlDom("Yurikago")("FormDB")("Update").InnerText

        Return Update

    End Function

    ''' <summary>
    ''' Reads the FormUpdateInfo application setting, with an empty string when it is absent;
    ''' SettodokedeLastUpdate writes the same key.
    ''' </summary>
    Public Function GettodokedeLastUpdate() As String
        Dim LastUpdate As String

        LastUpdate = Jalnorex.Pap05.Framework.Library.ConfigUtil.GetAppSettingsProperty("FormUpdateInfo", "")
        Return LastUpdate
    End Function

    Public Sub SettodokedeLastUpdate(ByVal LastUpdate As String)
        Dim CfgPath As String

        ' The config file is the entry executable path plus .config, for example App.exe gives
        ' App.exe.config, so the value lands in the running program's own configuration.
        CfgPath = System.Reflection.Assembly.GetEntryAssembly().Location & ".config"
        '更新日を書き込みます。
        Jalnorex.Pap05.Framework.Library.ConfigUtil.SetAppSettingsProperty("FormUpdateInfo", LastUpdate, CfgPath)

    End Sub

    ''' <summary>
    ''' Returns the FormDB Folder text from the URL XML, or Nothing when the XML cannot be loaded.
    ''' </summary>
    Public Function GettodokedeFormUpdateFolder() As String
        ' ゆりかご倶楽部URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Function
        End If

        Dim Folder As String

        Folder = lrsXmlDom("Yurikago")("FormDB")("Folder").InnerText

        Return Folder

    End Function
#End Region


    ''' <summary>ゆりかご倶楽部Web情報取得</summary>
    ''' <returns></returns>
    Public Function GetYurikagoUrl() As XmlDocument
        ' ゆりかご倶楽部Web URL情報が記録されたXMLFILE取得
        Dim FilePath As String = Jalnorex.Pap05.Framework.Library.ConfigUtil.GetConfigElement("appSettings", "add", "key", "ePAPUrlInfo", "value")
        ' The file path comes from the ePAPUrlInfo appSettings entry; on any load failure the
        ' method shows an internet-connection message, logs the exception and returns Nothing,
        ' which every caller here checks for.
        Dim lrsXmlDom As XmlDocument = New XmlDocument()
        ' No resolver is set, so DTDs and external entities referenced from the URL file are not
        ' fetched.
        lrsXmlDom.XmlResolver = Nothing
        Try
            lrsXmlDom.Load(FilePath)
            Return lrsXmlDom
        Catch ex As Exception
            UIUtil.ShowErrorMessage("インターネットに接続できませんでした。インターネット設定を確認した後に再度おこなってください。")
            Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Appends credentials only for the CustomerAndLogin state, then launches through RunYurikago;
    ''' every exception is logged and swallowed here, unlike the public ShowWeb overload, which
    ''' rethrows.
    ''' </summary>
    Private Function ShowWeb(ByVal url As String, ByVal YurikagoData As YurikagoLoginData, ByVal YurikagoState As YurikagoLoginSetting) As Boolean
        Dim YurikagoName As String = ""
        Try
            If YurikagoState = YurikagoLoginSetting.CustomerAndLogin Then
                url = AddYurikagoUserID(url, YurikagoData.YurikagoUserID, YurikagoData.YurikagoPassword)
            End If
            RunYurikago(url)
        Catch ex As Exception
            Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Any non-None member with a non-empty ID maps to All; the password is not checked. In VB a
    ''' Nothing string equals an empty one, so a Nothing ID also gives None.
    ''' </summary>
    Private Function GetHirobaLogin(ByVal HirobaMember As HirobaMember, ByVal HirobaID As String) As HirobaLoginSetting

        If HirobaMember = Jalnorex.Pap05.Framework.Data.FwkConst.HirobaMember.None Then
            Return HirobaLoginSetting.None
        Else
            If HirobaID = "" Then
                Return HirobaLoginSetting.None
            Else
                Return HirobaLoginSetting.All
            End If
        End If
    End Function


    ''' <summary>
    ''' Three states: not a member gives None, member with an empty or Nothing ID gives Customer,
    ''' member with an ID gives CustomerAndLogin.
    ''' </summary>
    Private Function GetLogin(ByVal YurikagoMember As YurikagoMember, ByVal YurikagoID As String) As YurikagoLoginSetting

        If YurikagoMember = Jalnorex.Pap05.Framework.Data.FwkConst.YurikagoMember.None Then
            Return YurikagoLoginSetting.None
        Else
            If YurikagoID = "" Then
                Return YurikagoLoginSetting.Customer
            Else
                Return YurikagoLoginSetting.CustomerAndLogin
            End If
        End If

    End Function


    ''' <summary>個人認証キー取得処理
    ''' </summary>
    ''' <returns>個人認証キー</returns>
    ''' <remarks></remarks>
    Public Function GetAttestationKey(ByVal UserContext As UserContextData) As String

        ' Gets a key for the client web service, reusing the cached one while the server accepts
        ' it and issuing a new one from the stored link ID and password otherwise.
        Dim lwsAttestation As Tnes.WebService.Attestation.attestation
        Dim lrtAttestationKey As Tnes.WebService.Attestation.Account
        Dim lYurikagoID As String
        Dim lYurikagoPass As String

        'ユーザー設定のゆりかご連携ID、パスワードを取得し保持しているID、パスワードと異なる値であれば
        'keyを空にしてから取得する

        Dim YurikagoLogin As New FwkYurikagoLogicGW
        Dim Infoset As DataSet = YurikagoLogin.GetSystemInfo(UserContext)
        ' Requires at least one SystemInfo row; the stored password is decrypted before
        ' comparison, so the cache is keyed on plain values.
        lYurikagoID = NStr(Infoset.Tables("SystemInfo").Rows(0)("KomonsakiRenkeiID").ToString)
        lYurikagoPass = Jalnorex.Pap05.Framework.Library.Strings.DecryptString(NStr(Infoset.Tables("SystemInfo").Rows(0)("KomonsakiRenkeiPassword").ToString), "<TOKEN_KEY>")
        ' A change in either value invalidates the cached key, so a key issued for old credentials
        ' is never returned.
        If lYurikagoID <> m_YurikagoID Or lYurikagoPass <> m_YurikagoPass Then
            m_YurikagoID = lYurikagoID
            m_YurikagoPass = lYurikagoPass
            m_Attestationkey = ""
        End If
        Try
            'ないか、無効な場合は取得しなおす
            lwsAttestation = New Tnes.WebService.Attestation.attestation
            ' The base URL comes from getYurikagoWebServiceURL, which may also set the
            ' process-wide proxy as a side effect.
            lwsAttestation.Url = Me.getYurikagoWebServiceURL & "login/attestation.asmx"

            '個人認証キーがあるか調べる
            If m_Attestationkey <> "" Then
                '個人認証キーが有効かどうか調べる
                If lwsAttestation.checkAttestationKey(m_Attestationkey) = "" Then
                    Return m_Attestationkey
                End If
            End If

            'ID,PASSで発行する
            lrtAttestationKey = lwsAttestation.getAttestationKey(lYurikagoID, lYurikagoPass)

            ' On a service error code the cache is cleared and an empty key is returned rather
            ' than thrown; later calls then send that empty key and fail with the service's own
            ' error code.
            If lrtAttestationKey.ErrorCode = "" Then
                m_Attestationkey = lrtAttestationKey.AttestationKey
            Else
                '異常だがここではエラーとしない
                m_Attestationkey = ""
            End If
        Catch exp As Exception
            Throw exp
        End Try
        Return m_Attestationkey
    End Function
#Region "ゆりかご顧問先連携"

    ''' <summary>
    ''' ゆりかご倶楽部Webの顧問先登録数が無制限かどうかを取得します
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキストデータ</param>
    ''' <returns>True:無制限</returns>
    ''' <remarks></remarks>
    Public Function IsYurikagoKomonsakiUnlimited(ByVal UserContext As UserContextData) As Boolean
        ' The contract code passed to getContract is fixed; the result is True only when the VALUE
        ' column of the first row equals the string 999999.
        Dim lrtResult As Tnes.WebService.ChargeProvider.Result
        Dim lwsCharge As New Tnes.WebService.ChargeProvider.chargeProvider
        lwsCharge.Url = getYurikagoWebServiceURL() & "chargeprovider/chargeProvider.asmx"

        Try
            lrtResult = lwsCharge.getContract(GetAttestationKey(UserContext), "XY013100")
            ' A service error code or an empty result table both become exceptions, so callers
            ' never get False for a failed query.
            If lrtResult.ErrorCode <> "" Then
                Throw New Exception("顧問先登録数の取得に失敗しました。" & lrtResult.ErrorCode)
            End If
            If lrtResult.MemberCharge.Tables(0).Rows.Count = 0 Then
                Throw New Exception("顧問先登録数の取得に失敗しました。")
            End If
            If lrtResult.MemberCharge.Tables(0).Rows(0)("VALUE").ToString() = "999999" Then
                Return True
            End If
            Return False
        Catch exp As Exception
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' 顧問先連携に必要な事務所単位の顧問先連携区分を設定します。
    ''' ゆりかご倶楽部Webにも事務所の連携区分を更新します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキストデータ</param>
    ''' <param name="jimushoRenkeiKbn">事務所単位の顧問先連携区分</param>
    ''' <remarks>コントロール側からモデル側の更新を行うメソッド</remarks>
    Public Function SetJimushoRenkeiKbn(ByVal UserContext As UserContextData, ByVal jimushoRenkeiKbn As FwkConst.JimushoRenkeiKbn) As Boolean
        ' Updates the remote office link setting first and the local one second, so a remote
        ' failure throws before local data changes and the two never diverge that way.
        Dim lwsGen As Tnes.WebService.ClientOperator.clientOperator
        Dim lstrErrorCode As String


        Try
            '事務所の連携区分を設定するWebServiceの実行
            lwsGen = New Tnes.WebService.ClientOperator.clientOperator
            lwsGen.Url = getYurikagoWebServiceURL() & "clientoperator/clientOperator.asmx"


            lstrErrorCode = lwsGen.linkageOffice(webVersion, GetAttestationKey(UserContext), "1", NStr(jimushoRenkeiKbn))
            If lstrErrorCode <> "" Then
                Throw New Exception("事務所単位の顧問先連携区分更新に失敗しました。" & lstrErrorCode)
            End If

            '事務所の連携区分の設定処理
            Dim YurikagoLogic As New FwkYurikagoLogicGW
            YurikagoLogic.SetJimushoRenkeiKbn(UserContext, jimushoRenkeiKbn)

            Return True

        Catch exp As Exception
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' ゆりかご倶楽部Web上にある顧問先情報の一覧を取得します
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <returns>顧問先情報一覧</returns>
    ''' <remarks></remarks>
    Public Function GetYurikagoKomonsakiList(ByVal UserContext As UserContextData) As DataSet
        ' Returns the Data DataSet from getClientList as received; a non-empty error code becomes
        ' an exception carrying that code.
        Dim lwsGen As Tnes.WebService.ClientOperator.clientOperator
        Dim lrtClient As Tnes.WebService.ClientOperator.Client
        Dim lrsKomonsakiList As DataSet

        Try
            lwsGen = New Tnes.WebService.ClientOperator.clientOperator
            'ゆりかご倶楽部WebServiceへの情報の依頼を作成
            lwsGen.Url = getYurikagoWebServiceURL() & "clientoperator/clientOperator.asmx"
            'ゆりかご倶楽部WebServiceをコール
            lrtClient = lwsGen.getClientList(webVersion, GetAttestationKey(UserContext))
            'ゆりかご倶楽部Webのエラーチェック
            If lrtClient.ErrorCode <> "" Then
                '顧問先情報の取得に失敗したエラー
                Throw New Exception("顧問先情報一覧を取得できませんでした。" & lrtClient.ErrorCode)
            End If

            lrsKomonsakiList = lrtClient.Data

            Return lrsKomonsakiList

        Catch exp As Exception
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' ゆりかご倶楽部上の以下処理
    ''' 顧問先情報の更新が必要な顧問先を取得し、情報を更新する
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキストデータ</param>
    ''' <param name="UpdateData">処理対象顧問先一覧</param>
    ''' <remarks>コントロール側からモデル側の更新を行うメソッド</remarks>
    Public Function YurikagoKomonsakiUpdate(ByVal UserContext As UserContextData, ByVal UpdateData() As YurikagoUpdateData) As KomonsakiRenkeiData()
        ' Builds one T_CAF_CLIENT_M row per input entry, sends the batch in one setClient call,
        ' then records link status locally for rows the service did not reject and returns those
        ' entries, or Nothing when no rows were built.
        Dim ldtYurikagoUpdateDs As DataSet
        Dim lrowCount As Integer = 0
        Dim lwsGen As Tnes.WebService.ClientOperator.clientOperator
        Dim lFwkYurikagoRenkei As New FwkYurikagoLogicGW
        Dim lFwkKomonsakiUtilGw As New FwkKomonsakiUtilLogicGW
        Dim lrtClient As Tnes.WebService.ClientOperator.Client
        Dim lKomonsakiRenkeiData() As KomonsakiRenkeiData

        ' The schema from CreateUpdateDs defines the columns the service reads; columns not set
        ' for a row stay DBNull.
        ldtYurikagoUpdateDs = CreateUpdateDs()

        For Each updateKomonsaki As YurikagoUpdateData In UpdateData
            Dim row As DataRow

            ' Only D takes the short path; any other code, such as A or U, takes the full-profile
            ' path and is sent with that code.
            Select Case updateKomonsaki.UpdateKbn
                Case "D"
                    '削除処理
                    row = ldtYurikagoUpdateDs.Tables("T_CAF_CLIENT_M").NewRow
                    ' PROCESS_ORDER counts only rows actually added, starting at 1, so skipped
                    ' clients leave no gap and error records can be matched by it later.
                    lrowCount = lrowCount + 1
                    row("PROCESS_ORDER") = lrowCount    '処理番号
                    row("PROCESS_KBN") = updateKomonsaki.UpdateKbn  '処理区分
                    ' A delete row carries just order, kind and external ID; the service is given
                    ' no profile data for it.
                    row("EXTERNAL_ID") = updateKomonsaki.KomonsakiID  '顧問先ID
                    ldtYurikagoUpdateDs.Tables("T_CAF_CLIENT_M").Rows.Add(row)
                Case Else
                    Dim lrsKomonsakiKihonInfo As DataSet
                    Dim lrsTounenInfo As DataSet

                    '顧問先情報を取得

                    lrsKomonsakiKihonInfo = lFwkYurikagoRenkei.GetKomonsakiRenkeiInfo(UserContext, updateKomonsaki.KomonsakiID)
                    ' A client whose base link info is gone is skipped silently and gets no row,
                    ' so it also gets no result entry.
                    If lrsKomonsakiKihonInfo Is Nothing OrElse lrsKomonsakiKihonInfo.Tables("Table").Rows.Count = 0 Then
                        '該当する顧問先の情報が削除されていた場合は
                        Continue For
                    End If

                    '当年度情報を取得（必須項目を取得する為）
                    lrsTounenInfo = lFwkKomonsakiUtilGw.GetTounenKomonsakiInfo(UserContext, updateKomonsaki.KomonsakiID)
                    ' The current-year record supplies the required profile fields; without it the
                    ' client is skipped the same way.
                    If lrsTounenInfo Is Nothing OrElse lrsTounenInfo.Tables("Table").Rows.Count = 0 Then
                        '該当する顧問先の情報が削除されていた場合は
                        Continue For
                    End If

                    Dim lrowKomonsakiKihonInfo As DataRow = lrsKomonsakiKihonInfo.Tables("Table").Rows(0)
                    Dim lrowKomonsaki As DataRow = lrsTounenInfo.Tables("Table").Rows(0)

                    row = ldtYurikagoUpdateDs.Tables("T_CAF_CLIENT_M").NewRow
                    lrowCount = lrowCount + 1
                    row("PROCESS_ORDER") = lrowCount    '処理番号
                    row("PROCESS_KBN") = updateKomonsaki.UpdateKbn  '処理区分
                    ' The service's own client number from local link info; for additions it may
                    ' be empty and the new number comes back in ADDITIONAL_RESULT.
                    row("CLIENT_ID") = lrowKomonsakiKihonInfo("YurikagoClientNo")                  'ゆりかご倶楽部の顧問先番号
                    row("EXTERNAL_ID") = updateKomonsaki.KomonsakiID                '顧問先ID
                    row("CLIENT_NAME") = lrowKomonsaki("KomonsakiName")             '顧問先名称
                    row("CLIENT_KANA") = lrowKomonsaki("KomonsakiNameFurigana")     '顧問先名称（フリガナ）
                    ' HojinKojinKbn False means individual (0) and True corporation (1); the same
                    ' flag chooses the address layout below.
                    If NBool(lrowKomonsaki("HojinKojinKbn")) = False Then    '法人個人区分（０：個人、１：法人）
                        row("CORPORATE") = "0"
                    Else
                        row("CORPORATE") = "1"
                    End If
                    row("STORE_NAME") = lrowKomonsaki("Yago")               '屋号
                    row("STORE_KANA") = lrowKomonsaki("YagoFurigana")      '屋号（フリガナ）
                    '事業所
                    If NBool(lrowKomonsaki("HojinKojinKbn")) = False Then    '法人個人区分（０：個人、１：法人）
                        '個人顧問先の場合
                        Dim adr() As String '顧問先アドレス格納域
                        ' Example: 123-4567 splits into two parts going to ZIP_CD1 and ZIP_CD2
                        ' through MidB with lengths 3 and 4; a value with more than one hyphen
                        ' matches no Case and both columns stay DBNull.
                        adr = NStr(lrowKomonsaki("ZipCode")).Split("-")
                        Select Case adr.Length
                            Case 1
                                row("ZIP_CD1") = MidB(adr(0).Trim, 1, 3)
                            Case 2
                                row("ZIP_CD1") = MidB(adr(0).Trim, 1, 3)
                                row("ZIP_CD2") = MidB(adr(1).Trim, 1, 4)
                        End Select
                        '事業所住所(住所１，住所２)
                        row("ADDRESS") = NStr((lrowKomonsaki("Address1"))).Trim & NStr(lrowKomonsaki("Address2")).Trim
                        'フリガナ
                        row("ADDRESS_KANA") = NStr((lrowKomonsaki("AddressFurigana1"))).Trim & NStr(lrowKomonsaki("AddressFurigana2")).Trim

                        '電話番号
                        adr = NStr(lrowKomonsaki("Tel1")).Split("-")
                        ' Example: 03-1234-5678 fills TEL1, TEL2 and TEL3; a number with four or
                        ' more parts matches no Case and leaves all three DBNull.
                        Select Case adr.Length
                            Case 1
                                row("TEL1") = MidB(adr(0).Trim, 1, 5)
                            Case 2
                                row("TEL1") = MidB(adr(0).Trim, 1, 5)
                                row("TEL2") = MidB(adr(1).Trim, 1, 4)
                            Case 3
                                row("TEL1") = MidB(adr(0).Trim, 1, 5)
                                row("TEL2") = MidB(adr(1).Trim, 1, 4)
                                row("TEL3") = MidB(adr(2).Trim, 1, 4)
                        End Select

                        '法人番号
                        row("CORP_NO") = NStr(lrowKomonsaki("HojinNumber")).Trim

                    Else
                        '法人の場合
                        '代表者の住所(代表者郵便番号，代表者住所１，代表者住所２)
                        Dim adr() As String
                        ' For corporations the representative's ZIP goes to ZIP_CD1/ZIP_CD2, split
                        ' the same way as above.
                        adr = NStr(lrowKomonsaki("DaihyoshaZipCode")).Split("-")

                        Select Case adr.Length
                            Case 1
                                row("ZIP_CD1") = MidB(adr(0).Trim, 1, 3)
                            Case 2
                                row("ZIP_CD1") = MidB(adr(0).Trim, 1, 3)
                                row("ZIP_CD2") = MidB(adr(1).Trim, 1, 4)
                        End Select

                        row("ADDRESS") = NStr((lrowKomonsaki("DaihyoshaAddress1"))).Trim & NStr(lrowKomonsaki("DaihyoshaAddress2")).Trim
                        row("ADDRESS_KANA") = NStr((lrowKomonsaki("DaihyoshaAddressFurigana1"))).Trim & NStr(lrowKomonsaki("DaihyoshaAddressFurigana2")).Trim

                        '電話番号（代表者ＴＥＬ）
                        adr = NStr(lrowKomonsaki("DaihyoshaTel")).Split("-")
                        Select Case adr.Length
                            Case 1
                                row("TEL1") = MidB(adr(0).Trim, 1, 5)
                            Case 2
                                row("TEL1") = MidB(adr(0).Trim, 1, 5)
                                row("TEL2") = MidB(adr(1).Trim, 1, 4)
                            Case 3
                                row("TEL1") = MidB(adr(0).Trim, 1, 5)
                                row("TEL2") = MidB(adr(1).Trim, 1, 4)
                                row("TEL3") = MidB(adr(2).Trim, 1, 4)
                        End Select

                        '法人の郵便番号、住所１、２

                        adr = NStr(lrowKomonsaki("ZipCode")).Split("-")
                        Select Case adr.Length
                            Case 1
                                row("ZIP_CD2_1") = MidB(adr(0).Trim, 1, 3)
                            Case 2
                                row("ZIP_CD2_1") = MidB(adr(0).Trim, 1, 3)
                                row("ZIP_CD2_2") = MidB(adr(1).Trim, 1, 4)
                        End Select
                        row("ADDRESS_2") = NStr(lrowKomonsaki("Address1")).Trim & NStr(lrowKomonsaki("Address2")).Trim
                        row("ADDRESS_KANA_2") = NStr((lrowKomonsaki("AddressFurigana1"))).Trim & NStr(lrowKomonsaki("AddressFurigana2")).Trim

                        '電話番号（法人ＴＥＬ）
                        adr = NStr(lrowKomonsaki("Tel1")).Split("-")
                        Select Case adr.Length
                            Case 1
                                row("TEL2_1") = MidB(adr(0).Trim, 1, 5)
                            Case 2
                                row("TEL2_1") = MidB(adr(0).Trim, 1, 5)
                                row("TEL2_2") = MidB(adr(1).Trim, 1, 4)
                            Case 3
                                row("TEL2_1") = MidB(adr(0).Trim, 1, 5)
                                row("TEL2_2") = MidB(adr(1).Trim, 1, 4)
                                row("TEL2_3") = MidB(adr(2).Trim, 1, 4)
                        End Select

                    End If

                    'FAX
                    '13ケタを超える場合はデータ挿入を行わない
                    If NStr(lrowKomonsaki("Fax")).Length <= 13 Then
                        row("FAX") = lrowKomonsaki("Fax")
                    End If

                    '代表者名
                    row("D_NAME") = lrowKomonsaki("DaihyoshaName")
                    row("D_KANA") = lrowKomonsaki("DaihyoshaNameFurigana")

                    '代表者郵便番号、代表者住所１、２
                    Dim adr2() As String
                    adr2 = NStr(lrowKomonsaki("DaihyoshaZipCode")).Split("-")

                    Select Case adr2.Length
                        Case 1
                            row("D_ZIP1") = MidB(adr2(0).Trim(), 1, 3)
                        Case 2
                            row("D_ZIP1") = MidB(adr2(0).Trim(), 1, 3)
                            row("D_ZIP2") = MidB(adr2(1).Trim(), 1, 4)
                    End Select
                    row("D_ADDRESS") = NStr(lrowKomonsaki("DaihyoshaAddress1")).Trim & NStr(lrowKomonsaki("DaihyoshaAddress2")).Trim
                    row("D_ADDRESS_KANA") = NStr(lrowKomonsaki("DaihyoshaAddressFurigana1")).Trim & NStr(lrowKomonsaki("DaihyoshaAddressFurigana2")).Trim

                    '電話番号（代表者ＴＥＬ）
                    Dim addreess() As String
                    addreess = NStr(lrowKomonsaki("DaihyoshaTel")).Split("-")

                    Select Case addreess.Length
                        Case 1
                            row("D_TEL1") = MidB(addreess(0).Trim, 1, 5)
                        Case 2
                            row("D_TEL1") = MidB(addreess(0).Trim, 1, 5)
                            row("D_TEL2") = MidB(addreess(1).Trim, 1, 4)
                        Case 3
                            row("D_TEL1") = MidB(addreess(0).Trim, 1, 5)
                            row("D_TEL2") = MidB(addreess(1).Trim, 1, 4)
                            row("D_TEL3") = MidB(addreess(2).Trim, 1, 4)
                    End Select

                    '業種（事業種目）
                    row("INDUSTRY_TYPE") = lrowKomonsaki("JigyoShumoku")

                    'URL（ホームページアドレス）
                    row("URL") = lrowKomonsaki("HomePageAddress")

                    'EMAIL（メールアドレス）
                    row("EMAIL") = lrowKomonsaki("MailAddress")

                    '顧問税理士
                    row("ACCOUNTANT_NAME") = lrowKomonsaki("KanyoZeirishi")

                    '顧問税理士カナ
                    Dim lrsZeirishi As DataSet = lFwkKomonsakiUtilGw.GetZeirishiInfo(UserContext, NStr(lrowKomonsaki("KanyoZeirishi")))
                    If Not lrsZeirishi Is Nothing AndAlso lrsZeirishi.Tables("Table").Rows.Count() <> 0 Then
                        Dim lrowZeirishi As DataRow = lrsZeirishi.Tables("Table").Rows(0)
                        ' StrConv with Narrow turns full-width characters into half-width ones
                        ' before sending.
                        row("ACCOUNTANT_KANA") = StrConv(NStr(lrowZeirishi("Furigana")), VbStrConv.Narrow)          '顧問税理士(フリガナ)
                        row("ACCOUNTANT_NO") = lrowZeirishi("ShikibetsuNumber")         '税理士登録番号
                    End If

                    '設立日(設立年月日/和暦対応)
                    If IsDate(lrowKomonsaki("SetsuritsuDate")) Then
                        Dim lbasDateUtil As New DateUtil
                        Dim lrecJapaneseEra As JapaneseEra
                        lrecJapaneseEra = lbasDateUtil.ToJapaneseEra(CDate(lrowKomonsaki("SetsuritsuDate")))
                        row("ESTABLISH1") = lrecJapaneseEra.Era                               '和暦表示
                        row("ESTABLISH2") = lrecJapaneseEra.Year                              '年
                        row("ESTABLISH3") = lrecJapaneseEra.Month                             '月
                        row("ESTABLISH4") = lrecJapaneseEra.Day                               '日
                    End If

                    '資本金
                    '資本金情報は常に更新
                    row("CAPITAL") = lrowKomonsaki("Shihonkin")

                    '対象税務署（提出先税務署コード）
                    row("TAX_OFFICE_NO") = MidB(NStr(lrowKomonsaki("TeishutsusakiZeimushoCode")), 1, 5)
                    '提出先税務署名
                    row("TAX") = lrowKomonsaki("TeishutsusakiZeimushoName")

                    '納税者整理番号(識別番号)
                    row("TAXPAYER_NO") = lrowKomonsaki("ShikibetsuNumber")

                    '顧問先連携情報（日付）
                    row("DATE_SYNCHRONOUS") = lrowKomonsakiKihonInfo("UpdateTime")
                    ldtYurikagoUpdateDs.Tables("T_CAF_CLIENT_M").Rows.Add(row)
            End Select

        Next

        ' All added rows are marked Unchanged before the DataSet is sent.
        ldtYurikagoUpdateDs.AcceptChanges()

        Dim lrowYurikagoCliendId() As DataRow

        '更新するデータが存在すれば
        If ldtYurikagoUpdateDs.Tables("T_CAF_CLIENT_M").Rows.Count > 0 Then

            'ゆりかご倶楽部Webへの更新処理を行う
            lwsGen = New Tnes.WebService.ClientOperator.clientOperator
            lwsGen.Url = getYurikagoWebServiceURL() & "clientoperator/clientOperator.asmx"

            ' A batch-level error code throws before any local status is written, so local link
            ' data is untouched on that path.
            lrtClient = lwsGen.setClient(webVersion, GetAttestationKey(UserContext), ldtYurikagoUpdateDs)

            If lrtClient.ErrorCode <> "" Then
                Throw New Exception("ゆりかご顧問先情報を更新中にエラーが発生しました。" & lrtClient.ErrorCode)
            End If

            ' Per-row rejections are found by selecting ERROR_RECORD rows whose PROCESS_ORDER
            ' equals this row's; a match is logged with field and value, and the client gets no
            ' result entry.
            For Each clRow As DataRow In ldtYurikagoUpdateDs.Tables("T_CAF_CLIENT_M").Rows

                If Not lrtClient.ErrorRecord Is Nothing Then
                    lrowYurikagoCliendId = lrtClient.ErrorRecord.Tables("ERROR_RECORD").Select("PROCESS_ORDER = " & NInt(clRow("PROCESS_ORDER")))
                End If

                If Not lrowYurikagoCliendId Is Nothing AndAlso lrowYurikagoCliendId.Length > 0 Then
                    Logger.Instance.WriteTrace(LogLevel.Error, "ゆりかご顧問先更新エラー 顧問先ID:" & NStr(clRow("EXTERNAL_ID")) & "　エラー対象フィールド：" & NStr(lrowYurikagoCliendId(0)("TARGET_FIELD")) & "　エラー内容：" & NStr(lrowYurikagoCliendId(0)("ERROR_VALUE")))
                Else
                    'エラーが発生していなければ
                    Dim lkomonsakirenkeidataItem As New KomonsakiRenkeiData
                    lkomonsakirenkeidataItem.KomonsakiID = NStr(clRow("EXTERNAL_ID"))
                    Dim processkbn As String = NStr(clRow("PROCESS_KBN"))
                    ' For A, the new client number is read from the ADDITIONAL_RESULT row with the
                    ' same external ID; single quotes are doubled for the filter, so O'K becomes
                    ' 'O''K'.
                    If processkbn = "A" Then
                        '追加の場合は追加結果から新しく採番されたゆりかごの顧問先番号を取得する
                        Dim AdditionalResult() As DataRow = lrtClient.Data.Tables("ADDITIONAL_RESULT").Select("EXTERNAL_ID='" & NStr(clRow("EXTERNAL_ID")).Replace("'", "''") & "'")
                        lkomonsakirenkeidataItem.YurikagoClientNo = NStr(AdditionalResult(0)("CLIENT_ID"))
                    ElseIf processkbn = "U" Then
                        lkomonsakirenkeidataItem.YurikagoClientNo = NStr(clRow("CLIENT_ID"))
                    ElseIf processkbn = "D" Then
                        lkomonsakirenkeidataItem.YurikagoClientNo = ""
                    End If
                    ' Deleted clients are marked not linked with no pending update; all others are
                    ' marked linked with kind Update.
                    If NStr(clRow("PROCESS_KBN")) = "D" Then
                        lkomonsakirenkeidataItem.KomonsakiRenkeiStatus = FwkConst.KomonsakiRenkeiStatus.NotRenkei
                        lkomonsakirenkeidataItem.UpdateKbn = FwkConst.KomonsakiRenkeiUpdateKbn.None
                    Else
                        lkomonsakirenkeidataItem.KomonsakiRenkeiStatus = FwkConst.KomonsakiRenkeiStatus.Renkei
                        lkomonsakirenkeidataItem.UpdateKbn = FwkConst.KomonsakiRenkeiUpdateKbn.Update
                    End If
                    lkomonsakirenkeidataItem.IsUpdateTime = False
                    ' The result array grows by one per accepted row, keeping the order of the
                    ' sent rows.
                    If lKomonsakiRenkeiData Is Nothing Then
                        ReDim lKomonsakiRenkeiData(0)
                        lKomonsakiRenkeiData(0) = lkomonsakirenkeidataItem
                    Else
                        ReDim Preserve lKomonsakiRenkeiData(lKomonsakiRenkeiData.Length)
                        lKomonsakiRenkeiData(lKomonsakiRenkeiData.Length - 1) = lkomonsakirenkeidataItem
                    End If
                End If
            Next
            ' Local link status is written only for accepted rows; rejected ones keep their
            ' previous local state.
            lFwkYurikagoRenkei.SetKomonsakiRenkeiKbn(UserContext, UserContext.JimushoID, lKomonsakiRenkeiData)
            Return lKomonsakiRenkeiData
            '更新するデータが存在しなければ
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' ゆりかご更新用データセット作成メソッド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateUpdateDs() As DataSet
        ' Builds the empty upload DataSet with one table; PROCESS_ORDER is an Integer and every
        ' other column a String, and the column names are the keys the service reads.
        Dim ldtYurikagoUpdateDs As New DataSet
        Dim ldtDataTable As DataTable

        'ゆりかご倶楽部Web更新用のデータセットを作成
        ldtDataTable = New DataTable("T_CAF_CLIENT_M")

        ldtDataTable.Columns.Add("PROCESS_ORDER", GetType(Integer))
        ldtDataTable.Columns.Add("PROCESS_KBN", GetType(String))
        ldtDataTable.Columns.Add("CLIENT_ID", GetType(String))
        ldtDataTable.Columns.Add("EXTERNAL_ID", GetType(String))
        '名称
        ldtDataTable.Columns.Add("CLIENT_NAME", GetType(String))
        '名称フリガナ
        ldtDataTable.Columns.Add("CLIENT_KANA", GetType(String))
        '個人法人区分
        ldtDataTable.Columns.Add("CORPORATE", GetType(String))
        '屋号
        ldtDataTable.Columns.Add("STORE_NAME", GetType(String))
        '屋号フリガナ
        ldtDataTable.Columns.Add("STORE_KANA", GetType(String))
        '事業所郵便番号１
        ldtDataTable.Columns.Add("ZIP_CD1", GetType(String))
        '事業所郵便番号２
        ldtDataTable.Columns.Add("ZIP_CD2", GetType(String))
        '事業所住所
        ldtDataTable.Columns.Add("ADDRESS", GetType(String))
        '事業所住所フリガナ
        ldtDataTable.Columns.Add("ADDRESS_KANA", GetType(String))
        '電話１
        ldtDataTable.Columns.Add("TEL1", GetType(String))
        '電話２
        ldtDataTable.Columns.Add("TEL2", GetType(String))
        '電話３
        ldtDataTable.Columns.Add("TEL3", GetType(String))
        'FAX
        ldtDataTable.Columns.Add("FAX", GetType(String))
        '代表者名前
        ldtDataTable.Columns.Add("D_NAME", GetType(String))
        '代表者名前　カナ
        ldtDataTable.Columns.Add("D_KANA", GetType(String))
        '代表者郵便番号１
        ldtDataTable.Columns.Add("D_ZIP1", GetType(String))
        '代表者郵便番号２
        ldtDataTable.Columns.Add("D_ZIP2", GetType(String))
        '代表者住所
        ldtDataTable.Columns.Add("D_ADDRESS", GetType(String))
        '代表者住所フリガナ
        ldtDataTable.Columns.Add("D_ADDRESS_KANA", GetType(String))
        '代表者電話１
        ldtDataTable.Columns.Add("D_TEL1", GetType(String))
        '代表者電話２
        ldtDataTable.Columns.Add("D_TEL2", GetType(String))
        '代表者電話３
        ldtDataTable.Columns.Add("D_TEL3", GetType(String))
        '業種
        ldtDataTable.Columns.Add("INDUSTRY_TYPE", GetType(String))
        'URL
        ldtDataTable.Columns.Add("URL", GetType(String))
        'Email
        ldtDataTable.Columns.Add("EMAIL", GetType(String))
        '顧問税理士名
        ldtDataTable.Columns.Add("ACCOUNTANT_NAME", GetType(String))
        '顧問税理士フリガナ
        ldtDataTable.Columns.Add("ACCOUNTANT_KANA", GetType(String))
        '顧問税理士登録番号
        ldtDataTable.Columns.Add("ACCOUNTANT_NO", GetType(String))
        '設立日和暦
        ldtDataTable.Columns.Add("ESTABLISH1", GetType(String))
        '設立日年
        ldtDataTable.Columns.Add("ESTABLISH2", GetType(String))
        '設立日月
        ldtDataTable.Columns.Add("ESTABLISH3", GetType(String))
        '設立日日
        ldtDataTable.Columns.Add("ESTABLISH4", GetType(String))
        '資本金
        ldtDataTable.Columns.Add("CAPITAL", GetType(String))
        '対象税務署
        ldtDataTable.Columns.Add("TAX_OFFICE_NO", GetType(String))
        '対象税務署名
        ldtDataTable.Columns.Add("TAX", GetType(String))
        '納税者番号
        ldtDataTable.Columns.Add("TAXPAYER_NO", GetType(String))
        '顧問先連携情報（日時）
        ldtDataTable.Columns.Add("DATE_SYNCHRONOUS", GetType(String))
        '事業所郵便番号１
        ldtDataTable.Columns.Add("ZIP_CD2_1", GetType(String))
        '事業所郵便番号２
        ldtDataTable.Columns.Add("ZIP_CD2_2", GetType(String))
        '事業所住所
        ldtDataTable.Columns.Add("ADDRESS_2", GetType(String))
        '事業所住所フリガナ
        ldtDataTable.Columns.Add("ADDRESS_KANA_2", GetType(String))
        '電話１
        ldtDataTable.Columns.Add("TEL2_1", GetType(String))
        '電話２
        ldtDataTable.Columns.Add("TEL2_2", GetType(String))
        '電話３
        ldtDataTable.Columns.Add("TEL2_3", GetType(String))

        '法人番号（インボイス）
        ldtDataTable.Columns.Add("CORP_NO", GetType(String))

        ldtYurikagoUpdateDs.Tables.Add(ldtDataTable)

        ' Each call returns a new DataSet, so batches never share rows.
        Return ldtYurikagoUpdateDs
    End Function

    ''' <summary>
    ''' Removes local data for deleted clients that are not registered twice, and when the office
    ''' links clients, marks them for deletion and sends delete rows to the remote service.
    ''' </summary>
    Public Function DelKomonsakirenkei(ByVal usercontext As UserContextData, ByVal delRenkeiKomonsaki() As YurikagoRenkeiDeleteData) As Boolean
        Dim delIdList As New ArrayList
        Dim lYurikagoDatahantei As DataSet = Nothing
        Dim i As Integer = 0
        Dim lFwkYurikagoRenkei As New FwkYurikagoLogicGW
        Dim lFwkKomonsakiUtilLogicGW As New FwkKomonsakiUtilLogicGW
        Dim lKomonsakiRenkeiData() As KomonsakiRenkeiData
        Dim lKomonsakiRenkeiDatas As KomonsakiRenkeiData = Nothing
        Dim ldeleteInfortn As FwkKomonsakiUtilLogicGW = New FwkKomonsakiUtilLogicGW
        Dim kumiaiResult As DataSet = Nothing
        Dim ldeleteInfo As FwkYurikagoLogicGW
        Dim kumiaiYurikagoFlag As String
        Dim lFolderPath As String

        kumiaiResult = lFwkYurikagoRenkei.GetSystemInfo(usercontext)

        kumiaiYurikagoFlag = ""
        'レジストリ：電子申請フォルダを取得する
        lFolderPath = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("ePAPFolder", "SystemInfo") & "Dss\Xml\"

        Try
            If Not kumiaiResult Is Nothing AndAlso kumiaiResult.Tables(0).Rows.Count > 0 Then
                ' Office link kind from the first SystemInfo row; it stays empty when there is no
                ' row, which skips all link-state work below.
                kumiaiYurikagoFlag = NStr(kumiaiResult.Tables(0).Rows(0)("KomonsakiRenkeiKbn"))
            End If

            For Each delkomonsaki As YurikagoRenkeiDeleteData In delRenkeiKomonsaki
                '削除対象の法人が二重登録されているかチェック
                Dim lrsKomonsakiDupli As KomonsakiGroupListCollection = lFwkKomonsakiUtilLogicGW.GetDuplicationKomonsaki(usercontext, delkomonsaki.RenkeiKomonsakiID)
                ' Only clients with no duplicate registration are processed; a duplicated one is
                ' skipped entirely, keeping its folder, database rows and link state.
                If lrsKomonsakiDupli.Count = 0 Then
                    '法人削除
                    delIdList.Add(delkomonsaki.RenkeiKomonsakiID)
                    ''削除対象の法人に関連する電子申請フォルダ（アップロードファイルも含む)を削除する
                    Dim lstrFolderFullPath As String = lFolderPath & delkomonsaki.RenkeiKomonsakiID
                    If Directory.Exists(lstrFolderFullPath) Then
                        Try
                            ' Recursive delete removes uploaded files too; a failure is logged as
                            ' a warning and processing continues with the next client.
                            Directory.Delete(lstrFolderFullPath, True)
                        Catch exp As Exception
                            Logger.Instance.WriteLine(LogLevel.Warning, "電子申告管理フォルダを削除できませんでした。" & vbNewLine & exp.ToString())
                        End Try
                    End If

                    ''削除対象の法人の連携状態を変更する
                    If kumiaiYurikagoFlag = "1" Or kumiaiYurikagoFlag = "2" Then
                        lYurikagoDatahantei = lFwkYurikagoRenkei.GetKomonsakiRenkeiInfo(usercontext, delkomonsaki.RenkeiKomonsakiID)
                        If lYurikagoDatahantei.Tables(0).Rows.Count > 0 Then
                            lKomonsakiRenkeiDatas = New KomonsakiRenkeiData
                            lKomonsakiRenkeiDatas.KomonsakiID = delkomonsaki.RenkeiKomonsakiID
                            lKomonsakiRenkeiDatas.YurikagoClientNo = lYurikagoDatahantei.Tables(0).Rows(0)("YurikagoClientNo").ToString
                            'ワーニングが出るため追加
                            lKomonsakiRenkeiDatas.IsUpdateTime = False
                            lKomonsakiRenkeiDatas.KomonsakiRenkeiStatus = FwkConst.KomonsakiRenkeiStatus.NotRenkei
                            lKomonsakiRenkeiDatas.UpdateKbn = FwkConst.KomonsakiRenkeiUpdateKbn.Delete

                            '配列を拡張し、末尾に追加
                            If lKomonsakiRenkeiData Is Nothing Then
                                ReDim Preserve lKomonsakiRenkeiData(0)
                            Else
                                ReDim Preserve lKomonsakiRenkeiData(lKomonsakiRenkeiData.Length)
                            End If
                            lKomonsakiRenkeiData(lKomonsakiRenkeiData.Length - 1) = lKomonsakiRenkeiDatas
                        End If
                    End If
                End If
            Next
            '関連する法人情報削除
            If delIdList IsNot Nothing AndAlso delIdList.Count > 0 Then
                lFwkKomonsakiUtilLogicGW.DeleteDssXmlInfo(usercontext, delIdList)
                lFwkKomonsakiUtilLogicGW.DeleteDssEtaxTenpu(usercontext, delIdList)    'eTax添付
                lFwkKomonsakiUtilLogicGW.DeleteDssEtaxTenpuJiyo(usercontext, delIdList)    'eTax添付事由
                lFwkKomonsakiUtilLogicGW.DeleteDssEtaxShinkokuTokureiTodokede(usercontext, delIdList) 'eTax届出
                lFwkKomonsakiUtilLogicGW.DeleteDssAutoDirectSetteiEtax(usercontext, delIdList)    'eTax自動設定
                lFwkKomonsakiUtilLogicGW.DeleteDssELtaxRiyoTodokedeNew(usercontext, delIdList)    'eLtax
                lFwkKomonsakiUtilLogicGW.DeleteDssELtaxRiyoTodokedeNewMeisai(usercontext, delIdList) 'eLtax
                lFwkKomonsakiUtilLogicGW.DeleteDssKomonsakiIDRireki(usercontext, delIdList) '顧問先ID履歴
                lFwkKomonsakiUtilLogicGW.DeleteSubSystemPassword(usercontext, delIdList)
                lFwkKomonsakiUtilLogicGW.DeleteCmmKomonsakiValue(usercontext, delIdList)
            End If


            ' With no link entries the method returns False without contacting the remote service.
            If lKomonsakiRenkeiData Is Nothing OrElse lKomonsakiRenkeiData.Length = 0 Then
                Return False
            Else
                lFwkYurikagoRenkei.SetKomonsakiRenkeiKbn(usercontext, usercontext.JimushoID, lKomonsakiRenkeiData)
            End If

            Dim updateDatas() As YurikagoUpdateData = Nothing
            Dim erroroKomonsaki() As KomonsakiRenkeiData
            ' Each marked client becomes a D entry, so YurikagoKomonsakiUpdate sends only delete
            ' rows.
            For Each renkeiData As KomonsakiRenkeiData In lKomonsakiRenkeiData
                Dim ykupdata As New YurikagoUpdateData
                ykupdata.KomonsakiID = renkeiData.KomonsakiID
                ykupdata.UpdateKbn = "D"
                If updateDatas Is Nothing Then
                    ReDim Preserve updateDatas(0)
                Else
                    ReDim Preserve updateDatas(updateDatas.Length)
                End If
                updateDatas(updateDatas.Length - 1) = ykupdata
            Next

            erroroKomonsaki = Me.YurikagoKomonsakiUpdate(usercontext, updateDatas)
            ' Clients returned by the update were accepted by the service, and their local link
            ' rows are removed.
            For Each errKom As KomonsakiRenkeiData In erroroKomonsaki
                lFwkYurikagoRenkei.DeleteKomonsakiRenkeiKbn(usercontext, usercontext.JimushoID, errKom.KomonsakiID)
            Next
            ' Returns True when the returned array is shorter than the request array, and False
            ' otherwise.
            If updateDatas.Length > erroroKomonsaki.Length Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Any exception shows a message directing the user to the client link settings screen,
            ' and the method returns Nothing.
            UIUtil.ShowErrorMessage("ゆりかご倶楽部側の更新に失敗しました。" & vbNewLine & "顧問先連携設定画面を使用して連携状態を解除してください。")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    '''顧問先連携状態に応じたラベルを表示する
    ''' </summary>
    ''' <param name="usercontext">ユーザーコンテキスト</param>
    ''' <returns>false:顧問先は事務所のアップロード対象、true:事務所はアップロード対象外の顧問先</returns>
    ''' <remarks></remarks>
    Public Function DisplayRenkeiLabel(ByVal usercontext As UserContextData, ByVal IsReadOnly As Boolean, ByVal ShinkiSakusei As Boolean) As Boolean()
        ' Returns two flags: the first is True when the office link kind is 1 and the client has
        ' no pending update kind; the second is True when the office link kind is 1 or 2.
        Dim renkeiflag As String '事務所連携区分
        Dim state As String '顧問先連携区分
        Dim jimushoLocalFlag As LocalType 'ローカル区分
        Dim arrFlag(1) As Boolean
        Dim lrsTounen As DataSet
        Dim isTounen As Boolean = False
        Dim lFwkKomonsakiUtil As FwkKomonsakiUtilLogicGW = New FwkKomonsakiUtilLogicGW

        arrFlag(0) = False
        arrFlag(1) = False

        isTounen = lFwkKomonsakiUtil.IsTounen(usercontext, usercontext.Komonsaki.NaibuID)

        ' The registry LocalType value must be numeric text; CInt throws on empty or non-numeric
        ' values.
        jimushoLocalFlag = CInt(RegUtil.GetSettingString("LocalType", "SystemInfo"))

        ' New records, read-only screens, master-local installs and clients without a current-year
        ' record all return both flags False.
        If ShinkiSakusei = True Or IsReadOnly = True Or jimushoLocalFlag = LocalType.MasterLocal Or isTounen = False Then
            Return arrFlag
        End If

        renkeiflag = ""
        state = ""

        Dim lFwkYurikagoRenkei As FwkYurikagoLogicGW = New FwkYurikagoLogicGW
        lrsTounen = Nothing
        lrsTounen = lFwkYurikagoRenkei.GetSystemInfo(usercontext)
        If Not lrsTounen Is Nothing AndAlso lrsTounen.Tables(0).Rows.Count > 0 Then
            renkeiflag = NStr(lrsTounen.Tables(0).Rows(0)("KomonsakiRenkeiKbn"))
        End If

        Dim lrsRenkeiInfo As DataSet
        lrsRenkeiInfo = Nothing
        ' Link info is looked up by KomonsakiID, while the current-year check above uses NaibuID.
        lrsRenkeiInfo = lFwkYurikagoRenkei.GetKomonsakiRenkeiInfo(usercontext, usercontext.Komonsaki.KomonsakiID)

        If Not lrsRenkeiInfo Is Nothing AndAlso lrsRenkeiInfo.Tables(0).Rows.Count > 0 Then
            state = NStr(lrsRenkeiInfo.Tables(0).Rows(0)("UpdateKbn"))
        End If

        '事務所の同期連携区分条件分岐
        If renkeiflag = "1" And state = "" Then
            ' Example: kind 1 with an empty state gives {True, True}; kind 2 with any state gives
            ' {False, True}; kind 0 gives {False, False}.
            arrFlag(0) = True
        End If

        If renkeiflag = "1" Or renkeiflag = "2" Then
            arrFlag(1) = True
        End If

        Return arrFlag

    End Function

    ''' <summary>
    ''' Returns the web service base URL and, when a proxy is configured, installs it as the
    ''' process-wide default proxy.
    ''' </summary>
    Private Function getYurikagoWebServiceURL() As String
        Dim proxyServer As String
        proxyServer = RegUtil.GetSettingString("ProxyServer", "SystemInfo")
        If proxyServer <> "" Then
            Dim proxy As String = proxyServer

            ' The setting must be host:port, for example proxy:8080 gives host proxy and port
            ' 8080; a value without a port throws when the second part is read.
            Dim param() As String = proxy.Split(CChar(":"))
            Dim proxyUrl As New System.Net.WebProxy(param(0), CInt(param(1)))
            proxyUrl.BypassProxyOnLocal = True
            ' GlobalProxySelection changes the default for every later web request in the process,
            ' not only calls made here.
            System.Net.GlobalProxySelection.Select = proxyUrl
        End If

        Dim lstrURL As String
        lstrURL = RegUtil.GetSettingString("YurikagoWebServiceUrl", "SystemInfo")
        ' An empty setting is replaced by a built-in default, which is also saved to the registry
        ' so later reads find it.
        If lstrURL = "" Then
            lstrURL = "https://www2.cradle-club.example/webservice/"
            RegUtil.SaveSettingString("YurikagoWebServiceUrl", lstrURL, "SystemInfo")
        End If
        Return lstrURL
    End Function

#End Region

    ''' <summary>
    ''' プラザのリンク
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキストデータ</param>
    ''' <param name="UserID">サービスを受ける人のID</param>
    ''' <remarks></remarks>
    Public Sub ShowPlaza(ByVal UserContext As UserContextData, ByVal UserID As String)
        ' URL情報の取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Exit Sub
        End If

        '会員情報の取得
        Dim yurikagoLogic As New FwkUserInfoLogicGW
        ' The Plaza page uses the supply-order ID and decrypted password rather than the user's
        ' login settings; the first table must hold at least one row.
        Dim YurikagoData As New YurikagoLoginData
        Dim url As String = ""
        Dim SvcInfoDataSet As DataSet = yurikagoLogic.GetSupplyOrderInfo(UserContext)
        Dim SvcInfoDataRow As DataRow = SvcInfoDataSet.Tables(0).Rows(0)
        YurikagoData.YurikagoUserID = NStr(SvcInfoDataRow("SupplyOrderID"))
        YurikagoData.YurikagoPassword = Jalnorex.Pap05.Framework.Library.Strings.DecryptString(NStr(SvcInfoDataRow("SupplyOrderPassword")), "<TOKEN_KEY>")
        '加入しているサービスを判断し、表示するWebページ情報の設定を行う
        Dim temp As FwkConst.YurikagoLoginSetting
        ' Any non-empty ID sorts after an empty string, so a stored ID selects CustomerAndLogin
        ' and an empty one Customer.
        If NStr(SvcInfoDataRow("SupplyOrderID")) > "" Then
            temp = YurikagoLoginSetting.CustomerAndLogin
        Else
            temp = YurikagoLoginSetting.Customer
        End If

        ' Only CustomerAndLogin gets the login prefix and appended credentials; every other state
        ' opens the Plaza iURL without credentials.
        Select Case temp

            Case FwkConst.YurikagoLoginSetting.CustomerAndLogin
                'ログインIDを使用する
                url = lrsXmlDom("Yurikago")("LoginURL").InnerText & lrsXmlDom("Yurikago")("Plaza")("URL").InnerText
            Case Else
                'ログインIDなし
                url = lrsXmlDom("Yurikago")("Plaza")("iURL").InnerText
        End Select


        ShowWeb(url, YurikagoData, temp)

    End Sub

#Region "onLineManual"
    ''' <summary>
    ''' Delegates using the subsystem ID held in the context.
    ''' </summary>
    Public Sub onLineManual(ByVal userContext As UserContextData)
        onLineManual2(userContext, userContext.SubSystemID)
    End Sub
    Public Sub onLineManual2(ByVal userContext As UserContextData, ByVal subSystemID As String)
        Dim urlbase As String
        Dim komonsakiKbn As String

        ' Example: base M, subsystem S1 and a client user give
        ' M?SubSystemID=S1&KomonsakiUserKbn=1&HojinKojinKbn= followed by the context's Kubun
        ' value.
        urlbase = System.Configuration.ConfigurationSettings.AppSettings("manualUrlInfo")
        If userContext.User.IsKomonsakiUser = False Then
            komonsakiKbn = "0"
        Else
            komonsakiKbn = "1"
        End If

        Process.Start(urlbase & "?SubSystemID=" & subSystemID & "&KomonsakiUserKbn=" & komonsakiKbn & "&HojinKojinKbn=" & CStr(userContext.Komonsaki.Kubun).ToString())
    End Sub
#End Region

    ''' <summary>
    ''' 専用のWebViewInfoContextを取得します
    ''' </summary>
    ''' <param name="userContext">ユーザー情報</param>
    ''' <param name="siteShurui">サイトの種類</param>
    ''' <param name="urlInfoCategory">XMLに定義したカテゴリ　ePAP\Properties\UrlInfo.xmlのカテゴリ例（cat1)</param>
    ''' <param name="urlInfoItemName">XMLに定義したブックマーク名 ePAP\Properties\UrlInfo.xmlのブックマーク例（it2)</param>
    ''' <returns></returns>
    Public Function GetWebMenuContext(ByVal userContext As UserContextData, _
                              ByVal siteShurui As siteShuruiEnum, _
                              Optional ByVal urlInfoCategory As String = "", _
                              Optional ByVal urlInfoItemName As String = "") As WebMenuContextData

        ' Builds launch information for a web-menu item: credentials by site kind, an auto-login
        ' and a direct URL, a browser-view flag and whether auto-login is possible.
        Dim retWebMenuCtx As New WebMenuContextData

        ' データが記録されたXMLFILE取得
        Dim lrsXmlDom As XmlDocument = Me.GetWebMenuUrlInfo()

        ' When the menu XML cannot be loaded, only IsInternetConnect is set to False, and
        ' credentials and URLs are left unset.
        If lrsXmlDom Is Nothing Then
            retWebMenuCtx.IsInternetConnect = False
            Return retWebMenuCtx
        Else
            retWebMenuCtx.IsInternetConnect = True
        End If

        'サイトの種類でユーザー情報を取得
        Select Case siteShurui
            ' Example: LoginURL L, hrefURL H and item URL U give
            ' L?tenantId=<tenant>&memberId=<ID>&password=<password>&href=H?pmu=U&authenticated=U,
            ' since placeholder {4} is used twice.
            Case siteShuruiEnum.Hiroba, siteShuruiEnum.Tsudoi

                Dim hirobaLogic As New FwkHirobaLogicGW
                Dim HirobaData As HirobaLoginData = hirobaLogic.GetLoginSetting(userContext, userContext.User.UserID)
                retWebMenuCtx.UserID = HirobaData.HirobaUserID
                retWebMenuCtx.Password = HirobaData.HirobaPassword

                'オートログインのURL
                If Trim(urlInfoCategory) <> "" AndAlso Trim(urlInfoItemName) <> "" Then
                    Dim loginURL As String = lrsXmlDom("UrlInfo")(urlInfoCategory)("LoginURL").InnerText
                    Dim href As String = lrsXmlDom("UrlInfo")(urlInfoCategory)("hrefURL").InnerText
                    'ブラウザで直接開く場合は直リンク
                    retWebMenuCtx.NonAutoLoginUrl = lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("iURL").InnerText
                    retWebMenuCtx.AutoLoginUrl = loginURL & String.Format("?tenantId={0}&memberId={1}&password={2}&href={3}?pmu={4}&authenticated={4}", Con_TenantID, retWebMenuCtx.UserID, retWebMenuCtx.Password, href, lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("URL").InnerText)
                    ' Only the exact text 1 turns browser view on; any other value, including an
                    ' empty one, turns it off.
                    If lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("BrowserView").InnerText = "1" Then
                        retWebMenuCtx.IsBrowserView = True
                    Else
                        retWebMenuCtx.IsBrowserView = False
                    End If

                End If
            ' Same as the Hiroba case, but href comes from hrefURLTsudoiLicense and the target is
            ' passed as ref instead of pmu.
            Case siteShuruiEnum.TsudoiLicense


                Dim hirobaLogic As New FwkHirobaLogicGW
                Dim HirobaData As HirobaLoginData = hirobaLogic.GetLoginSetting(userContext, userContext.User.UserID)
                retWebMenuCtx.UserID = HirobaData.HirobaUserID
                retWebMenuCtx.Password = HirobaData.HirobaPassword
                'オートログインのURL
                If Trim(urlInfoCategory) <> "" AndAlso Trim(urlInfoItemName) <> "" Then
                    Dim loginURL As String = lrsXmlDom("UrlInfo")(urlInfoCategory)("LoginURL").InnerText
                    Dim href As String = lrsXmlDom("UrlInfo")(urlInfoCategory)("hrefURLTsudoiLicense").InnerText
                    'ブラウザで直接開く場合は直リンク
                    retWebMenuCtx.NonAutoLoginUrl = lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("iURL").InnerText
                    retWebMenuCtx.AutoLoginUrl = loginURL & String.Format("?tenantId={0}&memberId={1}&password={2}&href={3}?ref={4}&authenticated={4}", Con_TenantID, retWebMenuCtx.UserID, retWebMenuCtx.Password, href, lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("URL").InnerText)
                    If lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("BrowserView").InnerText = "1" Then
                        retWebMenuCtx.IsBrowserView = True
                    Else
                        retWebMenuCtx.IsBrowserView = False
                    End If
                End If
            ' Yurikago takes the user's login settings; SupplyOrder takes the first row of the
            ' SupplyOrder table, or empty values when that table has no rows.
            Case siteShuruiEnum.Yurikago, siteShuruiEnum.SupplyOrder
                If siteShurui = siteShuruiEnum.Yurikago Then
                    Dim yurikagoLogic As New FwkYurikagoLogicGW
                    Dim YurikagoData As YurikagoLoginData = yurikagoLogic.GetLoginSetting(userContext, userContext.User.UserID)
                    retWebMenuCtx.UserID = YurikagoData.YurikagoUserID
                    retWebMenuCtx.Password = YurikagoData.YurikagoPassword
                Else
                    'サプライ発注の場合

                    Dim yurikagoLogic As New FwkUserInfoLogicGW
                    Dim SvcInfoDataSet As DataSet = yurikagoLogic.GetSupplyOrderInfo(userContext)
                    If SvcInfoDataSet.Tables("SupplyOrder").Rows.Count > 0 Then
                        Dim SvcInfoDataRow As DataRow = SvcInfoDataSet.Tables("SupplyOrder").Rows(0)
                        retWebMenuCtx.UserID = NStr(SvcInfoDataRow("SupplyOrderID"))
                        retWebMenuCtx.Password = Jalnorex.Pap05.Framework.Library.Strings.DecryptString(NStr(SvcInfoDataRow("SupplyOrderPassword")), "<TOKEN_KEY>")
                    Else
                        retWebMenuCtx.UserID = ""
                        retWebMenuCtx.Password = ""
                    End If

                End If

                'オートログインのURL


                If Trim(urlInfoCategory) <> "" AndAlso Trim(urlInfoItemName) <> "" Then
                    'ブラウザで直接開く場合は直リンク
                    retWebMenuCtx.NonAutoLoginUrl = lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("iURL").InnerText
                    ' Credentials are not put into this URL here; the public ShowWeb adds them
                    ' through AddYurikagoUserID when IsAutoLogin is True.
                    retWebMenuCtx.AutoLoginUrl = lrsXmlDom("UrlInfo")(urlInfoCategory)("LoginURL").InnerText & lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("URL").InnerText
                    If lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("BrowserView").InnerText = "1" Then
                        retWebMenuCtx.IsBrowserView = True
                    Else
                        retWebMenuCtx.IsBrowserView = False
                    End If


                End If
            ' Other kinds carry no credentials and no auto-login URL, so the check below always
            ' gives False for them.
            Case Else
                retWebMenuCtx.UserID = ""
                retWebMenuCtx.Password = ""
                If Trim(urlInfoCategory) <> "" AndAlso Trim(urlInfoItemName) <> "" Then
                    'ブラウザで直接開く場合は直リンク
                    retWebMenuCtx.NonAutoLoginUrl = lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("iURL").InnerText
                    retWebMenuCtx.AutoLoginUrl = ""
                    If lrsXmlDom("UrlInfo")(urlInfoCategory)(urlInfoItemName)("BrowserView").InnerText = "1" Then
                        retWebMenuCtx.IsBrowserView = True
                    Else
                        retWebMenuCtx.IsBrowserView = False
                    End If
                End If
        End Select

        ' Auto-login needs both values non-blank after trimming; a missing password alone switches
        ' it off.
        If Trim(retWebMenuCtx.UserID) = "" OrElse Trim(retWebMenuCtx.Password) = "" Then
            retWebMenuCtx.IsAutoLogin = False
        Else
            retWebMenuCtx.IsAutoLogin = True
        End If

        Return retWebMenuCtx

    End Function

    ''' <summary>
    ''' webmenu用にwebページを起動する
    ''' </summary>
    ''' <param name="webMenuContext">遷移情報コンテキスト</param>
    ''' <param name="siteShurui">サイトの種類</param>
    ''' <remarks></remarks>
    Public Sub ShowWeb(ByVal webMenuContext As WebMenuContextData, ByVal siteShurui As siteShuruiEnum)
        ' Yurikago and SupplyOrder go through RunYurikago, with credentials appended on
        ' auto-login; other kinds go straight to the shell. Failures are logged and rethrown to
        ' the caller.
        Dim buf As String
        Try

            If siteShurui = siteShuruiEnum.Yurikago OrElse siteShurui = siteShuruiEnum.SupplyOrder Then
                If webMenuContext.IsAutoLogin = True Then
                    buf = AddYurikagoUserID(webMenuContext.AutoLoginUrl, webMenuContext.UserID, webMenuContext.Password)
                Else
                    buf = webMenuContext.NonAutoLoginUrl
                End If

                RunYurikago(buf)

            Else
                If webMenuContext.IsAutoLogin = True Then
                    buf = webMenuContext.AutoLoginUrl
                Else
                    buf = webMenuContext.NonAutoLoginUrl
                End If
                Process.Start(buf)
            End If


        Catch ex As Exception
            Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' URLINFOのXML情報を返送する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetWebMenuUrlInfo() As XmlDocument

        ' The path comes from the ePAPWebMenuUrlInfo appSettings entry; unlike GetYurikagoUrl no
        ' message is shown, and failure just logs and returns Nothing.
        Dim FilePath As String = Jalnorex.Pap05.Framework.Library.ConfigUtil.GetConfigElement("appSettings", "add", "key", "ePAPWebMenuUrlInfo", "value")


        Dim lrsXmlDom As XmlDocument = New XmlDocument()
        ' No resolver is set, so DTDs and external entities referenced from the menu file are not
        ' fetched.
        lrsXmlDom.XmlResolver = Nothing
        Try
            lrsXmlDom.Load(FilePath)
            Return lrsXmlDom
        Catch ex As Exception
            Logger.Instance.WriteTrace(LogLevel.Error, vbNewLine & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' 顧問先BOX文書一覧を取得します
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストデータ</param>
    ''' <param name="hirobaID">広場ユーザID</param>
    ''' <param name="hirobaPasswd">広場パスワード</param>
    ''' <param name="corporateID">顧問先ID</param>
    ''' <param name="extension">ファイル拡張子</param>
    ''' <returns>顧問先BOX文書一覧</returns>
    ''' <remarks></remarks>
    Public Function GetShareBoxList(ByVal userContext As UserContextData, ByVal hirobaID As String, ByVal hirobaPasswd As String, ByVal corporateID As String, ByVal extension As String) As DataSet
        ' Logs in to the share-box service, lists the files of the first folder returned,
        ' optionally filtered by extension, and returns them as a DataSet; every error path shows
        ' a message and returns Nothing.
        Dim ldtsGrid As DataSet = Nothing
        Try

            Dim lFileControl As New HirobaWebFileControl()

            'ローカルアップロードツールが存在しない場合顧問先BOX 情報を参照する機能を利用できません。
            'と表示
            If File.Exists(lFileControl.GetLocalToolPath() & "\system.ini") = False Then
                UIUtil.ShowMessage(userContext, "Fwk_ShareBoxLocalToolIniErr")
                Return Nothing
            End If

            'インターネット接続チェック
            If NetworkInterface.GetIsNetworkAvailable() = False Then
                UIUtil.ShowErrorMessage("インターネットに接続できませんでした。インターネット設定を確認した後に再度おこなってください。")
                Return Nothing
            Else
                'WebService「Oazukari」に接続する
                m_wsOazukari = New OazukariWebService()
                m_userInfo = New HirobaWebDataClass.UserClass(HirobaWebCommonConst.AppMode.SHARE_BOX)

                Dim lFolderInfoClassData As New ArrayList

                With m_userInfo
                    .userId = hirobaID
                    .password = hirobaPasswd
                    '顧問先ID
                    .customerBoxCustomerId = corporateID
                End With

                'oazukari.Login_V2メソッドを発行
                '引数には以下を設定する
                '第一:ユーザID
                '第二:パスワード
                '第三:アプリケーションフラグ　3:ShareBox
                '第四:シェアボックス利用時の顧問先ID
                '第五:対象サービス
                Dim response As AccountEx = m_wsOazukari.Login_V2_L(m_userInfo.userId, m_userInfo.password, Convert.ToInt32(HirobaWebCommonConst.AppMode.SHARE_BOX).ToString(), m_userInfo.customerBoxCustomerId, "1")
                ' MessageType 0 is success, 1 a coded error mapped to a message key, and 2 an
                ' unexpected error whose text is shown as received.
                If response.MessageType = 0 Then
                    ' FtpInfo must hold at least three parts joined by a tilde; for example a~b~c
                    ' gives FTP user a, password b and host c.
                    Dim ftpTicket() As String = response.FtpInfo.Split("~"c)
                    With m_userInfo
                        .ticket = response.Ticket
                        .userId_FTP = ftpTicket(0)
                        .password_FTP = ftpTicket(1)
                        .ipAddress = ftpTicket(2)
                        .userName = response.MemberName
                        .internalId = response.InternalId
                        .timeout = response.Timeout
                    End With
                Else
                    ' Codes not listed fall back to a network check, which decides between the
                    ' no-internet and no-server-reply messages.
                    If response.MessageType = 1 Then
                        'エラーメッセージ処理を行う

                        If response.MessageCode = "ERR_MISS_LOGIN" Then
                            '未ログインエラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxLoginErr")
                        ElseIf response.MessageCode = "ERR_SHORT_CAPACITY" Then
                            '容量エラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxCapacityErr")
                        ElseIf response.MessageCode = "ERR_NOTEXIST_FOLDER" Then
                            'フォルダー存在しない
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxFolderErr")
                        ElseIf response.MessageCode = "ERR_MAINTENANCE" Then
                            'メンテナンス中エラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxMaintenanceErr")
                        ElseIf response.MessageCode = "ERR_SHARE_BOX_ACCESS" Then
                            '顧問先BOX利用不可処理
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxAccessPermissionErr")
                        ElseIf response.MessageCode = "ERR_NOT_FOUND_CUSTOMER_ID" Then
                            '顧問先ID未登録エラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxCorporateIDErr")
                        ElseIf response.MessageCode = "ERR_LOGIN_CUSTOMER" Then
                            '顧問先プロフィールロック中
                            'shareBox利用時のログイン時顧問先情報登録中の為、利用できない旨のエラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxCustomerErr")
                        ElseIf response.MessageCode = "ERR_SHARE_BOX_NOT_FOUND" Then
                            'shareBox利用可否チェックNG
                            'shareBox に顧問先未登録の為、利用できない旨のエラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotFoundBoxErr")
                        Else
                            'インターネット接続失敗
                            If NetworkInterface.GetIsNetworkAvailable() = False Then
                                UIUtil.ShowMessage(userContext, "Fwk_ShareBoxInternetErr")
                            Else
                                'サーバー応答なし
                                UIUtil.ShowMessage(userContext, "Fwk_ShareBoxServerNoReplyErr")
                            End If
                        End If

                        Return Nothing
                    ElseIf response.MessageType = 2 Then

                        '予期せぬエラー
                        UIUtil.ShowErrorMessage(response.Message)
                        Return Nothing
                    End If
                End If


                'oazukari.GetFolderList_V2メソッドを発行
                '引数には以下を設定する
                '第一:認証チケット
                '第二:アプリケーションフラグ　3:ShareBox
                '第三:シェアボックス利用時の顧問先ID
                Dim response2 As FolderListEx = m_wsOazukari.GetFolderList_V2_L(m_userInfo.ticket, Convert.ToInt32(HirobaWebCommonConst.AppMode.SHARE_BOX).ToString(), m_userInfo.customerBoxCustomerId)

                ' An empty folder list skips the file query and returns a DataSet with an empty
                ' table rather than Nothing.
                If response2.MessageType = 0 Then
                    If response2.FolderDetails.Length >= 1 Then
                        Dim folder As New FolderDetailEx()
                        folder = response2.FolderDetails(0)

                        Dim sfc As New HirobaWebDataClass.SeverFolderClass()
                        sfc.folderId = folder.FolderID.ToString()
                        sfc.folderName = folder.FolderName
                        sfc.folderKbn = folder.FolderKbn.ToString()

                        Dim refs As New FileSearchRequestEx
                        refs.FolderID = sfc.folderId
                        refs.Ticket = m_userInfo.ticket

                        Dim fileList As FileListEx = m_wsOazukari.GetFileList_V2_L(refs, m_userInfo.customerBoxCustomerId)

                        If fileList.MessageType = 0 Then
                            For k As Integer = 0 To fileList.FileDetails.Length - 1
                                Dim file As New FileDetailEx()
                                file = fileList.FileDetails(k)

                                ' Dots and case are ignored, so .pdf and PDF both match
                                ' report.Pdf; an empty filter keeps every file, and a filter of .
                                ' alone keeps only files without an extension.
                                If extension = "" OrElse extension.Replace(".", "").ToUpper() = System.IO.Path.GetExtension(file.FileName).Replace(".", "").ToUpper() Then
                                    Dim sfileC As New HirobaWebDataClass.SeverFileClass()
                                    sfileC.fileId = file.FileID.ToString()
                                    sfileC.fileName = file.FileName
                                    sfileC.fileTitle = file.FileTitle
                                    sfileC.fileComment = file.Comment
                                    sfileC.kokaiKubun = file.PublicKbn.ToString()
                                    sfileC.registerName = file.RegisterName
                                    sfileC.registerDate = file.Date_Update
                                    sfileC.fileSize = file.FileSize.ToString()
                                    sfileC.folderId = sfc.folderId
                                    sfileC.folderName = sfc.folderName
                                    sfileC.folderKbn = sfc.folderKbn
                                    lFolderInfoClassData.Add(sfileC)
                                End If

                            Next
                        Else
                            If fileList.MessageType = 1 Then
                                'エラーメッセージ処理を行う

                                If fileList.MessageCode = "ERR_MISS_TICKET" Then
                                    'サービスに対するアクセス権限なしエラー
                                    UIUtil.ShowMessage(userContext, "Fwk_ShareBoxTicketErr", "1", "本画面")
                                ElseIf fileList.MessageCode = "ERR_SHORT_CAPACITY" Then
                                    '未契約エラー
                                    UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotContractErr")
                                ElseIf fileList.MessageCode = "ERR_NOTEXIST_FOLDER" Then
                                    'フォルダー存在しない
                                    UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotExistErr")
                                ElseIf fileList.MessageCode = "ERR_SHARE_BOX_NOT_FOUND" Then
                                    'shareBox未契約
                                    UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotFoundBoxErr")
                                ElseIf fileList.MessageCode = "ERR_FILE_NOTFOUND" Then
                                    'ターゲットファイル存在しない
                                    UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotFoundErr")
                                Else
                                    'その他
                                    UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotFoundErr")
                                End If

                                Return Nothing
                            ElseIf fileList.MessageType = 2 Then

                                '予期せぬエラー
                                UIUtil.ShowErrorMessage(fileList.Message)
                                Return Nothing
                            End If
                        End If


                    End If
                Else
                    If response2.MessageType = 1 Then
                        'エラーメッセージ処理を行う

                        If response2.MessageCode = "ERR_MISS_TICKET" Then
                            'サービスに対するアクセス権限なしエラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxTicketErr", "1", "本画面")
                        ElseIf response2.MessageCode = "ERR_SHORT_CAPACITY" Then
                            '未契約エラー
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotContractErr")
                        ElseIf response2.MessageCode = "ERR_NOTEXIST_FOLDER" Then
                            'フォルダー存在しない
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotExistErr")
                        ElseIf response2.MessageCode = "ERR_SHARE_BOX_NOT_FOUND" Then
                            'shareBox未契約
                            UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotFoundBoxErr")
                        Else
                            If NetworkInterface.GetIsNetworkAvailable() = False Then
                                'インターネット接続失敗
                                UIUtil.ShowMessage(userContext, "Fwk_ShareBoxInternetErr")
                            Else
                                ' サーバー応答なし
                                UIUtil.ShowMessage(userContext, "Fwk_ShareBoxServerNoReplyErr")
                            End If
                        End If

                        Return Nothing
                    ElseIf response2.MessageType = 2 Then

                        '予期せぬエラー
                        UIUtil.ShowErrorMessage(response2.Message)
                        Return Nothing
                    End If
                End If

                Dim lShareClassData As DataTable = Nothing
                Dim ldr As DataRow = Nothing

                ' The table shape is fixed; FileSize is stored as Int64, converted from the string
                ' kept in the file object.
                ldtsGrid = New DataSet("C_ShareBoxListDataSet")
                lShareClassData = ldtsGrid.Tables.Add("C_ShareBoxListDataTable")

                lShareClassData.Columns.Add("FileTitle", System.Type.GetType("System.String"))
                lShareClassData.Columns.Add("FileComment", System.Type.GetType("System.String"))
                lShareClassData.Columns.Add("RegisterName", System.Type.GetType("System.String"))
                lShareClassData.Columns.Add("FileSize", System.Type.GetType("System.Int64"))
                lShareClassData.Columns.Add("RegisterDate", System.Type.GetType("System.String"))
                lShareClassData.Columns.Add("FolderID", System.Type.GetType("System.String"))
                lShareClassData.Columns.Add("FileID", System.Type.GetType("System.String"))
                lShareClassData.Columns.Add("Ticket", System.Type.GetType("System.String"))

                For i As Integer = 0 To lFolderInfoClassData.Count - 1
                    With CType(lFolderInfoClassData(i), HirobaWebDataClass.SeverFileClass)
                        ldr = lShareClassData.NewRow
                        ldr("FileTitle") = .fileTitle
                        ldr("FileComment") = .fileComment
                        ldr("RegisterName") = .registerName
                        ldr("FileSize") = CType(.fileSize, Long)
                        ldr("RegisterDate") = .registerDate
                        ldr("FolderID") = .folderId
                        ldr("FileID") = .fileId
                        ' Each row carries the login ticket so a later ShareBoxDownLoad call can
                        ' be made from the selected row.
                        ldr("Ticket") = m_userInfo.ticket
                        lShareClassData.Rows.Add(ldr)
                    End With
                Next
            End If


            Return ldtsGrid

        Catch ex As Exception
            ' Unexpected exceptions are logged at error level and shown with their message, and
            ' Nothing is returned.
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            UIUtil.ShowErrorMessage("顧問先BOX文書リスト取得処理でエラーが発生しました。" & vbNewLine & vbNewLine & ex.Message)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' 顧問先BOX文書ダウンロード
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキストデータ</param>
    ''' <param name="corporateID">顧問先ID</param>
    ''' <param name="ticket">ticket</param>
    ''' <param name="folderID">folderID</param>
    ''' <param name="fileID">fileID</param>
    ''' <param name="downLoadFilePath">downLoadFilePath</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShareBoxDownLoad(ByVal userContext As UserContextData, ByVal corporateID As String, ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal downLoadFilePath As String) As Long
        ' Needs the shared service client and user info left by GetShareBoxList. Returns -1 for a
        ' coded error, -2 for an unexpected one, else the FTP client's return code; Return Nothing
        ' on an exception gives 0 in a Long function.
        Dim lngRetcode As Long = 0

        Try

            m_fileDownloadResponse = m_wsOazukari.Restore_V2_L(ticket, folderID, fileID, corporateID)
            If m_fileDownloadResponse.MessageType = 0 Then
                Dim strDirectory, strFname As String
                '保存先フォルダとファイル名を取得
                strDirectory = Path.GetDirectoryName(downLoadFilePath)
                strFname = Path.GetFileName(downLoadFilePath)

                ' An existing target is deleted first because File.Move throws when the
                ' destination already exists; a newly created folder cannot hold one.
                If Not Directory.Exists(strDirectory) Then
                    Directory.CreateDirectory(strDirectory)
                Else
                    If File.Exists(downLoadFilePath) Then
                        File.Delete(downLoadFilePath)
                    End If
                End If

                'FTPでダウンロードを行う
                m_ftpClient = New HirobaWebFtpClient(m_userInfo)
                lngRetcode = m_ftpClient.DownLoad(strDirectory, m_fileDownloadResponse.FileNameFTP)

                If lngRetcode > 0 Then
                    ' The rename to the requested name happens only for a positive FTP return
                    ' code; otherwise the downloaded file, if any, keeps its server name.
                    File.Move(strDirectory & "\" & m_fileDownloadResponse.FileNameFTP, downLoadFilePath)
                End If
            Else
                If m_fileDownloadResponse.MessageType = 1 Then
                    'エラーメッセージ処理を行う

                    If m_fileDownloadResponse.MessageCode = "ERR_MISS_TICKET" Then
                        'サービスに対するアクセス権限なしエラー
                        UIUtil.ShowMessage(userContext, "Fwk_ShareBoxTicketErr", "1", "本画面")
                    ElseIf m_fileDownloadResponse.MessageCode = "ERR_SHORT_CAPACITY" Then
                        '未契約エラー
                        UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotContractErr")
                    ElseIf m_fileDownloadResponse.MessageCode = "ERR_NOTEXIST_FOLDER" Then
                        'フォルダー存在しない
                        UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotExistErr")
                    ElseIf m_fileDownloadResponse.MessageCode = "ERR_FILE_NOTFOUND" Then
                        'ターゲットファイル存在しない
                        UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotFoundErr")
                    Else
                        'その他
                        UIUtil.ShowMessage(userContext, "Fwk_ShareBoxNotFoundErr")
                    End If

                    Return -1
                ElseIf m_fileDownloadResponse.MessageType = 2 Then

                    '予期せぬエラー
                    UIUtil.ShowErrorMessage(m_fileDownloadResponse.Message)
                    Return -2
                End If
            End If

            Return lngRetcode
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            UIUtil.ShowErrorMessage("顧問先BOX文書ダウンロード処理でエラーが発生しました。" & vbNewLine & vbNewLine & ex.Message)
            Return Nothing
        End Try

    End Function

    Public Function GetDwldHirobaInfoContext(ByVal HirobaUserID As String, _
                           ByVal HirobaPassword As String, _
                           ByVal AutoLoginURL As String, _
                           ByVal UnAutoLoginURL As String, _
                           Optional ByVal urlInfoCategory As String = "", _
                           Optional ByVal urlInfoItemName As String = "") As WebMenuContextData

        ' Builds a Hiroba auto-login context from explicit credentials and URLs, using nodes of
        ' the URL XML rather than the web-menu XML.
        Dim retWebMenuCtx As New WebMenuContextData
        ' データが記録されたXMLFILE取得
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            retWebMenuCtx.IsInternetConnect = False
            Return retWebMenuCtx
        Else
            retWebMenuCtx.IsInternetConnect = True
        End If

        retWebMenuCtx.UserID = HirobaUserID
        retWebMenuCtx.Password = HirobaPassword


        'オートログインのURL
        If Trim(urlInfoCategory) <> "" AndAlso Trim(urlInfoItemName) <> "" Then
            ' urlInfoCategory names the node holding the login endpoint and urlInfoItemName the
            ' node holding the href page; AutoLoginURL is sent as both pmu and authenticated.
            Dim loginURL As String = lrsXmlDom("Yurikago")(urlInfoCategory)("URL").InnerText
            Dim href As String = lrsXmlDom("Yurikago")(urlInfoItemName)("URL").InnerText
            'ブラウザで直接開く場合は直リンク
            retWebMenuCtx.NonAutoLoginUrl = UnAutoLoginURL
            retWebMenuCtx.AutoLoginUrl = loginURL & String.Format("?tenantId={0}&memberId={1}&password={2}&href={3}?pmu={4}&authenticated={4}", Con_TenantID, retWebMenuCtx.UserID, retWebMenuCtx.Password, href, AutoLoginURL)
        End If

        If Trim(retWebMenuCtx.UserID) = "" OrElse Trim(retWebMenuCtx.Password) = "" Then
            retWebMenuCtx.IsAutoLogin = False
        Else
            retWebMenuCtx.IsAutoLogin = True
        End If
        Return retWebMenuCtx
    End Function

    ''' <summary>
    ''' Prefers the MNH URL from the XML and stores it locally; when the XML is unavailable or the
    ''' text is empty, the locally stored value is returned instead. A missing MNH node raises to
    ''' the caller.
    ''' </summary>
    Public Function GetNumberHokankoURL(ByVal userContext As UserContextData) As String
        Dim Url As String = String.Empty
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If Not lrsXmlDom Is Nothing Then
            Url = lrsXmlDom("Yurikago")("MNH")("URL").InnerText
        End If
        If String.IsNullOrEmpty(Url) Then
            Url = (New FwkYurikagoLogicGW).GetNumberHokankoURL(userContext)
        Else
            Call New FwkYurikagoLogicGW().SetNumberHokankoURL(userContext, Url)
        End If
        Return Url
    End Function

    ''' <summary>
    ''' Returns the eTaxSystem URL, or an empty string when the XML cannot be loaded; there is no
    ''' stored fallback.
    ''' </summary>
    Public Function GeteTaxURL(ByVal userContext As UserContextData) As String
        Dim Url As String = String.Empty
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If Not lrsXmlDom Is Nothing Then
            Url = lrsXmlDom("Yurikago")("eTaxSystem")("URL").InnerText
        End If
        Return Url
    End Function

    ''' <summary>
    ''' Returns the eTaxMojiIchiran URL, or an empty string when the XML cannot be loaded.
    ''' </summary>
    Public Function GeteTaxMojiIchiranURL(ByVal userContext As UserContextData) As String
        Dim Url As String = String.Empty
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If Not lrsXmlDom Is Nothing Then
            Url = lrsXmlDom("Yurikago")("eTaxMojiIchiran")("URL").InnerText
        End If
        Return Url
    End Function

#Region " ＵＲＬの取得ノード指定Ver "

    ''' <summary>
    ''' URL情報を持つノードを引数で指定して取得するメソッド
    ''' </summary>
    ''' <param name="userContext">ユーザーコンテキスト</param>
    ''' <param name="level2NodeName">指定するノードの２つ目の階層のノード名</param>
    ''' <param name="level1NodeName">指定するノードの１つ目の階層のノード名</param>
    ''' <param name="level3NodeName">指定するノードの3つ目の階層のノード名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetYurikagoUrlNode(ByVal userContext As UserContextData, ByVal level2NodeName As String, Optional ByVal level1NodeName As String = "Yurikago", Optional ByVal level3NodeName As String = "URL") As String
        ' ゆりかご倶楽部URL情報の取得
        Dim retUrl As String = String.Empty
        ' Returns a Hiroba auto-login URL whose href is the papmanual URL with the chosen node's
        ' text as pmu; it is an empty string without a usable login and Nothing when the XML fails
        ' or an exception occurs.
        Dim lrsXmlDom As XmlDocument = Me.GetYurikagoUrl()
        If lrsXmlDom Is Nothing Then
            Return Nothing
        Else
            Try
                Dim YurikagoData As HirobaLoginData
                Dim yurikagoLogic As New FwkHirobaLogicGW
                YurikagoData = yurikagoLogic.GetLoginSetting(userContext, userContext.User.UserID)
                Dim YurikagoState As HirobaLoginSetting = GetHirobaLogin(YurikagoData.HirobaMemberSetting, YurikagoData.HirobaUserID)
                '該当するサービスがある時
                Dim url As String = ""
                Dim webName As String = ""
                Dim para As String = String.Empty
                If YurikagoState <> HirobaLoginSetting.None Then
                    url = lrsXmlDom("Yurikago")("HirobaLogin")("URL").InnerText
                    para = para & "tenantId=" & Con_TenantID
                    para = para & "&"
                    para = para & "memberId=" & YurikagoData.HirobaUserID
                    para = para & "&"
                    para = para & "password=" & YurikagoData.HirobaPassword
                    para = para & "&"
                    para = para & "href=" & lrsXmlDom("Yurikago")("papmanual")("URL").InnerText
                    ' Example: level2NodeName X with defaults reads Yurikago/X/URL, giving
                    ' href=<papmanual URL>?pmu=<X URL>&authenticated=<X URL>.
                    para = para & "?pmu=" & lrsXmlDom(level1NodeName)(level2NodeName)(level3NodeName).InnerText
                    para = para & "&"
                    para = para & "authenticated=" & lrsXmlDom(level1NodeName)(level2NodeName)(level3NodeName).InnerText
                    retUrl = url & "?" & para
                End If
                Return retUrl
            Catch ex As System.Exception
                Logger.Instance.WriteTrace(LogLevel.Error, ex.ToString())
                UIUtil.ShowErrorMessage("ページの取得処理に失敗しました。" & vbNewLine & ex.Message)
                Exit Function
            End Try
        End If
    End Function

#End Region
    ''' <summary>
    ''' 自動ログイン用のURLを生成
    ''' </summary>
    ''' <param name="url">自動ログインURL</param>
    ''' <param name="userID">ID</param>
    ''' <param name="password">Password</param>
    ''' <returns>URL, string</returns>
    Private Function AddYurikagoUserID(ByVal url As String, ByVal userID As String, ByVal password As String) As String
        ' The whole URL is parsed as a query string, so the key before the first equals sign
        ' includes the path; for example in L?a=1&target=/p the target is /p, while in L?target=/p
        ' it is not found and the URL is returned unchanged.
        Dim target As String = HttpUtility.ParseQueryString(url).Get("target")
        If Not String.IsNullOrEmpty(target) Then
            ' Parsing decodes values, so an encoded question mark inside target counts here.
            ' Example: target /p gives L?a=1&target=/p?cbi=<ID>&cba=<password>, placing the
            ' credentials inside the target's own query.
            If target.IndexOf("?") < 0 Then
                url = String.Format("{0}?cbi={1}&cba={2}", url, userID, password)
            Else
                url = String.Format("{0}&cbi={1}&cba={2}", url, userID, password)
            End If
        End If

        Return url
    End Function

    ''' <summary>
    ''' Tries Edge, then Internet Explorer, then the shell's default handler, logging each failure;
    ''' if all three fail, the first (Edge) exception is rethrown.
    ''' </summary>
    Private Sub RunYurikago(ByVal url As String)
        Try
            Process.Start("msedge.exe", url)
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, "Edge起動失敗。" & vbNewLine & ex.ToString)

            Try
                Process.Start("iexplore.exe", url)
            Catch ex2 As Exception
                Logger.Instance.WriteLine(LogLevel.Error, "IE起動失敗。" & vbNewLine & ex2.ToString)
                Try
                    Process.Start(url)
                Catch ex3 As Exception
                    Logger.Instance.WriteLine(LogLevel.Error, "ブラウザ起動失敗。" & vbNewLine & ex3.ToString)
                    Throw ex
                End Try
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' ローカルアップロードツールへの連携パラメータ
    ''' </summary>
    <System.Xml.Serialization.XmlRoot()>
    Public Class SystemLinkParam
        ''' <summary>
        ''' Serialised by XmlSerializer as a SystemLinkParam root with one child element per field
        ''' in declaration order; Mode defaults to ulCustLib and is never changed by
        ''' CreateLinkParamFile.
        ''' </summary>
        <System.Xml.Serialization.XmlElement()>
        Public Mode As String = "ulCustLib"
        ''' <summary>
        ''' Holds the Base64 text produced by EncryptString, as does Password, so the tool receives
        ''' encrypted credentials.
        ''' </summary>
        <System.Xml.Serialization.XmlElement()>
        Public UserId As String = String.Empty
        <System.Xml.Serialization.XmlElement()>
        Public Password As String = String.Empty
        <System.Xml.Serialization.XmlElement()>
        Public LogSaveSpan As Integer = 1
        ''' <summary>
        ''' CreateLinkParamFile sets Param1 to the upload file path, Param2 to the document name,
        ''' Param3 to the comment and Param4 to the corporate ID.
        ''' </summary>
        <System.Xml.Serialization.XmlElement()>
        Public Param1 As String = String.Empty
        <System.Xml.Serialization.XmlElement()>
        Public Param2 As String = String.Empty
        <System.Xml.Serialization.XmlElement()>
        Public Param3 As String = String.Empty
        <System.Xml.Serialization.XmlElement()>
        Public Param4 As String = String.Empty
    End Class

    ''' <summary>
    ''' Chooses the credential source and launch path in GetWebMenuContext and ShowWeb; None and etc
    ''' fall into their Case Else branches, and members take implicit values 0 to 6 in declaration
    ''' order.
    ''' </summary>
    Public Enum siteShuruiEnum
        None
        Hiroba
        Yurikago
        Tsudoi
        SupplyOrder
        etc
        TsudoiLicense
    End Enum

End Class
