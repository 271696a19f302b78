' Converts an RTF string either into a Shift-JIS encoded .rtf file or into plain text. Each path
' uses a short-lived writer or control that is released in Finally.
Imports System
Imports System.Windows.Forms

Imports System.IO
Imports System.Text

''' <summary>
''' リッチテキストフォーマットの出力を行います。
''' </summary>
''' <remarks></remarks>
Public Class RichTextConverter

    ''' <summary>
    ''' リッチテキストフォーマットのデータをファイルに出力し、そのパスを返します。
    ''' </summary>
    ''' <param name="rtfData">リッチテキストデータ</param>
    ''' <remarks></remarks>
    Public Shared Function RTFtoFile(ByVal rtfData As String) As String

        ' Each call writes a new file named by a GUID inside the temp work folder, creating the
        ' folder first if it is missing. The file is not deleted here; its path is returned to the
        ' caller.
        Dim dataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Temp\Work\"
        If Not Directory.Exists(dataFolder) Then
            Directory.CreateDirectory(dataFolder)
        End If
        dataFolder = String.Concat(dataFolder, System.Guid.NewGuid().ToString(), ".rtf")

        Dim writer As StreamWriter = Nothing

        Try
            ' The RTF string is written as Shift-JIS text.
            writer = New StreamWriter(dataFolder, False, System.Text.Encoding.GetEncoding("SHIFT-JIS"))
            writer.Write(rtfData)

        Finally
            If Not writer Is Nothing Then
                writer.Close()
                writer = Nothing
            End If
        End Try

        Return dataFolder

    End Function

    ''' <summary>
    ''' リッチテキストからテキストを抽出します。
    ''' </summary>
    ''' <returns>抽出したテキスト</returns>
    ''' <remarks></remarks>
    Public Shared Function RTFtoText(ByVal rtfData As String) As String
        Dim textData As String = String.Empty

        Dim richTextBox As RichTextBox = Nothing

        Try

            ' A RichTextBox parses the RTF. Its Text uses LF line breaks, which are widened to
            ' CRLF. Invalid RTF makes the Rtf setter throw, and the box is still disposed.
            richTextBox = New RichTextBox()
            'リッチテキストフォーマットのクラスに設定（IMPORT形式に対応）
            richTextBox.Rtf = rtfData
            'Text化
            textData = richTextBox.Text.Replace(vbLf, ControlChars.CrLf)

        Finally
            If Not richTextBox Is Nothing Then
                richTextBox.Dispose()
                richTextBox = Nothing
            End If
        End Try

        Return textData
    End Function

End Class
