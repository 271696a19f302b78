Imports System.IO.Compression

''' <summary>
''' フォルダの zip 圧縮と展開。失敗したときは False を返し、理由をログに書きます。
''' </summary>
Public Class ZipUtil

    ''' <summary>folder の中身を zipFile に圧縮します。zipFile があれば置き換えます。</summary>
    Public Function FolderPress(ByVal folder As String, ByVal zipFile As String, ByVal includeBaseDirectory As Boolean) As Boolean
        Try
            ' CreateFromDirectory throws when the target file already exists, so the old zip is
            ' deleted first.
            If IO.File.Exists(zipFile) Then IO.File.Delete(zipFile)
            ' With includeBaseDirectory True, the folder's own name becomes the top entry; with
            ' False, its contents sit at the archive root.
            IO.Compression.ZipFile.CreateFromDirectory(folder, zipFile, CompressionLevel.Optimal, includeBaseDirectory)
            Return True
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>zipFile を folder に展開します。同じ名前のファイルは上書きします。</summary>
    Public Function Melt(ByVal zipFile As String, ByVal folder As String) As Boolean
        Try
            Using archive As ZipArchive = IO.Compression.ZipFile.OpenRead(zipFile)
                For Each entry As ZipArchiveEntry In archive.Entries
                    Dim target As String = IO.Path.Combine(folder, entry.FullName)
                    ' An entry with an empty Name is a directory entry whose FullName ends in a
                    ' separator, so only the folder is created.
                    If entry.Name = "" Then
                        IO.Directory.CreateDirectory(target)
                    Else
                        ' Parent folders are created for each file, so archives without directory
                        ' entries still extract.
                        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
                        entry.ExtractToFile(target, True)
                    End If
                Next
            End Using
            Return True
        Catch ex As Exception
            ' Any failure, even one partway through, returns False and leaves files already
            ' extracted in place.
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            Return False
        End Try
    End Function

End Class
