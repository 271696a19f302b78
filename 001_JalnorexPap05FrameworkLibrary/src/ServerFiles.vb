''' <summary>
''' サーバのヘルプファイル (ヘルプフォルダの下) の情報。クラウドのキャッシュは TimeStamp と比べて更新します。
''' </summary>
Public Class HelpFiles

    Public Class HelpFile
        Public Property Name As String
        Public Property TimeStamp As Date
    End Class

    ''' <summary>
    ''' Shared instance with no state, so every lookup goes to the server again.
    ''' </summary>
    Public Shared ReadOnly Property Instance As New HelpFiles

    ''' <summary>ファイル名のヘルプファイルの情報。サーバにないときは Nothing です。</summary>
    Public Function GetHelpFileByName(ByVal name As String) As HelpFile
        ' Looks on the server help folder, or the cloud Help/ URL, because it uses
        ' GetHelpChmPath(False) and not the installed copy; when no time stamp comes back, the
        ' file counts as absent.
        Dim stamp As Date? = CloudUtil.GetTimeStamp(PathInfo.GetHelpChmPath(False) & name)
        If Not stamp.HasValue Then Return Nothing
        Return New HelpFile With {.Name = name, .TimeStamp = stamp.Value}
    End Function

End Class

''' <summary>
''' サーバの Application2 フォルダ (ePAPFolder の下) のファイルの情報。
''' </summary>
Public Class Application2Files

    Public Class Application2File
        Public Property Name As String
        Public Property TimeStamp As Date
    End Class

    Public Shared ReadOnly Property Instance As New Application2Files

    ''' <summary>Application2 フォルダからの相対名のファイルの情報。サーバにないときは Nothing です。</summary>
    Public Function GetApplication2FileByName(ByVal name As String) As Application2File
        ' Path.Combine adds a separator only when ePAPFolder lacks one, and the folder part ends
        ' in "/", so name is appended directly: "\\srv\ePAP\" and "a.dll" give
        ' "\\srv\ePAP\Application2/a.dll".
        Dim folder As String = IO.Path.Combine(RegUtil.GetSettingString("ePAPFolder", "SystemInfo"), "Application2/")
        Dim stamp As Date? = CloudUtil.GetTimeStamp(folder & name)
        If Not stamp.HasValue Then Return Nothing
        Return New Application2File With {.Name = name, .TimeStamp = stamp.Value}
    End Function

End Class
