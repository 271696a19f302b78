''' <summary>
''' 端末のアップデート。更新の単位 (種類) は "ePAP" (端末)、"ePAPCloud" (クラウド端末)、"Dwld" (スマートアップデート) です。
''' 種類ごとの更新ファイルは更新元の &lt;種類&gt;.zip で、そのリビジョンは更新元の VersionInfo.ini [VersionInfo] &lt;種類&gt;= にあります。
''' 更新元はサーバの ePAPFolder &amp; "Update\"、クラウドでは CloudUtil.FilesUrl &amp; "Update/" です。
''' 端末に入っているリビジョンは端末のフォルダ (InstallPosition &amp; "ePAP\" か "ePAPCloud\") の VersionInfo.ini の同じキーにあり、
''' 更新はその zip を端末のフォルダ (Dwld は Tools\Dwld\) に展開してリビジョンを書き込みます。
''' </summary>
Public Class UpdateUtil

    Private Const DwldKind As String = "Dwld"
    ''' <summary>
    ''' m_Kind and m_Package carry state from Prepare to Apply, so UpdateExec or DwldUpdateExec has
    ''' to follow the matching CheckUpdatedFile or CheckDwldUpdatedFile on the same instance.
    ''' </summary>
    Private m_Kind As String = "ePAP"
    Private m_Package As String

    Private Shared Function SourceRoot(ByVal kind As String) As String
        ' Only the ePAPCloud kind uses the cloud URL; ePAP and Dwld read the server share even
        ' when PathInfo.IsCloud is true.
        If kind = "ePAPCloud" Then Return CloudUtil.FilesUrl & "Update/"
        Return RegUtil.GetSettingString("ePAPFolder", "SystemInfo") & "Update\"
    End Function

    Private Shared Function ClientFolder(ByVal kind As String) As String
        ' Dwld counts as non-cloud here, so its revision is kept in ePAP\VersionInfo.ini and
        ' TargetFolder puts its files under ePAP\Tools\Dwld\.
        Return RegUtil.GetSettingString("InstallPosition", "InstallInfo") & If(kind = "ePAPCloud", "ePAPCloud\", "ePAP\")
    End Function

    Private Shared Function TargetFolder(ByVal kind As String) As String
        Return ClientFolder(kind) & If(kind = DwldKind, "Tools\Dwld\", "")
    End Function

    Private Shared Function ServedRevision(ByVal kind As String) As String
        Dim ini As String = SourceRoot(kind) & "VersionInfo.ini"
        ' A missing served ini gives an empty revision, which NeedsUpdate treats as no update;
        ' otherwise the local path that FileDownload returns is read, with the kind as the key.
        If Not New CloudUtil().CloudFileExists(ini) Then Return ""
        Return IniFileUtil.GetIni("VersionInfo", kind, "", New CloudUtil().FileDownload(ini))
    End Function

    Private Shared Function InstalledRevision(ByVal kind As String) As String
        Return IniFileUtil.GetIni("VersionInfo", kind, "", ClientFolder(kind) & "VersionInfo.ini")
    End Function

    ''' <summary>更新元の &lt;種類&gt;.zip の大きさ (バイト)。ないときは -1 です。</summary>
    Friend Shared Function PackageLength(ByVal kind As String) As Long
        Return CloudUtil.GetLength(SourceRoot(kind) & kind & ".zip")
    End Function

    Private Shared Function NeedsUpdate(ByVal kind As String) As Boolean
        Dim served As String = ServedRevision(kind)
        ' Example: installed "13.0.1" against served "13.0.2" compares as -1, so an update is
        ' needed; an empty installed revision compares as 0 and is older than any non-zero served
        ' revision.
        Return served <> "" AndAlso Strings.CompareRevision(InstalledRevision(kind), served) < 0
    End Function

    ''' <summary>更新元の zip を端末で読める場所に用意します (クラウドではダウンロードします)。</summary>
    Private Sub Prepare(ByVal kind As String)
        m_Kind = kind
        ' m_Package is the local path that FileDownload returns, and the existence check below is
        ' the only test that the package arrived.
        m_Package = New CloudUtil().FileDownload(SourceRoot(kind) & kind & ".zip")
        If Not IO.File.Exists(m_Package) Then Throw New Pap05InvalidOperationException("更新ファイルが見つかりませんでした。" & m_Package)
    End Sub

    ''' <summary>展開してリビジョンを書き込みます。</summary>
    Private Function Apply() As Boolean
        ' A failed extraction returns before the ini is written, so the installed revision stays
        ' old and the next check still reports an update.
        If Not New ZipUtil().Melt(m_Package, TargetFolder(m_Kind)) Then Return False
        ' The served revision is read again at this point, so the stored value is what the source
        ' reports now, not what the earlier check saw.
        IniFileUtil.SetIni("VersionInfo", m_Kind, ServedRevision(m_Kind), ClientFolder(m_Kind) & "VersionInfo.ini")
        Return True
    End Function

    ''' <summary>端末 (isCloud ならクラウド端末) のリビジョンが更新元より古ければ True です。</summary>
    Public Function IsUpdate(ByVal isCloud As Boolean) As Boolean
        m_Kind = If(isCloud, "ePAPCloud", "ePAP")
        Return NeedsUpdate(m_Kind)
    End Function

    ''' <summary>更新ファイルを用意し、端末がすでに最新 (更新の必要なし) なら True を返します。</summary>
    Public Function CheckUpdatedFile(ByVal isCloud As Boolean) As Boolean
        Prepare(If(isCloud, "ePAPCloud", "ePAP"))
        ' Prepare runs before the comparison, so a missing package throws
        ' Pap05InvalidOperationException even when no update is needed.
        Return Not NeedsUpdate(m_Kind)
    End Function

    ''' <summary>CheckUpdatedFile で用意した更新を端末に展開します。</summary>
    Public Function UpdateExec() As Boolean
        Return Apply()
    End Function

    ''' <summary>端末が更新元と同じか新しいリビジョンなら True です。</summary>
    Public Function IsHighestClientVersion() As Boolean
        ' Checks the non-cloud ePAP kind only and leaves m_Kind unchanged.
        Return Not NeedsUpdate("ePAP")
    End Function

    ''' <summary>スマートアップデートのリビジョンが更新元より古ければ True です。</summary>
    Public Function IsDwldUpdate() As Boolean
        Return NeedsUpdate(DwldKind)
    End Function

    ''' <summary>スマートアップデートの更新ファイルを用意し、用意できたら True を返します。</summary>
    Public Function CheckDwldUpdatedFile() As Boolean
        Prepare(DwldKind)
        ' Returns True whenever Prepare returns; a missing package shows up as Prepare's exception
        ' instead of False.
        Return True
    End Function

    Public Function DwldUpdateExec() As Boolean
        Return Apply()
    End Function

    ''' <summary>スマートアップデートのフォルダの常駐プログラム (.exe) を終了し、起動し直します。</summary>
    Public Sub RestartDwldSystemTray()
        Dim folder As String = TargetFolder(DwldKind)
        If Not IO.Directory.Exists(folder) Then Return
        ' Each .exe in the folder is started again even if no copy was running; processes are
        ' matched across the machine by file name without extension.
        For Each exe As String In IO.Directory.GetFiles(folder, "*.exe")
            For Each running As Process In Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(exe))
                running.Kill()
                ' Waiting for each process to exit before Process.Start keeps the old and new
                ' copies from running together.
                running.WaitForExit()
            Next
            Process.Start(exe)
        Next
    End Sub

End Class
