Imports System.Configuration
Imports System.Xml

''' <summary>
''' アプリケーション構成ファイル (exe.config) の読み書き。
''' </summary>
Public Class ConfigUtil

    ''' <summary>appSettings の値。ないときは defaultValue です。</summary>
    Public Shared Function GetAppSettingsProperty(ByVal key As String, ByVal defaultValue As String) As String
        ' AppSettings gives Nothing for a missing key, which If replaces with the default. A key
        ' whose value is empty returns the empty string, not the default.
        Return If(ConfigurationManager.AppSettings(key), defaultValue)
    End Function

    ''' <summary>configFile の appSettings に key の値を書き込みます (なければ追加します)。</summary>
    Public Shared Sub SetAppSettingsProperty(ByVal key As String, ByVal value As String, ByVal configFile As String)
        ' The file is edited as plain XML, so any config file path can be changed, not only the
        ' running application's.
        Dim doc As New XmlDocument
        doc.Load(configFile)
        Dim settings As XmlElement = CType(doc.SelectSingleNode("/configuration/appSettings"), XmlElement)
        If settings Is Nothing Then
            settings = doc.CreateElement("appSettings")
            ' A missing appSettings element is added as the last child of the root element.
            doc.DocumentElement.AppendChild(settings)
        End If
        ' Only the first add element with a matching key is updated. Any later duplicates stay as
        ' they were.
        Dim item As XmlElement = CType(settings.SelectSingleNode("add[@key='" & key & "']"), XmlElement)
        If item Is Nothing Then
            item = doc.CreateElement("add")
            item.SetAttribute("key", key)
            settings.AppendChild(item)
        End If
        item.SetAttribute("value", value)
        doc.Save(configFile)
        ' Refreshing discards the cached section, so the next GetAppSettingsProperty reads the
        ' saved value. This matters only when configFile is the running application's config.
        ConfigurationManager.RefreshSection("appSettings")
    End Sub

    ''' <summary>
    ''' 実行中の構成ファイルの &lt;section&gt; の下で keyAttribute が key の &lt;element&gt; の valueAttribute を返します。
    ''' ないときは Nothing です。
    ''' </summary>
    Public Shared Function GetConfigElement(ByVal section As String, ByVal element As String, ByVal keyAttribute As String,
                                            ByVal key As String, ByVal valueAttribute As String) As String
        ' The running config file is parsed directly on each call, so custom sections are read
        ' without any registered section handler.
        Dim configFile As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        If Not IO.File.Exists(configFile) Then Return Nothing
        Dim doc As New XmlDocument
        doc.Load(configFile)
        ' The first element whose key attribute equals key, compared case-sensitively, wins. A
        ' missing config file gives Nothing.
        For Each node As XmlElement In doc.SelectNodes("/configuration/" & section & "/" & element)
            If node.GetAttribute(keyAttribute) = key Then Return node.GetAttribute(valueAttribute)
        Next
        Return Nothing
    End Function

End Class
