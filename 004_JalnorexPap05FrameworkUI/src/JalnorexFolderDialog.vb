' Lets the user pick a folder from a tree that shows either the user's Personal folder or the
' drives under the "\\tsclient\" prefix, and also copy, cut and paste, delete, rename and create
' folders in it. Load works out the start folder and builds the root nodes with SetRootNode. It
' then walks down to the start folder with OpenNode, which calls SetFolderTree for each ancestor,
' so child nodes are filled only on demand. Every node keeps its full path in Key and its parent
' path in Tag, and all methods find nodes by path through GetNodeByKey. Copy, cut and paste,
' delete and rename go through SHFILE, which calls the shell's SHFileOperation and, only on
' success, patches the tree through UpdateFolderTree; new folders are created directly and patched
' the same way.
Option Strict On
Option Explicit On

Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports System.Runtime.InteropServices

Public Class JalnorexFolderDialog

    '***********************
    '*********その他*********
    Friend Const FO_DELETE       As Integer       = &H3
    ''' <summary>
    ''' wFunc codes passed to SHFileOperation; SHFILE also compares against them to choose how the
    ''' tree is patched afterwards.
    ''' </summary>
    Friend Const FO_COPY         As Integer       = &H2
    Friend Const FO_MOVE         As Integer       = &H1
    Friend Const FO_RENAME       As Integer       = &H4
    
    Friend Const FOF_ALLOWUNDO         As Short       = &H40       '// Preserve undo information, if possible.
    Friend Const FOF_NOCONFIRMATION    As Short       = &H10       '// Don't ask the user.
    Friend Const FOF_NOERRORUI         As Short       = &H400      '// Don't ask the user.
    Friend Const FOF_MULTIDESTFILES    As Short       = &H1        '// The lpszDestFile member contains multiple destinations, one for each file in the pFrom member.

    ''' <summary>
    ''' Prefix that marks a path as belonging to the local-drive view; Load and OpenNode compare
    ''' against it without regard to case, and drive roots are built as this prefix plus one letter,
    ''' e.g. "\\tsclient\C".
    ''' </summary>
    Private localPC As String = "\\tsclient\"   '\\本体マシン名\のこと
    ''' <summary>
    ''' Folder to open in the My Document view; set from the export folder or the start path, and
    ''' swapped with the tree's active node key whenever the radio buttons change.
    ''' </summary>
    Private pathServerMyDocument As String = String.Empty
    ''' <summary>
    ''' Root node of the My Document view (the user's Personal folder); OpenNode ignores targets
    ''' outside it while that view is shown.
    ''' </summary>
    Private pathServerRoot As String = String.Empty
    ''' <summary>
    ''' Last folder visited in the local-drive view, or empty when there is none to return to.
    ''' </summary>
    Private pathLocalDrive As String = String.Empty
    ''' <summary>
    ''' Stays False until Load has read the start path; the radio handlers, SetFolderTree and
    ''' UpdateFolderTree return at once while it is False, so checking a radio button during Load
    ''' does not rebuild the tree.
    ''' </summary>
    Private m_loadFlg As Boolean = False

    ''' <summary>
    ''' True after Copy and False after Cut; it decides which branch Paste takes.
    ''' </summary>
    Private isClipCopy As Boolean = False
    ''' <summary>
    ''' Full path of the folder last copied or cut. Delete and rename keep their target in a local
    ''' of the same name, so a pending copy or cut source is kept.
    ''' </summary>
    Private clipFileEntry As String = Nothing

#Region "SHFILEOPSTRUCT"
    ''' <summary>
    ''' Sequential Unicode layout keeps the field order of the native shell structure, which is
    ''' passed by reference; the string fields marshal as wide-character pointers.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure SHFILEOPSTRUCT
        Friend hwnd As IntPtr
        Friend wFunc As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Friend pFrom As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Friend pTo As String
        Friend fFlags As Short
        Friend fAnyOperationsAborted As Integer
        Friend hNameMappings As IntPtr
        <MarshalAs(UnmanagedType.LPWStr)> _
        Friend lpszProgressTitle As String
    End Structure

    ''' <summary>
    ''' Returns zero on success; SHFILE treats any other result, or a set abort flag, as failure.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="SHFileOperation", CharSet:=CharSet.Unicode)> _
    Friend Shared Function SHFileOperation (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    End Function
    
#End Region

    '==============================================================================
    ' プロパティ
    '==============================================================================
    Public Property UserContext() As UserContextData
    ''' <summary>
    ''' Start folder on entry and, after OK, the folder the user chose; an empty or missing path
    ''' makes Load fall back to the export folder.
    ''' </summary>
    Public Property DirectoryPath() As String = String.Empty

    '==============================================================================
    ' コンストラクタ
    '==============================================================================
    Private Sub New()
        ' Only the designer setup runs here; both public constructors chain into it before storing
        ' their arguments.
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' No start folder is given, so Load opens the user's export folder.
    ''' </summary>
    Public Sub New(userContext As UserContextData)
        Me.New(userContext, String.Empty)
    End Sub

    Public Sub New(userContext As UserContextData, directoryPath As String)
        Me.New()

        Me.UserContext = userContext
        Me.DirectoryPath = directoryPath
    End Sub

    ''' <summary>
    ''' One-shot timer that delays hooking up the BeforeExpand handler.
    ''' </summary>
    Private WithEvents timer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Node under the last right click; Popup uses it to decide which menu items are enabled.
    ''' </summary>
    Private rightClickNode As Infragistics.Win.UltraWinTree.UltraTreeNode
    Private Sub JalnorexFolderDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.treFolderList.ContextMenu = Me.ContextMenu1
        ' The Personal folder is the single root of the My Document view.
        Me.pathServerRoot = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        ' With a user context, the start folder is the "ExportFolderPath" setting combined with
        ' KomonsakiID; a missing folder is created, and a failure to create it is ignored so the
        ' dialog still opens.
        If Me.UserContext IsNot Nothing Then
            ' ユーザーフォルダを用意する
            Me.pathServerMyDocument = IO.Path.Combine(( _
                (New FwkFolderSettingLogicGW()).GetFolderPath(Me.UserContext, "ExportFolderPath")) _
                , UserContext.Komonsaki.KomonsakiID)
            If Not IO.Directory.Exists(Me.pathServerMyDocument) Then
                Try
                    IO.Directory.CreateDirectory(Me.pathServerMyDocument)
                Catch ex As Exception
                End Try
            End If
        End If

        ' When no drive answers under the prefix, the local view can never be chosen.
        If Not Me.hasLocalDrive() Then
            '接続されているドライブがない場合、ラジオボタンを無効にする。
            Me.rdoLocalDrive.Enabled = False
        End If

        ' True means the dialog starts in the local-drive view.
        Dim folderData As Boolean = False
        If System.IO.Directory.Exists(Me.DirectoryPath) Then
            Try
                ' The trailing separator is trimmed so that "\\tsclient\C\Work\" and
                ' "\\tsclient\C\Work" give the same key, because node keys carry no trailing
                ' separator.
                Dim initPath As String = System.IO.Path.GetFullPath(Me.DirectoryPath.Trim.TrimEnd(System.IO.Path.DirectorySeparatorChar))
                ' The prefix test alone chooses the view; any other existing path replaces the
                ' export folder as the My Document start folder.
                If initPath.ToLower.StartsWith(Me.localPC.ToLower) Then
                    Me.pathLocalDrive = initPath
                    folderData = True
                Else
                    Me.pathServerMyDocument = initPath
                    folderData = False
                End If

                ' A local start path falls back to the My Document view when no local drive is
                ' reachable; folderData is reset so that the root nodes match the checked radio
                ' button.
                If folderData AndAlso Me.rdoLocalDrive.Enabled Then
                    Me.rdoLocalDrive.Checked = True
                Else
                    Me.rdoMyDocument.Checked = True
                    folderData = False
                End If
            Catch ex As Exception
                'デコードできないパスだった
            End Try
        End If

        ' Set before SetRootNode and OpenNode, because SetFolderTree does nothing while the flag
        ' is False; the radio checks above ran while it was False, so their handlers did nothing.
        Me.m_loadFlg = True

        Me.SetRootNode(folderData)
        Me.OpenNode(If(folderData, Me.pathLocalDrive, Me.pathServerMyDocument))
        ' Seeds the right-click node so that Popup has a node before the first right click.
        rightClickNode = Me.treFolderList.ActiveNode

        '１秒後テレコメ防止開始
        timer = New System.Windows.Forms.Timer
        ' The BeforeExpand handler is attached only after one second, so the expansions done while
        ' Load builds and opens the tree do not trigger it.
        timer.Interval = 1000
        timer.Start()

    End Sub

    ''' <summary>
    ''' Runs once: the handler is attached, then the timer is stopped and disposed.
    ''' </summary>
    Private Sub timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer.Tick
        AddHandler treFolderList.BeforeExpand, AddressOf treFolderList_BeforeExpand
        timer.Stop()
        timer.Dispose()
    End Sub

    ''' <summary>
    ''' Before returning the active node's path, OK checks that the folder still exists and can be
    ''' listed.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Me.treFolderList.ActiveNode Is Nothing Then
            '選択されていない場合
            Me.message("フォルダを選択してください。")
            Exit Sub
        End If

        ' The node key is the folder's full path.
        Dim Path = Me.treFolderList.ActiveNode.Key

        If Not System.IO.Directory.Exists(Path) Then
            message("選択されたフォルダが存在しません。" & Chr(13) & Chr(10) & _
                    "削除されたか名称が変更された可能性があります。")
            Exit Sub
        End If

        ' GetFiles is only a read probe; an access-denied error becomes a message, and any other
        ' exception is not caught here.
        Try
            '読み取りトライ
            System.IO.Directory.GetFiles(Path)
        Catch ex As System.UnauthorizedAccessException
            Me.message(String.Format("'{0}'へのアクセスが拒否されました。" & Chr(13) & Chr(10) & _
                    "アクセス可能なフォルダを選択してください。", Path))
            Exit Sub
        End Try

        ' Setting DialogResult closes the modal form, and the caller then reads DirectoryPath.
        Me.DirectoryPath = Path
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Me.newFolder()
    End Sub

    ''' <summary>
    ''' Before the switch, the tree still shows the local view, so the active key is saved as
    ''' pathLocalDrive and switching back returns there.
    ''' </summary>
    Private Sub rdoMyDocument_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoMyDocument.CheckedChanged
        If Not Me.m_loadFlg Then
            ' ロード中はスルー
            Exit Sub
        End If
        If Not Me.rdoMyDocument.Checked Then
            Exit Sub
        End If

        If Me.treFolderList.ActiveNode IsNot Nothing Then
            Me.pathLocalDrive = Me.treFolderList.ActiveNode.Key
        End If

        Me.SetRootNode(False)
        ' An unreadable remembered folder falls back to the Personal root; an empty one makes
        ' OpenNode return, because Directory.Exists is False for it.
        If Me.pathServerMyDocument <> String.Empty Then
            Try
                System.IO.Directory.GetFiles(Me.pathServerMyDocument)
            Catch ex As Exception
                Me.pathServerMyDocument = Me.pathServerRoot
            End Try
        End If
        Me.OpenNode(Me.pathServerMyDocument)
        Me.ActiveControl = Me.treFolderList
    End Sub

    ''' <summary>
    ''' Mirror of the My Document handler, except that an unreadable remembered local folder is
    ''' cleared instead of being replaced.
    ''' </summary>
    Private Sub rdoLocalDrive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoLocalDrive.CheckedChanged
        If Not Me.m_loadFlg Then
            ' ロード中はスルー
            Exit Sub
        End If
        If Not Me.rdoLocalDrive.Checked Then
            Exit Sub
        End If

        If Me.treFolderList.ActiveNode IsNot Nothing Then
            Me.pathServerMyDocument = Me.treFolderList.ActiveNode.Key
        End If

        Me.SetRootNode(True)
        If Me.pathLocalDrive <> String.Empty Then
            Try
                System.IO.Directory.GetFiles(Me.pathLocalDrive)
            Catch ex As Exception
                Me.pathLocalDrive = String.Empty
            End Try
        End If
        Me.OpenNode(Me.pathLocalDrive)

        ' With no folder to return to, the first drive node becomes active, so that OK and the
        ' menu have a target.
        If Me.pathLocalDrive = String.Empty Then
            Me.treFolderList.TopNode.Selected = True
            Me.treFolderList.ActiveNode = Me.treFolderList.TopNode
        End If

        Me.ActiveControl = Me.treFolderList
    End Sub

    ''' <summary>
    ''' The handler is detached while it runs and re-attached in Finally, even on the early exit, so
    ''' a BeforeExpand raised during SetFolderTree does not re-enter it.
    ''' </summary>
    Private Sub treFolderList_BeforeExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs)
        Try
            RemoveHandler treFolderList.BeforeExpand, AddressOf treFolderList_BeforeExpand

            ' Only collapsed nodes are filled; a folder that cannot be listed cancels the
            ' expansion instead of showing an error.
            If Not e.TreeNode.Expanded Then
                Try
                    System.IO.Directory.GetFiles(e.TreeNode.Key)
                Catch ex As Exception
                    e.Cancel = True
                    Exit Sub
                End Try

                Me.SetFolderTree(e.TreeNode.Key)
            End If
        Finally
            AddHandler treFolderList.BeforeExpand, AddressOf treFolderList_BeforeExpand
        End Try

    End Sub

    ''' <summary>
    ''' A right click makes the node under the pointer active, so the menu acts on it; a click on
    ''' empty space leaves the active node as it was but sets rightClickNode to Nothing.
    ''' </summary>
    Private Sub treFolderList_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles treFolderList.MouseDown
        If e.Button = MouseButtons.Right Then
            rightClickNode = Me.treFolderList.GetNodeFromPoint(e.Location)
            If rightClickNode IsNot Nothing Then
                Me.treFolderList.ActiveNode = rightClickNode
                Me.treFolderList.ActiveNode.Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copy, cut, delete and rename are disabled for an empty-space click and for root nodes (drive
    ''' roots or the Personal folder); Paste and New Folder are left as they are.
    ''' </summary>
    Private Sub ContextMenu1_Popup(sender As Object, e As System.EventArgs) Handles ContextMenu1.Popup
        If rightClickNode Is Nothing Then
            Me.mnuCopy.Enabled = False
            Me.mnuCut.Enabled = False
            Me.mnuDelete.Enabled = False
            Me.mnuNameChange.Enabled = False
        ElseIf Me.treFolderList.ActiveNode.IsRootLevelNode Then
            Me.mnuCopy.Enabled = False
            Me.mnuCut.Enabled = False
            Me.mnuDelete.Enabled = False
            Me.mnuNameChange.Enabled = False
        Else
            Me.mnuCopy.Enabled = True
            Me.mnuCut.Enabled = True
            Me.mnuDelete.Enabled = True
            Me.mnuNameChange.Enabled = True
        End If

        rightClickNode = Me.treFolderList.ActiveNode
    End Sub

    ''' <summary>
    ''' Copy only records the source path; nothing happens on disk until Paste.
    ''' </summary>
    Private Sub mnuCopy_Click(sender As System.Object, e As System.EventArgs) Handles mnuCopy.Click
        If Me.treFolderList.ActiveNode Is Nothing Then
            Exit Sub
        End If

        clipFileEntry = Me.treFolderList.ActiveNode.Key
        Me.mnuPaste.Enabled = True
        isClipCopy = True
    End Sub

    Private Sub mnuCut_Click(sender As System.Object, e As System.EventArgs) Handles mnuCut.Click
        If Me.treFolderList.ActiveNode Is Nothing Then
            Exit Sub
        End If

        clipFileEntry = Me.treFolderList.ActiveNode.Key
        Me.mnuPaste.Enabled = True
        isClipCopy = False
    End Sub

    ''' <summary>
    ''' Pastes into the active node under the source's own name. In either branch, an early exit
    ''' keeps the clip and the Paste item; reaching the end, whether or not the shell operation
    ''' threw, clears both.
    ''' </summary>
    Private Sub mnuPaste_Click(sender As System.Object, e As System.EventArgs) Handles mnuPaste.Click
        Dim Name = System.IO.Path.GetFileName(clipFileEntry)
        Dim destName = System.IO.Path.Combine(Me.treFolderList.ActiveNode.Key, Name)
        If isClipCopy Then
            Try
                If Not System.IO.Directory.Exists(clipFileEntry) Then
                    Me.message("コピー元のフォルダが存在しません。" & Chr(13) & Chr(10) & _
                               "削除されたか名称が変更された可能性があります。")
                    Exit Sub
                End If
                If Not System.IO.Directory.Exists(Me.treFolderList.ActiveNode.Key) Then
                    Me.message("コピー先のフォルダが存在しません。" & Chr(13) & Chr(10) & _
                               "削除されたか名称が変更された可能性があります。")
                    Exit Sub
                End If
                ' A separator is appended to both sides so that "D:\A\B2" is not taken as being
                ' inside "D:\A\B"; the length test lets an equal path (pasting into the source's
                ' own parent) through to the renaming loop below.
                If (destName + System.IO.Path.DirectorySeparatorChar).ToLower.StartsWith((clipFileEntry + System.IO.Path.DirectorySeparatorChar).ToLower) _
                AndAlso destName.Length > clipFileEntry.Length Then
                    Me.message("コピー先がコピー元のサブフォルダです。")
                    Exit Sub
                End If

                ' Picks the first free name: copying "D:\A\B" into "D:\A" gives "D:\A\B - コピー
                ' (1)", then "(2)" if that also exists.
                Dim index As Integer = 0
                While System.IO.Directory.Exists(destName)
                    index = index + 1
                    destName = System.IO.Path.Combine(Me.treFolderList.ActiveNode.Key, Name & " - コピー (" & index & ")")
                End While

                ' Destination paths longer than 245 characters are refused before the shell is
                ' called.
                If destName.Length > 245 Then
                    Me.message(destName & Chr(13) & Chr(10) & "パスが長すぎます。")
                    Exit Sub
                End If

                ' A shell failure comes back as an IOException and is shown as a copy failure.
                Me.shCopy(clipFileEntry, destName)
            Catch ex As Exception
                Me.message("コピーできませんでした。")
            End Try
        Else
            Try
                If Not System.IO.Directory.Exists(clipFileEntry) Then
                    Me.message("貼り付け元のフォルダが存在しません。" & Chr(13) & Chr(10) & _
                               "削除されたか名称が変更された可能性があります。")
                    Exit Sub
                End If
                If Not System.IO.Directory.Exists(Me.treFolderList.ActiveNode.Key) Then
                    Me.message("貼り付け先のフォルダが存在しません。" & Chr(13) & Chr(10) & _
                               "削除されたか名称が変更された可能性があります。")
                    Exit Sub
                End If
                ' Cutting a folder and pasting it into its own parent does nothing and keeps the
                ' clip.
                If clipFileEntry.ToLower = destName.ToLower Then
                    Exit Sub
                End If
                If (destName + System.IO.Path.DirectorySeparatorChar).ToLower.StartsWith((clipFileEntry + System.IO.Path.DirectorySeparatorChar).ToLower) _
                AndAlso destName.Length > clipFileEntry.Length Then
                    Me.message("貼り付け先が切り取り元のサブフォルダです。")
                    Exit Sub
                End If
                If System.IO.Directory.Exists(destName) Then
                    Me.message("同じ名前のフォルダが存在します。")
                    Exit Sub
                End If
                If destName.Length > 245 Then
                    Me.message(destName & Chr(13) & Chr(10) & "パスが長すぎます。")
                    Exit Sub
                End If
                Me.shMove(clipFileEntry, destName)
            Catch ex2 As Exception
                Me.message("移動できませんでした。")
            End Try
        End If
        clipFileEntry = Nothing
        Me.mnuPaste.Enabled = False
    End Sub

    ''' <summary>
    ''' Root nodes cannot reach this handler through the menu, because Popup disables it; the
    ''' existence check covers folders removed outside the dialog since the tree was filled.
    ''' </summary>
    Private Sub mnuDelete_Click(sender As System.Object, e As System.EventArgs) Handles mnuDelete.Click
        Try
            If Me.treFolderList.ActiveNode Is Nothing Then
                Exit Sub
            End If

            Dim clipFileEntry As String = Me.treFolderList.ActiveNode.Key
            If Not System.IO.Directory.Exists(clipFileEntry) Then
                Me.message("削除対象のフォルダが存在しません。" & Chr(13) & Chr(10) & _
                           "削除されたか名称が変更された可能性があります。")
                Exit Sub
            End If
            Me.shDelete(clipFileEntry)
        Catch ex As Exception
            Me.message("削除できませんでした。")
        End Try
    End Sub

    ''' <summary>
    ''' The prompt repeats until the name has none of \ / : * ? " &lt; &gt; |; an empty answer,
    ''' which InputBox also returns on Cancel, ends the rename.
    ''' </summary>
    Private Sub mnuNameChange_Click(sender As System.Object, e As System.EventArgs) Handles mnuNameChange.Click
        Try
            If Me.treFolderList.ActiveNode Is Nothing Then
                Exit Sub
            End If

            Dim clipFileEntry As String = Me.treFolderList.ActiveNode.Key
            Dim Name = System.IO.Path.GetFileName(clipFileEntry)
            If Not System.IO.Directory.Exists(clipFileEntry) Then
                Me.message("変更対象のフォルダが存在しません。" & Chr(13) & Chr(10) & _
                           "削除されたか名称が変更された可能性があります。")
                Exit Sub
            End If

            Dim destName As String
            Do
                Name = InputBox("新しい名前を入力してください。", "名前の変更", Name)
                If Name = String.Empty Then
                    Exit Sub
                End If
                If System.Text.RegularExpressions.Regex.IsMatch(Name, "[\\/:*?""<>\|]") Then
                    Me.message("フォルダ名には次の文字は使用できません。" & Chr(13) & Chr(10) & _
                               "\/:*?""<>|")
                Else
                    Exit Do
                End If
            Loop
            ' The new path is a sibling in the same parent folder.
            destName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(clipFileEntry), Name)
            ' The comparison ignores case, so a case-only change such as "data" to "Data" is
            ' treated as no change.
            If clipFileEntry.ToLower = destName.ToLower Then
                Exit Sub
            End If
            If System.IO.Directory.Exists(destName) Then
                Me.message("同じ名前のフォルダが存在します。")
                Exit Sub
            End If
            If destName.Length > 245 Then
                Me.message(destName & Chr(13) & Chr(10) & "パスが長すぎます。")
                Exit Sub
            End If
            Me.shRename(clipFileEntry, destName)
        Catch ex As Exception
            Me.message("名前の変更ができませんでした。")
        End Try
    End Sub

    Private Sub mnuNewFolder_Click(sender As System.Object, e As System.EventArgs) Handles mnuNewFolder.Click
        Me.newFolder()
    End Sub

    ''' <summary>
    ''' Probes "\\tsclient\A" through "\\tsclient\Z" and stops at the first one that exists.
    ''' </summary>
    Private Function hasLocalDrive() As Boolean
        Dim checkRes As Boolean = False

        'ドライブレッターのfor roop
        For Each letter As String In {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
            Dim driveRoot = System.IO.Path.Combine(Me.localPC, letter)
            If System.IO.Directory.Exists(driveRoot) Then
                checkRes = True
                Exit For
            End If
        Next

        Return checkRes
    End Function

    ''' <summary>
    ''' Rebuilds the tree from scratch for one view; it must run after m_loadFlg is set, because the
    ''' My Document branch relies on SetFolderTree.
    ''' </summary>
    Private Sub SetRootNode(ByVal isLocal As Boolean)

        Me.treFolderList.Nodes.Clear()

        If isLocal Then
            'ドライブレッターのfor roop
            For Each letter As String In {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
                Dim driveRoot = System.IO.Path.Combine(Me.localPC, letter)
                If System.IO.Directory.Exists(driveRoot) Then
                    Dim newNode = Me.treFolderList.Nodes.Add
                    ' SetNode shows the full drive path and the drive image here only because
                    ' rdoLocalDrive is already checked when this branch runs.
                    Me.SetNode(newNode, driveRoot, "")
                    Try
                        ' Fills the drive's first level of folders so the node shows an expander;
                        ' drives that cannot be listed are kept as empty roots.
                        AddNode_ChildDirectory(newNode, driveRoot)
                    Catch ex As Exception
                    End Try
                    newNode.Expanded = False
                End If
            Next
            ' New Folder is disabled while only drive roots are shown; SetFolderTree enables it
            ' again once a folder has been opened.
            Me.btnNew.Enabled = False
            Me.mnuNewFolder.Enabled = False
        Else
            Dim Path = Me.pathServerRoot
            Dim newNode = Me.treFolderList.Nodes.Add
            Me.SetNode(newNode, Path, "")
            Me.SetFolderTree(Path)
            newNode.Expanded = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the direct children of a node already in the tree, plus one level below each child so
    ''' that each child shows an expander. A path whose node is not present is skipped, which is why
    ''' OpenNode goes down from the root.
    ''' </summary>
    Private Sub SetFolderTree(ByVal targetPath As String)
        Try
            If Not Me.m_loadFlg Then
                Exit Sub
            End If
            If Not System.IO.Directory.Exists(targetPath) Then
                Exit Sub
            End If

            Dim targetNode = Me.treFolderList.GetNodeByKey(targetPath)
            If targetNode Is Nothing Then
                Exit Sub
            End If

            ' Existing nodes are found by key and reused, so repeated calls do not add duplicates;
            ' an error on one child, such as access denied, skips only that child.
            For Each dir As String In System.IO.Directory.GetDirectories(targetPath)
                Try
                    Dim curNode = Me.treFolderList.GetNodeByKey(dir)
                    If curNode Is Nothing Then
                        curNode = targetNode.Nodes.Add()
                        Me.SetNode(curNode, dir, targetPath)
                    End If
                    Me.AddNode_ChildDirectory(curNode, dir)
                Catch ex As Exception
                End Try
            Next
            ' The filled node becomes active and selected, and creating folders inside it is
            ' allowed.
            Me.treFolderList.ActiveNode = targetNode
            targetNode.Selected = True
            Me.btnNew.Enabled = True
            Me.mnuNewFolder.Enabled = True

        Catch ex1 As System.IO.PathTooLongException
            ' For a path that is too long, only the exception message is shown; other errors show
            ' the full exception text.
            Me.message("ファイル・フォルダの一覧取得に失敗しました。" & Chr(13) & Chr(10) & _
                       ex1.Message)

        Catch ex2 As Exception
            Me.message("ファイル・フォルダの一覧取得に失敗しました。" & Chr(13) & Chr(10) & _
                       ex2.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Patches the tree after one change and then reveals targetPath with OpenNode. fromPath is
    ''' used only for Renamed, where targetPath is the new path.
    ''' </summary>
    Private Sub UpdateFolderTree(ByVal targetPath As String, ByVal fromPath As String, ByVal changeType As System.IO.WatcherChangeTypes)
        If Not Me.m_loadFlg Then
            Exit Sub
        End If
        Dim di As New IO.DirectoryInfo(targetPath)

        Select Case changeType
            Case System.IO.WatcherChangeTypes.Created
                ' A new folder is added only when its parent node is already in the tree;
                ' otherwise it appears when the parent is next filled.
                Dim dirNode = Me.treFolderList.GetNodeByKey(di.Parent.FullName)
                If dirNode Is Nothing Then
                    Exit Sub
                End If
                Me.SetNode(dirNode.Nodes.Add(), targetPath, di.Parent.FullName)

            Case System.IO.WatcherChangeTypes.Deleted
                ' The node is removed only when the folder is really gone, and the method returns
                ' before OpenNode.
                If Not System.IO.Directory.Exists(targetPath) Then
                    Dim dirNode = Me.treFolderList.GetNodeByKey(targetPath)
                    If dirNode IsNot Nothing Then
                        dirNode.Remove()
                        Exit Sub
                    End If
                End If
            Case System.IO.WatcherChangeTypes.Renamed
                ' The old key finds the node; its key and text are changed to the new path and
                ' name, and the keys of its descendants are rewritten.
                Dim dirNode = Me.treFolderList.GetNodeByKey(fromPath)
                If dirNode IsNot Nothing Then
                    dirNode.Key = di.FullName
                    dirNode.Text = di.Name
                End If
                Me.RenamedChildeNode(dirNode, fromPath, targetPath)

        End Select
        ' For Created and Renamed, the changed folder becomes active and visible. For the Deleted
        ' half of a move, OpenNode returns at once, so the destination opened by the Created half
        ' stays active.
        Me.OpenNode(targetPath)
    End Sub

    ''' <summary>
    ''' Rewrites Key and Tag of every descendant by string replacement. For example, renaming
    ''' "D:\A\Old" to "D:\A\New" turns a child key "D:\A\Old\X" into "D:\A\New\X", and its Tag
    ''' "D:\A\Old" into "D:\A\New".
    ''' </summary>
    Private Sub RenamedChildeNode(ByVal node As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal oldPath As String, ByVal NewPath As String)
        For Each child As Infragistics.Win.UltraWinTree.UltraTreeNode In node.Nodes
            child.Key = child.Key.Replace(oldPath, NewPath)
            child.Tag = CType(child.Tag, String).Replace(oldPath, NewPath)
            If child.HasNodes Then
                Me.RenamedChildeNode(child, oldPath, NewPath)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the last path segment after trimming trailing separators, e.g. "C:\Users\me\" gives
    ''' "me"; Nothing gives an empty string.
    ''' </summary>
    Private Function GetDirectoryName(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If

        Dim folders = value.TrimEnd(System.IO.Path.DirectorySeparatorChar).Split(System.IO.Path.DirectorySeparatorChar)
        If folders.Length > 0 Then
            Return folders(folders.Length - 1)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' In the local view, root nodes show the full drive path (e.g. "\\tsclient\C") with the
    ''' "HDD/SSD" image; every other node shows its last segment with the "Folder" image. Key holds
    ''' the full path and Tag the parent path, which is empty for roots.
    ''' </summary>
    Private Sub SetNode(ByVal node As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal pathDirectory As String, ByVal pathParentDirectory As String)
        If Me.rdoLocalDrive.Checked AndAlso node.IsRootLevelNode Then
            node.Text = pathDirectory
            node.Key = pathDirectory
            node.Tag = pathParentDirectory
            node.LeftImages.Add(Me.imageList1.Images("HDD/SSD"))
        Else
            node.Text = Me.GetDirectoryName(pathDirectory)
            node.Key = pathDirectory
            node.Tag = pathParentDirectory
            node.LeftImages.Add(Me.imageList1.Images("Folder"))
        End If
    End Sub
    ''' <summary>
    ''' Adds exactly one level without recursion and skips paths already keyed in the tree; listing
    ''' errors are passed to the caller, which catches them.
    ''' </summary>
    Private Sub AddNode_ChildDirectory(ByVal targetNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal pathDirectory As String)
        For Each str As String In System.IO.Directory.GetDirectories(pathDirectory)
            If Me.treFolderList.GetNodeByKey(str) Is Nothing Then
                Me.SetNode(targetNode.Nodes.Add(), str, pathDirectory)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the current view's root prefix, splits the rest, and rebuilds the path one segment
    ''' at a time, calling SetFolderTree at each step so each ancestor's children exist before the
    ''' next lookup.
    ''' </summary>
    Private Sub OpenNode(ByVal targetPath As String)
        If Not System.IO.Directory.Exists(targetPath) Then
            Exit Sub
        End If

        Dim pathes As String() = targetPath.Split(System.IO.Path.DirectorySeparatorChar)
        Dim tmpPath = String.Empty

        If Me.rdoMyDocument.Checked Then
            If Not targetPath.ToLower.StartsWith(Me.pathServerRoot.ToLower) Then
                Exit Sub
            End If

            pathes = targetPath.Substring(Me.pathServerRoot.Length).Split(System.IO.Path.DirectorySeparatorChar)
            tmpPath = Me.pathServerRoot

        Else
            If Not targetPath.ToLower.StartsWith(Me.localPC.ToLower) Then
                Exit Sub
            End If

            ' "\\tsclient\C\Work" gives the segments "C" and "Work", so the steps are
            ' "\\tsclient\C" and then "\\tsclient\C\Work".
            pathes = targetPath.Substring(Me.localPC.Length).Split(System.IO.Path.DirectorySeparatorChar)
            tmpPath = Me.localPC
        End If

        ' ツリーの親パスを開く
        For index As Integer = 0 To pathes.Length - 1
            tmpPath = System.IO.Path.Combine(tmpPath, pathes(index))
            ' A segment such as "C:" is rooted, so Combine returns just "C:", which names a
            ' drive's current directory rather than its root; appending the separator gives "C:\".
            If tmpPath.EndsWith(":") Then
                'ドライブ直下の場合、/を追加する必要がある。
                tmpPath = tmpPath & System.IO.Path.DirectorySeparatorChar
            End If
            Me.SetFolderTree(tmpPath)
        Next index

        ' フォーカスを設定する
        Dim targetNode = Me.treFolderList.GetNodeByKey(targetPath)
        If targetNode IsNot Nothing Then
            targetNode.BringIntoView(True)
            targetNode.Expanded = True
            targetNode.Selected = True
            Me.treFolderList.ActiveNode = targetNode
        End If
    End Sub

    ''' <summary>
    ''' Creates a folder inside the active node without going through the shell; the prompt repeats
    ''' on invalid characters or an existing name, and an empty answer ends without creating
    ''' anything.
    ''' </summary>
    Private Sub newFolder()
        Dim defName As String = String.Empty
        Dim destName As String = String.Empty

        If Not System.IO.Directory.Exists(Me.treFolderList.ActiveNode.Key) Then
            Me.message("作成先のフォルダが存在しません。" & Chr(13) & Chr(10) & _
                       "削除されたか名称が変更された可能性があります。")
            Exit Sub
        End If

        Try
            Do
                defName = InputBox("フォルダ名を入力してください。", "新しいフォルダの作成", defName)
                If defName = String.Empty Then
                    Exit Sub
                End If

                If System.Text.RegularExpressions.Regex.IsMatch(defName, "[\\/:*?""<>\|]") Then
                    'ファイル名に使えない文字列が含まれる場合
                    Me.message("フォルダ名には次の文字は使用できません。" & Chr(13) & Chr(10) & _
                               "\/:*?""<>|")
                    Continue Do
                End If

                destName = System.IO.Path.Combine(Me.treFolderList.ActiveNode.Key, defName)

                If System.IO.Directory.Exists(destName) Then
                    Me.message("同じ名前のフォルダが存在します。")
                    Continue Do
                Else
                    Exit Do
                End If
            Loop

            If destName.Length > 245 Then
                Me.message(destName & Chr(13) & Chr(10) & "パスが長すぎます。")
                Exit Sub
            End If

            ' UpdateFolderTree adds the new node and then opens it, so the new folder becomes the
            ' active one.
            System.IO.Directory.CreateDirectory(destName)
            Me.UpdateFolderTree(destName, "", System.IO.WatcherChangeTypes.Created)

        Catch ex3 As Exception
            Me.message("新しいフォルダが作成できませんでした。")
        End Try
    End Sub

    Private Sub shCopy(sourceName As String, destName As String)
        Me.SHFILE(sourceName, destName, FO_COPY)
    End Sub

    Private Sub shMove(sourceName As String, destName As String)
        Me.SHFILE(sourceName, destName, FO_MOVE)
    End Sub

    Private Sub shRename(sourceName As String, destName As String)
        Me.SHFILE(sourceName, destName, FO_RENAME)
    End Sub

    ''' <summary>
    ''' A delete has no destination; Nothing &amp; vbNullChar gives a one-character pTo.
    ''' </summary>
    Private Sub shDelete(sourceName As String)
        Me.SHFILE(sourceName, Nothing, FO_DELETE)
    End Sub

    ''' <summary>
    ''' Fills the shell structure for one path: the explicit vbNullChar plus the terminator added by
    ''' marshaling give the double-null ending the shell expects for a path list. fFlags stays 0 and
    ''' no window or progress title is given.
    ''' </summary>
    Private Sub SHFILE(ByVal sourceName As String, ByVal destName As String, ByVal wFunc As Integer)
        Dim ret As Integer = -1
        Dim fileOp As New SHFILEOPSTRUCT

        fileOp.hwnd = IntPtr.Zero
        fileOp.wFunc = wFunc
        fileOp.pFrom = sourceName & vbNullChar       '複数選択の場合２つ目のパスの後も「\0」でつなぐ
        fileOp.pTo = destName & vbNullChar           '複数選択の場合２つ目のパスの後も「\0」でつなぐ
        fileOp.fAnyOperationsAborted = 0
        fileOp.hNameMappings = IntPtr.Zero
        fileOp.lpszProgressTitle = Nothing

        ret = SHFileOperation(fileOp)
        ' A failure or user abort raises a bare IOException, which each caller's Catch turns into
        ' its own message; the tree is then left unchanged.
        If ret <> 0 OrElse fileOp.fAnyOperationsAborted <> 0 Then
            Throw New System.IO.IOException()
        End If

        ' The tree is patched only when the shell operation completed. For a move, the destination
        ' node is added before the source node is removed.
        Select Case wFunc
            Case FO_MOVE
                Me.UpdateFolderTree(destName, "", System.IO.WatcherChangeTypes.Created)
                Me.UpdateFolderTree(sourceName, "", System.IO.WatcherChangeTypes.Deleted) 
            Case FO_COPY
                Me.UpdateFolderTree(destName, "", System.IO.WatcherChangeTypes.Created)
            Case FO_DELETE
                Me.UpdateFolderTree(sourceName, "", System.IO.WatcherChangeTypes.Deleted)
            Case FO_RENAME
                Me.UpdateFolderTree(destName, sourceName, System.IO.WatcherChangeTypes.Renamed)
        End Select
    End Sub

    ''' <summary>
    ''' Shows a message box with a fixed caption and returns the user's choice; every shown call
    ''' passes only the message, so the box always has OK only.
    ''' </summary>
    Private Function message(msg As String, Optional msgboxstyle As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
        Return MsgBox(msg, msgboxstyle, "ファイルダイアログ")
    End Function
End Class
