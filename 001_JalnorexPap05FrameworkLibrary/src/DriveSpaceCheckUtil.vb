''' <summary>空き容量が足りないドライブ</summary>
Public Class SpaceCheckData
    Public Property Drive As String
    ''' <summary>必要な空き容量 (例 "120MB")</summary>
    Public Property NeedSpaceString As String
End Class

''' <summary>
''' アップデートの前にインストール先のドライブの空き容量を調べます。必要な容量は更新ファイル (zip) の大きさの 2 倍
''' (ダウンロードした zip と展開したファイルの分) です。
''' </summary>
Public Class DriveSpaceCheckUtil

    ''' <summary>
    ''' 端末のアップデート ("U") に必要な空きが installPosition のドライブにあれば Nothing、
    ''' なければ "&lt;ドライブ&gt;ドライブ：&lt;容量&gt;以上の空き領域が必要です。" を返します。
    ''' needBytes を渡したときはその値を必要な容量にします。
    ''' </summary>
    Public Function DriveSpaceCheck(ByVal checkKind As String, ByVal localType As Integer, ByVal installPosition As String, ByVal needBytes As Object) As String
        ' The default need is twice the ePAP package size. A needBytes value overrides it and is
        ' converted with CLng.
        Dim lack As SpaceCheckData = Check(installPosition, If(needBytes Is Nothing, 2 * UpdateUtil.PackageLength("ePAP"), CLng(needBytes)))
        If lack Is Nothing Then Return Nothing
        ' With drive "C" and a need of "120MB", the message reads "Cドライブ：120MB以上の空き領域が必要です。".
        Return lack.Drive & "ドライブ：" & lack.NeedSpaceString & "以上の空き領域が必要です。"
    End Function

    ''' <summary>クラウド端末のアップデートに空きが足りないドライブの一覧 (足りていれば空)</summary>
    Public Function CloudClientUpdate() As List(Of SpaceCheckData)
        Dim result As New List(Of SpaceCheckData)
        ' The same doubling rule applies to the ePAPCloud package, measured against the install
        ' folder read from the registry.
        Dim lack As SpaceCheckData = Check(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), 2 * UpdateUtil.PackageLength("ePAPCloud"))
        If lack IsNot Nothing Then result.Add(lack)
        Return result
    End Function

    ''' <summary>path のあるドライブに needBytes の空きがなければその情報を返します。</summary>
    Private Shared Function Check(ByVal path As String, ByVal needBytes As Long) As SpaceCheckData
        ' A zero or negative need always passes with no drive lookup.
        If needBytes <= 0 Then Return Nothing
        ' In VB, Nothing also equals "", so a missing path falls back to the current directory.
        Dim full As String = IO.Path.GetFullPath(If(path = "", ".", path))
        ' path を含むドライブ (マウント) のうち最も深いもの
        Dim drive As IO.DriveInfo = IO.DriveInfo.GetDrives().
            Where(Function(d) d.IsReady AndAlso full.StartsWith(d.RootDirectory.FullName, StringComparison.OrdinalIgnoreCase)).
            OrderByDescending(Function(d) d.RootDirectory.FullName.Length).FirstOrDefault()
        ' If no ready drive contains the path, the check reports enough space.
        If drive Is Nothing OrElse drive.AvailableFreeSpace >= needBytes Then Return Nothing
        ' "C:\" becomes "C", and bytes are rounded up to whole MiB. For example, 125000000 bytes /
        ' 1048576 = 119.2, shown as "120MB".
        Return New SpaceCheckData With {.Drive = drive.Name.TrimEnd(":"c, "\"c),
                                        .NeedSpaceString = CLng(System.Math.Ceiling(needBytes / 1048576.0)).ToString() & "MB"}
    End Function

End Class
