' Shows a list of earlier graph saves for the current UserContext.Komonsaki ID and lets the user
' type or pick a save name. It then hands the chosen archive path and name back to the caller.
' Load creates the export and temp folders. For each .zip archive it extracts the archive, reads
' the first row of SaveDataInfo.XML into an in-memory table, and deletes the extracted folder. It
' then binds a date-sorted view of that table to the sheet. Save validates the name, asks before
' replacing a same-named entry, deletes any existing archive at the target path, fills ReturnPath
' and ReturnSaveName and sets DialogResult OK. The dialog does not write the archive itself.
' Cancel clears both values. Header clicks re-sort the same shared DataView.
Option Strict On
Option Explicit On 
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Drawing
Imports System.ComponentModel

''' <summary>グラフの保存</summary>
Public Class frmFwkGraphSaveDialog
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

#Region " 定数定義 "
    '-----------------------------------------------------------------
    ' dataSet関連定数定義
    '-----------------------------------------------------------------
    Private Const n_FileName As String = "FileName"
    ''' <summary>
    ''' These names serve both as the in-memory table and column names and as the names read from
    ''' each archive's SaveDataInfo.XML, so the two must stay identical.
    ''' </summary>
    Private Const n_SaveDataInfo As String = "SaveDataInfo"
    Private Const n_SaveDate As String = "SaveDate"
    Private Const n_SaveName As String = "SaveName"
    Private Const n_KomonsakiID As String = "KomonsakiID"
    Private Const n_KomonsakiName As String = "KomonsakiName"
    Private Const n_AssemblyName As String = "AssemblyName"
    Private Const n_AssemblyVersion As String = "AssemblyVersion"
    Private Const n_FormID As String = "FormID"
    Private Const n_FormVersion As String = "FormVersion"
#End Region

#Region " 変数定義 "
    ''' <summary>
    ''' myData gets one row per archive read at load. DispDV is its default view bound to the sheet,
    ''' and the header-click code compares against its Sort string.
    ''' </summary>
    Private myData As DataSet
    Private DispDV As DataView
    ''' <summary>
    ''' Ends with a separator, so btnSave_Click can append the save name directly.
    ''' </summary>
    Private KomonsakiPath As String
    Private tempPath As String 'デンプレート設定のテンポラリパス

#End Region

    ''' <summary>リターン値 絶対パス</summary>
    ''' <remarks>戻り値として参照する値を設定</remarks>
    Private m_ReturnPath As String

    ''' <summary>リターン値 保存名称</summary>
    ''' <remarks>戻り値として参照する値を設定</remarks>
    Private m_ReturnSaveName As String

#Region " プロパティ "

    ''' <summary>戻り値として参照する値を設定(行)</summary>
    <Browsable(False)> _
    Public Property ReturnPath() As String
        Get
            Return m_ReturnPath
        End Get
        Set(ByVal Value As String)
            m_ReturnPath = Value
        End Set
    End Property
#End Region

#Region " コンストラクタ "
    Public Sub New()

        MyBase.New()

        '--------------------------------
        'Windows フォーム デザイナのサポートに必要です。
        InitializeComponent()

    End Sub
#End Region

#Region " Applicationのクライアント枠として最初に必要な処理 "

    ''' <summary>
    ''' Assigned from shtMain at load, which is what lets ColumnHeaders_HeaderClick receive events.
    ''' </summary>
    Private WithEvents ColumnHeaders As GrapeCity.Win.ElTabelle.ColumnHeaders

#End Region

#Region " ユーザーコード "

    ''' <summary>リターン値 保存名称</summary>
    ''' <remarks>戻り値として参照する値を設定</remarks>
    <Bindable(False)> _
    Public Property ReturnSaveName() As String
        Get
            Return m_ReturnSaveName
        End Get
        Set(ByVal Value As String)
            m_ReturnSaveName = Value
        End Set
    End Property

    ''' <summary>ロードイベント</summary>
    ''' <param name="sender">呼び元オブジェクト</param>
    ''' <param name="e">呼び元イベントクラス</param>
    Private Sub frmFwkGraphSaveDialog_Load(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                           Handles MyBase.Load
        If Me.DesignMode Then Return

        Me.ColumnHeaders = Me.shtMain.ColumnHeaders

        'フォルダチェック。なければ作成する。
        Dim CmnLogic As New FwkFolderSettingLogicGW()
        ' The export folder, the ID and the fixed subfolder are joined with a trailing backslash.
        ' For example, export folder X and ID 12 give X\12\グラフデータ\.
        Me.KomonsakiPath = CmnLogic.GetFolderPath(UserContext, "ExportFolderPath") & IO.Path.DirectorySeparatorChar & UserContext.Komonsaki.KomonsakiID & "\グラフデータ\"
        If IO.Directory.Exists(Me.KomonsakiPath) = False Then
            IO.Directory.CreateDirectory(Me.KomonsakiPath)
        End If

        'テンポラリ作成
        Me.tempPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Temp\Work\"
        If IO.Directory.Exists(Me.tempPath) = False Then
            IO.Directory.CreateDirectory(Me.tempPath)
        End If

        'Dataset作成
        Me.myData = New DataSet
        ' The column order fixes the sheet columns: 0 is the name, 1 the version and 2 the date,
        ' which the caption and sort code rely on. FileName comes fourth and holds the archive's
        ' full path.
        Me.myData.Tables.Add(n_SaveDataInfo)
        Me.myData.Tables(n_SaveDataInfo).Columns.Add(n_SaveName, GetType(String))
        Me.myData.Tables(n_SaveDataInfo).Columns.Add(n_FormVersion, GetType(String))
        Me.myData.Tables(n_SaveDataInfo).Columns.Add(n_SaveDate, GetType(Date))
        Me.myData.Tables(n_SaveDataInfo).Columns.Add(n_FileName, GetType(String))

        ' Only files directly in the folder are listed, and files without a .zip extension (in any
        ' letter case) are skipped.
        Dim fileList() As String = IO.Directory.GetFiles(Me.KomonsakiPath)

        Dim fileFullPath As String
        For Each fileFullPath In fileList
            If System.IO.Path.GetExtension(fileFullPath).ToLower.Equals(".zip") Then
                '設定格納パス
                Dim unzipToPath As String = Me.tempPath & IO.Path.GetFileNameWithoutExtension(fileFullPath)

                Dim zip As New ZipUtil
                ' One archive that fails to extract aborts the whole load. A missing XML file or a
                ' table with no rows would also throw, at the read or at Rows(0).
                If zip.Melt(fileFullPath, unzipToPath) = False Then
                    Throw New Exception("設定ファイルの復元に失敗しました。")
                End If

                Dim SaveInfoDs As New DataSet
                Dim xmlSettings As New System.Xml.XmlReaderSettings()
                xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                xmlSettings.XmlResolver = Nothing
                Using xmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(unzipToPath & "\SaveDataInfo" & ".XML", xmlSettings)
                    SaveInfoDs.ReadXml(xmlReader)
                End Using
                ' Only the first row of the archive's info table is used.
                Dim SaveInfoDr As DataRow = SaveInfoDs.Tables(n_SaveDataInfo).Rows(0)

                'dataset生成
                Dim SaveInfo As DataRow = Me.myData.Tables(n_SaveDataInfo).NewRow
                SaveInfo(n_SaveName) = CStr(SaveInfoDr(n_SaveName))
                SaveInfo(n_FormVersion) = CStr(SaveInfoDr(n_FormVersion))
                SaveInfo(n_SaveDate) = CDate(SaveInfoDr(n_SaveDate))
                ' Stores the archive's actual path rather than any value from the XML.
                SaveInfo(n_FileName) = fileFullPath
                Me.myData.Tables(n_SaveDataInfo).Rows.Add(SaveInfo)

                'Xmlフォルダ削除
                If IO.Directory.Exists(unzipToPath) Then IO.Directory.Delete(unzipToPath, True)
            End If
        Next

        ' Starts newest first, which matches the state the date-header toggle treats as its
        ' default.
        Me.DispDV = Me.myData.Tables(n_SaveDataInfo).DefaultView
        Me.DispDV.Sort = n_SaveDate & " DESC"
        Me.shtMain.DataSource = Me.DispDV

        'データ表示
        Me.shtMain.Controller.InitCell()

        'タイトル再設定
        shtMain.ColumnHeaders(0).Caption = "名称"
        shtMain.ColumnHeaders(1).Caption = "バージョン"
        shtMain.ColumnHeaders(2).Caption = "保存日"

    End Sub


    ''' <summary>ファイル名入力</summary>
    Private Sub txtFileName_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles txtFileName.TextChanging
        ' e.Result is the text as it would be after the edit. The edit is refused if it contains a
        ' character Windows forbids in file names, or starts or ends with a half- or full-width
        ' space. For example, typing ":" after "a" leaves the text as "a".
        If e.Result.IndexOf("\") <> -1 Or _
           e.Result.IndexOf("/") <> -1 Or _
           e.Result.IndexOf(":") <> -1 Or _
           e.Result.IndexOf("*") <> -1 Or _
           e.Result.IndexOf("?") <> -1 Or _
           e.Result.IndexOf(Chr(34)) <> -1 Or _
           e.Result.IndexOf("<") <> -1 Or _
           e.Result.IndexOf(">") <> -1 Or _
           e.Result.IndexOf("|") <> -1 Then
            e.Cancel = True
        ElseIf e.Result.StartsWith(" ") Or _
               e.Result.StartsWith("　") Or _
               e.Result.EndsWith(" ") Or _
               e.Result.EndsWith("　") Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>シートダブルクリック</summary>
    Private Sub shtMain_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles shtMain.CellDoubleClick
        'ダブルクリックしたセルの値でテキストを更新
        Me.txtFileName.Text = CStr(Me.shtMain(0, e.Row).Value)
    End Sub

    ''' <summary>保存ボタンクリック</summary>
    ''' <remarks>選択されているグラフを保存する</remarks>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim chooseSaveName As String = Me.txtFileName.Text

        '未入力チェック
        If Object.Equals(chooseSaveName, "") Then
            ' The message box is shown and the dialog stays open, so the user can correct the
            ' name.
            UIUtil.ShowErrorMessage("ファイル名が未入力です。" & ControlChars.CrLf & "一文字以上の文字列を入力してください。", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand, False)
            'ユーザーに保存を中止されたと思われたい
            Exit Sub
        End If

        ' Matches on the SaveName read from the XML files, not on file names. EscapeQ keeps a name
        ' containing an apostrophe from breaking the filter expression.
        Dim FindSaveInfo() As DataRow = Me.myData.Tables(n_SaveDataInfo).Select(n_SaveName & "='" & Library.Strings.EscapeQ(chooseSaveName, False) & "'")
        If FindSaveInfo.Length > 0 Then
            If UIUtil.ShowConfirmMessage("すでに同名のファイルが存在します。" & ControlChars.CrLf & "置換えて保存しますか？", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, False) <> Windows.Forms.DialogResult.Yes Then
                'ユーザーに保存を中止されたと思われたい
                Exit Sub
            End If
        End If

        '保存を決意
        Dim SavePath As String = Me.KomonsakiPath & chooseSaveName & ".Zip"
        ' The replace is carried out here: the old archive is gone before the caller writes the
        ' new one. The path uses the typed name, so it may differ from the file behind a matching
        ' SaveName.
        If System.IO.File.Exists(SavePath) Then System.IO.File.Delete(SavePath)

        '絶対パスをプロパティに持たせておく
        Me.m_ReturnPath = SavePath
        '名称をプロパティに持たせる
        Me.m_ReturnSaveName = chooseSaveName

        '閉じる
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>キャンセル処理</summary>
    ''' <remarks>ウィンドウを閉じる</remarks>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '破棄確認なしで閉じる
        '何を返していいかわからない状態で終わりたい
        Me.m_ReturnPath = Nothing
        ' Both values are cleared so the caller sees Nothing after a cancel. DialogResult is not
        ' set here.
        Me.m_ReturnSaveName = Nothing
        Me.CloseMe()
    End Sub

    ''' <summary>ヘッダークリックイベント
    ''' ヘッダークリックイベントタイトルソート</summary>
    Private Sub ColumnHeaders_HeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles ColumnHeaders.HeaderClick

        '開くグラフがない状態でソートすると表示が不安定になるため
        If Me.shtMain.MaxRows = 0 Then
            ' With no rows there is nothing to sort.
            Exit Sub
        End If

        '画面の再描画を止める
        Me.shtMain.Redraw = False
        '解除
        Me.shtMain.ActivePosition = New GrapeCity.Win.ElTabelle.Position(0, 0)

        ' Only columns 0 and 2 sort. A click on column 1 just resets the position and captions.
        ' Name toggles to DESC only when it is already ASC; otherwise it goes to ASC. Date goes to
        ' ASC only from DESC. For example, after load ("SaveDate DESC") a name click gives
        ' "SaveName ASC", and a date click then gives "SaveDate DESC".
        Select Case e.Column
            Case 0
                If Me.DispDV.Sort = n_SaveName & " ASC" Then
                    Me.DispDV.Sort = n_SaveName & " DESC"
                Else
                    Me.DispDV.Sort = n_SaveName & " ASC"
                End If
            Case 2
                If Me.DispDV.Sort = n_SaveDate & " DESC" Then
                    Me.DispDV.Sort = n_SaveDate & " ASC"
                Else
                    Me.DispDV.Sort = n_SaveDate & " DESC"
                End If
        End Select

        'タイトル再設定
        shtMain.ColumnHeaders(0).Caption = "名称"
        ' The captions are written again after the re-sort, using the same text as at load.
        shtMain.ColumnHeaders(1).Caption = "バージョン"
        shtMain.ColumnHeaders(2).Caption = "保存日"
        '画面の再描画を再開する
        shtMain.Redraw = True
    End Sub


#End Region

End Class
