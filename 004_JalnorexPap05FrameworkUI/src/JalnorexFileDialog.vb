' Implements a file open/save dialog form that lets the user browse only inside the Personal (My
' Documents) folder tree and the localPC share tree. Load turns Filter into combo entries and
' picks the starting folder and file name. It then sets m_loadFlg and calls GetList, which fills
' lstFile; each list item's Tag is a two-element array of the kind ("File" or "Directory") and the
' full path. The click, double-click and context-menu handlers all read that Tag, and copy, move,
' rename and delete go through SHFILE to the shell's SHFileOperation. btnOk validates the entry,
' stores FileName and sets DialogResult.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.UnauthorizedAccessException
Imports System.IO
Imports System.Text.RegularExpressions

<Global.Jalnorex.Pap05.Framework.Library.Attribute.ClassVersion("2.70.2")> _
Public Class JalnorexFileDialog
	Inherits System.Windows.Forms.Form

#Region " SHFileOperationw宣言 "
	''' <summary>
	''' Shell file operation call; the structure is passed ByRef so the shell can write
	''' fAnyOperationsAborted back into it.
	''' </summary>
	<DllImport("shell32.dll", EntryPoint:="SHFileOperation", CharSet:=CharSet.Unicode)> _
	Friend Shared Function SHFileOperation(ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
	End Function

	<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
	Structure SHFILEOPSTRUCT
		Friend hwnd As IntPtr
		Friend wFunc As Integer
		<MarshalAs(UnmanagedType.LPWStr)> _
		Friend pFrom As String
		<MarshalAs(UnmanagedType.LPWStr)> _
		Friend pTo As String
		''' <summary>
		''' SHFILE never sets this field, so every operation runs with no flags.
		''' </summary>
		Friend fFlags As Short
		Friend fAnyOperationsAborted As Integer
		Friend hNameMappings As IntPtr
		<MarshalAs(UnmanagedType.LPWStr)> _
		Friend lpszProgressTitle As String
	End Structure

	Friend Const FO_DELETE As Integer = &H3%
	Friend Const FO_COPY As Integer = &H2%
	Friend Const FO_MOVE As Integer = &H1%
	Friend Const FO_RENAME As Integer = &H4%

	Friend Const FOF_ALLOWUNDO As Short = &H40S
	Friend Const FOF_NOCONFIRMATION As Short = &H10S
	Friend Const FOF_NOERRORUI As Short = &H400S
	Friend Const FOF_MULTIDESTFILES As Short = &H1S
#End Region

	''' <summary>
	''' Root of the first browsable tree; btnParent stops here, and GetList disables btnParent when
	''' this folder is shown.
	''' </summary>
	Dim myDocument As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
	''' <summary>
	''' Root of the second browsable tree; this folder itself is never listed by GetList, and
	''' getLocalDrive shows its drive-letter subfolders instead.
	''' </summary>
	Dim localPC As String = "\\tsclient"

#Region "クラス変数"
	Private m_FileName As String = String.Empty
	Private m_Filter As String = String.Empty
	Private m_InitialDirectory As String = String.Empty
	Private m_CheckFileExists As Boolean = True
	Private m_DefaultExt As String = String.Empty
	''' <summary>
	''' One-based like the standard file dialogs; zero or a value beyond the number of filters
	''' selects the first entry in Load.
	''' </summary>
	Private m_FilterIndex As Integer = 0

	''' <summary>
	''' Stays False until Load finishes, so GetList and the radio handlers do nothing while Load is
	''' still setting controls that raise their events.
	''' </summary>
	Private m_loadFlg As Boolean = False
	''' <summary>
	''' Tag array {kind, path} saved by copy or cut and consumed by paste; mnuPaste is enabled
	''' exactly while an entry is held.
	''' </summary>
	Private clipFileEntry() As String = Nothing
	Private isClipCopy As Boolean = False
	''' <summary>
	''' Item under the mouse when the context menu opened; copy, cut, delete and rename act on it
	''' rather than on the selection.
	''' </summary>
	Private clipItem As System.Windows.Forms.ListViewItem = Nothing
	''' <summary>
	''' When True, OK asks before replacing an existing file instead of requiring that the file
	''' exists.
	''' </summary>
	Protected isSaveDialog As Boolean = False
#End Region

#Region "型宣言"
	''' <summary>
	''' One filter entry: ToString returns Name so the combo shows the description, while Filter
	''' keeps the pattern text, which may hold several patterns separated by ";".
	''' </summary>
	Private Class myComboItem
		Private m_Name As String = String.Empty
		Private m_Filter As String = String.Empty

		Public Property Name() As String
			Get
				Return m_Name
			End Get
			Set(ByVal Value As String)
				m_Name = Value
			End Set
		End Property

		Public Property Filter() As String
			Get
				Return m_Filter
			End Get
			Set(ByVal Value As String)
				m_Filter = Value
			End Set
		End Property

		Public Overrides Function ToString() As String
			Return m_Name
		End Function

	End Class
#End Region

	' プロパティ(インターフェース系)
	Public Property FileName() As String
		Get
			Return m_FileName
		End Get
		Set(ByVal Value As String)
			m_FileName = Value
		End Set
	End Property

	Public Property Filter() As String
		Get
			Return m_Filter
		End Get
		Set(ByVal Value As String)
			m_Filter = Value
		End Set
	End Property

	Public Property InitialDirectory() As String
		Get
			Return m_InitialDirectory
		End Get
		Set(ByVal Value As String)
			m_InitialDirectory = Value
		End Set
	End Property

	''' <summary>
	''' Maps to the form caption.
	''' </summary>
	Public Property Title() As String
		Get
			Return Text
		End Get
		Set(ByVal Value As String)
			Text = Value
		End Set
	End Property

	Public Property CheckFileExists() As Boolean
		Get
			Return m_CheckFileExists
		End Get
		Set(ByVal Value As Boolean)
			m_CheckFileExists = Value
		End Set
	End Property

	Public Property DefaultExt() As String
		Get
			Return m_DefaultExt
		End Get
		Set(ByVal Value As String)
			m_DefaultExt = Value
		End Set
	End Property

	Public Property FilterIndex() As Integer
		Get
			Return m_FilterIndex
		End Get
		Set(ByVal Value As Integer)
			m_FilterIndex = Value
		End Set
	End Property

	Private Sub JalnorexFileDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim startIndex As Integer
		Dim filterArray() As String
		Dim i As Integer
		Dim item As myComboItem

		cboType.Items.Clear()

		' プロパティFilter設定解析
		If Filter <> String.Empty Then
			filterArray = Filter.Split("|")
			' 垂直バーの個数が奇数の場合エラー
			If (filterArray.Length Mod 2) = 1 Then
				' Parts must come in description/pattern pairs; "a|b|c" splits into three parts
				' and is rejected, while "Text (*.txt)|*.txt" gives two.
				Throw New ArgumentException("指定されたフィルタ文字列が無効です。フィルタ文字列は、フィルタの説明、その後に垂直バー (|) およびフィルタ パターンを指定しなければなりません。異なるフィルタ オプションの文字列も、垂直バーで区切らなければなりません。例 : テキスト ファイル (*.txt)|*.txt|すべてのファイル (*.*)|*.*")
			End If

			' コンボボックスに設定
			For i = 0 To filterArray.Length - 1
				item = New myComboItem
				item.Name = filterArray(i)
				' Takes the pattern half of the pair; together with the For step the loop advances
				' two parts per combo item.
				i = i + 1
				item.Filter = filterArray(i)

				cboType.Items.Add(item)
			Next i

			' 初期選択位置設定
			startIndex = FilterIndex - 1
			' Example: with two filters, FilterIndex 2 selects index 1, while FilterIndex 0 or 3
			' falls back to index 0.
			If startIndex < 0 OrElse cboType.Items.Count < FilterIndex Then
				cboType.SelectedIndex = 0
			Else
				cboType.SelectedIndex = startIndex
			End If
		End If

		' プロパティInitialDirectory設定解析
		txtFolder.Text = myDocument
		' InitialDirectory is used only when it exists and starts, case-insensitively, with one of
		' the two roots; otherwise the dialog opens in myDocument.
		If (InitialDirectory.ToLower.StartsWith(localPC.ToLower) Or InitialDirectory.ToLower.StartsWith(myDocument.ToLower)) AndAlso Directory.Exists(InitialDirectory) Then
			txtFolder.Text = InitialDirectory
		End If

		' プロパティFileName設定解析
		If FileName <> String.Empty Then
			Dim dir As String = Path.GetDirectoryName(FileName)
			Dim file As String = Path.GetFileName(FileName)
			' The directory part of FileName overrides InitialDirectory under the same root rule,
			' but the file part is always copied to txtFile even when the directory is rejected.
			If dir <> String.Empty AndAlso (dir.ToLower.StartsWith(localPC.ToLower) Or dir.ToLower.StartsWith(myDocument.ToLower)) AndAlso Directory.Exists(dir) Then
				txtFolder.Text = dir
			End If
			txtFile.Text = file
		End If

		' The radio button follows the chosen folder; its CheckedChanged handler returns at once
		' because m_loadFlg is still False.
		If txtFolder.Text.ToLower.StartsWith(localPC.ToLower) Then
			rdoLocalDrive.Checked = True
		Else
			rdoMyDocument.Checked = True
		End If

		' ローカルドライブが見えない場合はローカルドライブのラジオボタン押せないようにする。
		If Not hasLocalDrive() Then
			rdoLocalDrive.Enabled = False
		End If

		' Must be set before GetList, which otherwise exits without listing anything.
		m_loadFlg = True
		GetList()
		txtFile.Select()
	End Sub

	'---------------------------------------------------------------------------
	Private Sub txtFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFolder.TextChanged
		ToolTip1.SetToolTip(txtFolder, txtFolder.Text)
	End Sub

#Region "ボタン系"
	''' <summary>
	''' Checks run in order: empty name, the bare localPC root, forbidden characters, length,
	''' default extension, then existence.
	''' </summary>
	Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
		Dim filePath As String = String.Empty
		' 入力チェック
		If txtFile.Text = String.Empty Then
			message("ファイル名を入力してください。")
			Exit Sub
		End If
		If txtFolder.Text.ToLower = localPC.ToLower Then
			message("このフォルダは指定できません。")
			Exit Sub
		End If

		If Regex.IsMatch(txtFile.Text, "[\\/:*?""<>\|]") Then
			message("ファイル名には次の文字は使用できません。" & vbCrLf & "\/:*?""<>|")
			Exit Sub
		End If

		filePath = String.Empty
		filePath = IO.Path.Combine(txtFolder.Text, txtFile.Text)
		' The limit is applied to the combined path before the default extension is appended.
		If filePath.Length > 256 Then
			message(filePath + vbCrLf + "パスが長すぎます。")
			Exit Sub
		End If
		' Example: "report" with DefaultExt "txt" or ".txt" becomes "report.txt"; a name that
		' already has an extension is left as it is.
		If IO.Path.GetExtension(filePath) = String.Empty AndAlso DefaultExt <> String.Empty Then
			If DefaultExt.StartsWith(".") Then
				filePath = filePath & DefaultExt
			Else
				filePath = filePath & "." & DefaultExt
			End If
		End If
		' A missing file is refused only when CheckFileExists is True; an existing file asks for
		' replacement only in save mode.
		If Not File.Exists(filePath) Then
			If CheckFileExists Then
				message(filePath & "は存在しません。" & vbCrLf & "正しいファイル名が指定されているかどうかを確認してください。")
				Exit Sub
			End If
		ElseIf isSaveDialog Then
			If message(filePath & "は既に存在します。" & vbCrLf & "置き換えますか？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				Exit Sub
			End If
		End If

		FileName = filePath

		' Setting DialogResult closes the form when it is shown modally.
		Me.DialogResult = DialogResult.OK
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.DialogResult = DialogResult.Cancel
	End Sub
#End Region

#Region "リストビュークリック・ダブルクリックイベント"
	Private Sub lstFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFile.Click
		Dim itemPoint As System.Drawing.Point
		Dim item As System.Windows.Forms.ListViewItem
		Dim clickFileEntry As String()

		' Click carries no coordinates, so the item is hit-tested at the current mouse position; a
		' click on empty space does nothing.
		itemPoint = lstFile.PointToClient(Control.MousePosition)
		item = lstFile.GetItemAt(itemPoint.X, itemPoint.Y)
		If item Is Nothing Then Return
		clickFileEntry = CType(item.Tag, String())

		' Only file entries fill txtFile; single clicks on folders and drives are ignored.
		If clickFileEntry(0) = "File" Then
			txtFile.Text = System.IO.Path.GetFileName(clickFileEntry(1))
		End If
	End Sub

	Private Sub lstFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFile.DoubleClick
		Dim itemPoint As System.Drawing.Point
		Dim item As System.Windows.Forms.ListViewItem
		Dim clickFileEntry As String()

		itemPoint = lstFile.PointToClient(Control.MousePosition)
		item = lstFile.GetItemAt(itemPoint.X, itemPoint.Y)
		If item Is Nothing Then Return
		clickFileEntry = CType(item.Tag, String())

		Select Case clickFileEntry(0)
			Case "Directory"
				' Drive entries from getLocalDrive are also tagged "Directory", so double-clicking
				' one opens that drive.
				txtFolder.Text = clickFileEntry(1)
				GetList()
			Case "File"
				' Runs the same validation as pressing OK.
				btnOk.PerformClick()
		End Select
	End Sub
#End Region

	Private Sub btnParent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnParent.Click
		' Neither root can be left upward.
		If txtFolder.Text.ToLower = localPC.ToLower Then
			Exit Sub
		ElseIf txtFolder.Text.ToLower = myDocument.ToLower Then
			Exit Sub
		End If

		Dim parentFolder As DirectoryInfo = New DirectoryInfo(txtFolder.Text)
		Try
			' Parent is Nothing at a share root; the resulting exception is caught, so going up
			' from localPC\C lands on localPC and shows the drive list.
			Dim path As String = parentFolder.Parent.FullName
			txtFolder.Text = path
		Catch ex As Exception
			If txtFolder.Text.ToLower.StartsWith(localPC.ToLower) Then
				txtFolder.Text = localPC
			Else
				txtFolder.Text = myDocument
			End If
		End Try

		If txtFolder.Text.ToLower = localPC.ToLower Then
			getLocalDrive()
		Else
			GetList()
		End If
	End Sub

	Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
		newFolder()
	End Sub

	''' <summary>
	''' CheckedChanged fires on both the unchecked and the checked button; only the newly checked
	''' one switches folders.
	''' </summary>
	Private Sub rdoMyDocument_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoMyDocument.CheckedChanged
		If Not m_loadFlg Then
			Exit Sub
		End If
		If Not rdoMyDocument.Checked Then
			Exit Sub
		End If

		txtFolder.Text = myDocument
		GetList()
	End Sub

	Private Sub rdoLocalDrive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoLocalDrive.CheckedChanged
		If Not m_loadFlg Then
			Exit Sub
		End If
		If Not rdoLocalDrive.Checked Then
			Exit Sub
		End If

		txtFolder.Text = localPC
		getLocalDrive()
	End Sub

	Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
		' Re-lists with the new filter; during Load the early SelectedIndex change is ignored by
		' GetList's m_loadFlg check.
		GetList()
	End Sub

	Private Sub FileSystemWatcher1_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
		' Each watcher event rebuilds the whole list for the folder GetList assigned to the
		' watcher.
		GetList()
	End Sub

	Private Sub FileSystemWatcher1_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Created
		GetList()
	End Sub

	Private Sub FileSystemWatcher1_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Deleted
		GetList()
	End Sub

	Private Sub FileSystemWatcher1_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FileSystemWatcher1.Renamed
		GetList()
	End Sub

	Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
		' At the localPC root the list holds drive entries, so all edit commands, including paste,
		' are disabled.
		If txtFolder.Text.ToLower = localPC.ToLower Then
			mnuCopy.Enabled = False
			mnuCut.Enabled = False
			mnuDelete.Enabled = False
			mnuNameChange.Enabled = False
			mnuPaste.Enabled = False
			Exit Sub
		End If

		Dim itemPoint As System.Drawing.Point
		itemPoint = lstFile.PointToClient(Control.MousePosition)
		' Captured here so the menu commands act on the item the menu was opened over.
		clipItem = lstFile.GetItemAt(itemPoint.X, itemPoint.Y)

		If clipItem Is Nothing Then
			mnuCopy.Enabled = False
			mnuCut.Enabled = False
			mnuDelete.Enabled = False
			mnuNameChange.Enabled = False
		Else
			' mnuPaste is left as copy, cut or paste last set it.
			mnuCopy.Enabled = True
			mnuCut.Enabled = True
			mnuDelete.Enabled = True
			mnuNameChange.Enabled = True
		End If
	End Sub

	Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
		If clipItem Is Nothing Then
			Exit Sub
		End If

		clipFileEntry = CType(clipItem.Tag, String())
		mnuPaste.Enabled = True
		' Nothing is copied yet; the file action happens on paste, with isClipCopy choosing copy
		' or move.
		isClipCopy = True
	End Sub

	Private Sub mnuCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCut.Click
		If clipItem Is Nothing Then
			Exit Sub
		End If

		clipFileEntry = CType(clipItem.Tag, String())
		mnuPaste.Enabled = True
		isClipCopy = False
	End Sub

	Private Sub mnuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
		Dim namePart As String = Path.GetFileName(clipFileEntry(1))
		' The target keeps the source name inside the folder currently shown.
		Dim destName As String = IO.Path.Combine(txtFolder.Text, namePart)
		Dim number As Integer

		If isClipCopy Then
			Try
				Select Case clipFileEntry(0)
					Case "File"
						If Not File.Exists(clipFileEntry(1)) Then
							message("コピー元のファイルが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
							Exit Sub
						End If

						number = 0
						' For a copy into a folder that already holds the name, a numbered prefix
						' is tried with 1, 2 and so on until the name is unused.
						Do While System.IO.File.Exists(destName)
							number = number + 1
							destName = System.IO.Path.Combine(txtFolder.Text, "コピー (" & number & ") ～ " & namePart)
						Loop
					Case "Directory"
						If Not Directory.Exists(clipFileEntry(1)) Then
							message("コピー元のフォルダが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
							Exit Sub
						End If

						number = 0
						Do While System.IO.Directory.Exists(destName)
							number = number + 1
							destName = System.IO.Path.Combine(txtFolder.Text, "コピー (" & number & ") ～ " & namePart)
						Loop

				End Select
				If destName.Length > 256 Then
					message(destName + vbCrLf + "パスが長すぎます。")
					Exit Sub
				End If
				shCopy(clipFileEntry(1), destName)
			Catch ex As Exception
				message("コピーできませんでした。")
			End Try
		Else
			Try
				Select Case clipFileEntry(0)
					Case "File"
						If Not File.Exists(clipFileEntry(1)) Then
							message("貼り付け元のファイルが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
							Exit Sub
						End If
					Case "Directory"
						If Not Directory.Exists(clipFileEntry(1)) Then
							message("貼り付け元のフォルダが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
							Exit Sub
						End If
				End Select
				' Moving an item onto its own path, compared case-insensitively, is a no-op.
				If clipFileEntry(1).ToLower = destName.ToLower Then
					Exit Sub
				End If
				If destName.Length > 256 Then
					message(destName + vbCrLf + "パスが長すぎます。")
					Exit Sub
				End If
				shMove(clipFileEntry(1), destName)
			Catch ex As Exception
				message("移動できませんでした。")
			End Try
		End If

		' Reached after a successful or failed operation but not after an early Exit Sub, so a
		' paste rejected by validation keeps the clipboard entry.
		clipFileEntry = Nothing
		mnuPaste.Enabled = False
	End Sub

	Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
		Try
			' This local array hides the clipboard field, so deleting leaves any pending copy or
			' cut untouched.
			Dim clipFileEntry() As String
			If clipItem Is Nothing Then
				Exit Sub
			End If

			clipFileEntry = CType(clipItem.Tag, String())

			Select Case clipFileEntry(0)
				Case "File"
					If Not File.Exists(clipFileEntry(1)) Then
						message("削除対象のファイルが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
						Exit Sub
					End If
				Case "Directory"
					If Not Directory.Exists(clipFileEntry(1)) Then
						message("削除対象のフォルダが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
						Exit Sub
					End If
			End Select

			shDelete(clipFileEntry(1))
		Catch ex As Exception
			message("削除できませんでした。")
		End Try
	End Sub

	Private Sub mnuNameChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNameChange.Click
		Try
			Dim newName, newNamePart As String
			Dim clipFileEntry() As String
			If clipItem Is Nothing Then
				Exit Sub
			End If

			clipFileEntry = CType(clipItem.Tag, String())

			newNamePart = Path.GetFileName(clipFileEntry(1))
			' Asks again until the name has no forbidden characters; an empty answer, including
			' Cancel, ends without renaming.
			Do
				newNamePart = InputBox("新しい名前を入力してください。", "名前の変更", newNamePart)
				If newNamePart = String.Empty Then
					Exit Sub
				End If

				If Not Regex.IsMatch(newNamePart, "[\\/:*?""<>\|]") Then
					Exit Do
				Else
					message("フォルダ名には次の文字は使用できません。" & vbCrLf & "\/:*?""<>|")
				End If
			Loop

			' The new name stays in the source item's own directory.
			newName = IO.Path.Combine(Path.GetDirectoryName(clipFileEntry(1)), newNamePart)

			Select Case clipFileEntry(0)
				Case "File"
					If Not File.Exists(clipFileEntry(1)) Then
						message("変更対象のファイルが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
						Exit Sub
					End If
				Case "Directory"
					If Not Directory.Exists(clipFileEntry(1)) Then
						message("変更対象のフォルダが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
						Exit Sub
					End If
			End Select

			' A name that differs only in letter case counts as unchanged and is skipped.
			If clipFileEntry(1).ToLower = newName.ToLower Then
				Exit Sub
			End If
			If newName.Length > 256 Then
				message(newName + vbCrLf + "パスが長すぎます。")
				Exit Sub
			End If
			shRename(clipFileEntry(1), newName)
		Catch ex As Exception
			message("名前の変更ができませんでした。")
		End Try
	End Sub

	Private Sub mnuNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewFolder.Click
		newFolder()
	End Sub

	''' <summary>
	''' Rebuilds lstFile for txtFolder: folders first, then files that match the selected filter,
	''' sorted by path, and points the watcher at the folder.
	''' </summary>
	Private Sub GetList()
		Dim extensionsArray() As String
		Dim extensionsDataTable As System.Data.DataTable
		Dim row As System.Data.DataRow
		Dim fileinfolist() As System.Data.DataRow = Nothing

		Try
			If Not m_loadFlg Then
				Exit Sub
			End If

			' ローカルドライブは例外
			If txtFolder.Text.ToLower = localPC.ToLower Then
				Exit Sub
			End If

			If Not Directory.Exists(txtFolder.Text) Then
				message("フォルダが存在しません。" & vbCrLf & "削除されたか名称が変更された可能性があります。")
				Exit Sub
			End If

			' リストビューのクリア
			lstFile.Items.Clear()

			' 現在フォルダに存在するすべてのディレクトリの一覧表示
			Dim dinfo As DirectoryInfo = New DirectoryInfo(txtFolder.Text)
			For Each ddirinfo As DirectoryInfo In dinfo.GetDirectories()
				Dim listitem As System.Windows.Forms.ListViewItem
				Dim listinfo() As String
				Try
					' Probes access; folders that throw UnauthorizedAccessException are left out
					' of the list.
					ddirinfo.GetFiles()
					' Image index 0 marks folders, 1 files and 2 drives.
					listitem = lstFile.Items.Add(ddirinfo.Name, 0)
					listinfo = New String() {"Directory", ddirinfo.FullName}
					listitem.Tag = listinfo
					listitem.SubItems.Add("")
					listitem.SubItems.Add("ファイル フォルダ")
					listitem.SubItems.Add(ddirinfo.LastWriteTime.ToString("yyyy/MM/dd HH:mm tt"))
				Catch ex As UnauthorizedAccessException
				End Try
			Next

			' 一覧表示するファイルをフィルタ処理
			Dim extensions As String = String.Empty
			If cboType.Items.Count <> 0 Then
				extensions = CType(cboType.SelectedItem, myComboItem).Filter
			End If

			' 拡張子がないor「|」のみの場合全件表示
			If extensions = String.Empty Then
				extensions = "*.*"
			End If

			' 表示対象の拡張子をデータテーブル化
			extensionsArray = extensions.Split(";")
			extensionsDataTable = New System.Data.DataTable()
			extensionsDataTable.Columns.Add("fullname", GetType(String))
			' The unique column removes duplicates: a file that matches two patterns, as with
			' "*.*;*.txt", makes Rows.Add throw, and that exception is swallowed.
			extensionsDataTable.Columns("fullname").Unique = True

			' 一覧表示するファイルをデータテーブル化
			For Each extensions In extensionsArray
				For Each ffileinfo As FileInfo In dinfo.GetFiles(extensions)
					row = extensionsDataTable.NewRow()
					row("fullname") = ffileinfo.FullName
					Try
						extensionsDataTable.Rows.Add(row)
					Catch ex As Exception
					End Try
				Next
			Next

			' 並び替え
			fileinfolist = extensionsDataTable.Select("", "fullname")

			' 一覧表示
			For Each fileRow As System.Data.DataRow In fileinfolist
				Dim fileinfo2 As New System.IO.FileInfo(CStr(fileRow("fullname")))
				Dim listitem2 As System.Windows.Forms.ListViewItem
				Dim listinfo2() As String
				listitem2 = lstFile.Items.Add(fileinfo2.Name, 1)
				listinfo2 = New String() {"File", fileinfo2.FullName}
				listitem2.Tag = listinfo2
				listitem2.SubItems.Add(getFileSize(fileinfo2))
				listitem2.SubItems.Add(fileinfo2.Extension & " ファイル")
				listitem2.SubItems.Add(fileinfo2.LastWriteTime.ToString("yyyy/MM/dd HH:mm tt"))
			Next
			' Keeps the watcher handlers tied to the folder now shown.
			FileSystemWatcher1.Path = txtFolder.Text

			If txtFolder.Text.ToLower = myDocument.ToLower Then
				btnParent.Enabled = False
			Else
				btnParent.Enabled = True
			End If

			' Re-enabled here because getLocalDrive disables them.
			btnNew.Enabled = True
			mnuNewFolder.Enabled = True

		Catch exc As Exception
			' The full exception text is shown to the user.
			message("ファイル・フォルダの一覧取得に失敗しました。" & vbCrLf & exc.ToString)
		End Try
	End Sub

	''' <summary>
	''' ファイルのサイズを取得する
	''' </summary>
	''' <param name="fileInfo">対象ファイルオブジェクト</param>
	''' <returns>ファイルのサイズ</returns>
	''' <remarks>
	''' ローカルドライブのファイルサイズを取得する場合はファイルオブジェクトに要素が入り、低速に動作するため使用不可。
	''' (ローカルドライブの探索(DirectoryInfo.GetFiles()）は高速に動作)
	''' </remarks>
	Private Function getFileSize(ByVal fileInfo As FileInfo) As String
		Dim fileSize As Decimal = 0
		Dim ret As String
		If fileInfo.Length > 0 Then
			' Uses 1000 bytes per KB. Decimal Math.Round rounds halves to even: 1500 bytes gives 2
			' KB, 2500 gives 2 KB, and 500 gives 0, which is raised to 1 KB. Only a zero-length
			' file shows 0 KB.
			fileSize = CDec(fileInfo.Length / 1000)
			fileSize = Math.Round(fileSize)
			fileSize = Math.Max(1, fileSize)
		End If
		' Example: 1234567 is shown as "1,234,567".
		ret = Convert.ToInt32(fileSize).ToString("###,###,##0")

		Return ret & " KB"
	End Function

	Private Function hasLocalDrive() As Boolean
		Dim drivePath As String
		Dim hasLocal As Boolean = False
		Dim driveArray As String() = New String() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
		' Stops at the first drive letter found under localPC.
		For param As Integer = 0 To driveArray.Length - 1
			drivePath = localPC & "\" & driveArray(param)
			If Directory.Exists(drivePath) Then
				hasLocal = True
				Exit For
			End If
		Next

		Return hasLocal
	End Function

	Private Sub getLocalDrive()
		Dim driveArray As String()
		Dim drivePath As String
		lstFile.Items.Clear()
		driveArray = New String() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
		For param As Integer = 0 To driveArray.Length - 1
			drivePath = localPC & "\" & driveArray(param)
			If Directory.Exists(drivePath) Then
				' 一覧表示
				Dim listitem As System.Windows.Forms.ListViewItem
				Dim listinfo() As String
				' Every existing letter from A to Z becomes an entry tagged "Directory", so
				' double-clicking it goes through the normal navigation.
				listitem = lstFile.Items.Add(drivePath, 2)
				listitem.BackColor = System.Drawing.Color.FromArgb(245, 245, 245)
				listitem.UseItemStyleForSubItems = False
				listinfo = New String() {"Directory", drivePath}
				listitem.Tag = listinfo
				listitem.SubItems.Add("")
				listitem.SubItems.Add("ローカルＰＣのドライブ")
				listitem.SubItems.Add("")
			End If
		Next
		' Going up and creating folders are disabled because this view is a root.
		btnParent.Enabled = False
		btnNew.Enabled = False
		mnuNewFolder.Enabled = False
	End Sub

	Private Sub newFolder()
		Dim newName As String = String.Empty
		Dim destName As String = String.Empty
		Try
			Do
				' The previous entry is offered again, and the prompt repeats on forbidden
				' characters or an existing folder name.
				newName = InputBox("フォルダ名を入力してください。", "新しいフォルダの作成", newName)
				If newName = String.Empty Then
					Exit Sub
				End If
				If Regex.IsMatch(newName, "[\\/:*?""<>\|]") Then
					message("フォルダ名には次の文字は使用できません。" & vbCrLf & "\/:*?""<>|")
				Else
					destName = IO.Path.Combine(txtFolder.Text, newName)
					If Not System.IO.Directory.Exists(destName) Then
						Exit Do
					Else
						message("同じ名前のフォルダが存在します。")
					End If
				End If
			Loop

			If destName.Length > 256 Then
				message(destName + vbCrLf + "パスが長すぎます。")
				Exit Sub
			End If
			System.IO.Directory.CreateDirectory(destName)
			' The list is refreshed directly only under localPC; other folders change through the
			' watcher events.
			If txtFolder.Text.ToLower.StartsWith(localPC.ToLower) Then
				GetList()
			End If
		Catch ex As Exception
			message("新しいフォルダが作成できませんでした。")
		End Try
	End Sub

	Private Sub shCopy(ByVal sourceName As String, ByVal destName As String)
		SHFILE(sourceName, destName, Me.FO_COPY)
	End Sub

	Private Sub shMove(ByVal sourceName As String, ByVal destName As String)
		SHFILE(sourceName, destName, Me.FO_MOVE)
	End Sub

	Private Sub shRename(ByVal sourceName As String, ByVal destName As String)
		SHFILE(sourceName, destName, Me.FO_RENAME)
	End Sub

	Private Sub shDelete(ByVal sourceName As String)
		SHFILE(sourceName, Nothing, Me.FO_DELETE)
	End Sub

	''' <summary>
	''' The shell's return code goes into ret and is not checked, so a failed shell operation shows
	''' no message. With hwnd zero and no flags set, any prompts come from the shell itself.
	''' </summary>
	Private Sub SHFILE(ByVal sourceName As String, ByVal destName As String, ByVal wFunc As Integer)
		Dim ret As Integer = -1
		Dim shStruct As SHFILEOPSTRUCT = New SHFILEOPSTRUCT()
		shStruct.hwnd = IntPtr.Zero
		shStruct.wFunc = wFunc
		shStruct.pFrom = sourceName & ControlChars.NullChar
		' For a delete, destName is Nothing and pTo becomes just the null character.
		shStruct.pTo = destName & ControlChars.NullChar
		shStruct.fAnyOperationsAborted = 0
		shStruct.hNameMappings = IntPtr.Zero
		shStruct.lpszProgressTitle = Nothing
		ret = SHFileOperation(shStruct)
		If txtFolder.Text.ToLower.StartsWith(localPC.ToLower) Then
			GetList()
		End If
	End Sub

	''' <summary>
	''' Every dialog message uses this fixed caption; the result is read only by the overwrite
	''' confirmation in btnOk.
	''' </summary>
	Private Function message(ByVal msg As String, Optional ByVal msgboxstyle As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
		Return MsgBox(msg, msgboxstyle, "ファイルダイアログ")
	End Function

End Class
