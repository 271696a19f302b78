''' <summary>
''' Defines the shared constants of a set of backup, upload and download tools. These cover folder
''' and executable names, numeric enum codes, string codes for group, folder and save-point kinds,
''' and file names. They also hold the text of dialog, error and log messages. Every member is
''' reached through the type name, because the private constructor and NotInheritable stop both
''' instances and subclasses; FolderName and ExecFile are built the same way. Multi-line texts break
''' with ChrW(13) &amp; ChrW(10), a CR LF pair, and several carry tokens that a caller fills in,
''' either plain words such as FileName, Drive or pg1 replaced with String.Replace, or {0}-style
''' items for String.Format. The only writable members are the two Shared grid colours, so any
''' assignment to them is seen by every later reader in the process.
''' </summary>
Public NotInheritable Class HirobaWebCommonConst

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The folder names include parentheses and a hyphen, and these are ordinary path characters on
    ''' Windows. For example, Path.Combine(root, OAZUKARI_E_PAP) yields root\oazukari(e-pap) with
    ''' the brackets kept literally.
    ''' </summary>
    Public NotInheritable Class FolderName

        Public Const OAZUKARI As String = "oazukari"
        Public Const OAZUKARI_E_PAP As String = "oazukari(e-pap)"
        Public Const OAZUKARI_SHARE_BOX = "oazukari(shareBox)"

        Private Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' These names include the .exe extension. Process.GetProcessesByName expects the bare name, so
    ''' it finds LocalTool.exe when given "LocalTool" but finds nothing when passed REMORTE_TOOL
    ''' itself.
    ''' </summary>
    Public NotInheritable Class ExecFile

        Public Const REMORTE_TOOL As String = "LocalTool.exe"
        Public Const EASY_BACKUP_TOOL As String = "LocalToolEasyBackUp.exe"
        Public Const REMORTE_TOOL_EPAP As String = "LocalToolEPap.exe"
        Public Const REMORTE_TOOL_SHARE_BOX = "LocalToolShareBox.exe"

        Private Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' The explicit numbers are what CInt returns and what is kept whenever a value is stored as a
    ''' number, so renumbering a member changes the meaning of values already written. flgOff is 0,
    ''' which is also the value of an unassigned g_EnumFlg variable.
    ''' </summary>
    Public Enum g_EnumFlg
        flgOff = 0
        flgOn = 1
    End Enum

    ''' <summary>
    ''' OK is 0 and NG is 1, so a g_EnumResult variable that is never assigned reads as OK.
    ''' </summary>
    Public Enum g_EnumResult
        OK = 0
        NG = 1
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so an unassigned variable holds 0, which matches neither cpOn nor
    ''' cpOff. A Select Case over the two members falls to Case Else for it.
    ''' </summary>
    Public Enum g_SubFolderSetei
        cpOn = 1
        cpOff = 2
    End Enum

    ''' <summary>
    ''' none is 0 and so is also the default of an unassigned variable. The other four members run
    ''' from 1 to 4.
    ''' </summary>
    Public Enum g_EnumScheduleMain
        none = 0
        mainiti = 1
        youbi = 2
        maituki = 3
        ikkai = 4
    End Enum

    ''' <summary>
    ''' This enum has no 0 member, so a field of this type that is never set holds 0, which
    ''' Enum.IsDefined reports as undefined.
    ''' </summary>
    Public Enum g_EnumScheduleMainiti
        mainiti = 1
        donitiNone = 2
        nitiyouNone = 3
    End Enum

    ''' <summary>
    ''' NONE is the default 0, and SHUTDOWN and SHUTDOWN_FORCE are 1 and 2. A test such as value
    ''' &gt; NONE is therefore true for both shutdown members.
    ''' </summary>
    Public Enum g_EnumShutDown
        NONE = 0
        SHUTDOWN = 1
        SHUTDOWN_FORCE = 2
    End Enum

    ''' <summary>
    ''' The four members are numbered 1 to 4 with nothing at 0, so a variable of this type that is
    ''' never assigned names none of the four choices.
    ''' </summary>
    Public Enum g_EnumDomeisyori
        kyozon = 1
        uwagaki = 2
        newuwagaki = 3
        cancel = 4
    End Enum

    ''' <summary>
    ''' VB enums are not range-checked, so CType(5, g_EnumKaitoHoho) succeeds and yields an unnamed
    ''' value rather than failing. Code receiving these as integers has to test for 1 and 2 itself.
    ''' </summary>
    Public Enum g_EnumKaitoHoho
        DownSaki = 1
        DownSakiNoFolder = 2
    End Enum

    ''' <summary>
    ''' normal is 0 and is therefore the default. dummy is 1.
    ''' </summary>
    Public Enum g_LtMode
        normal = 0
        dummy = 1
    End Enum

    ''' <summary>
    ''' Here none is 3, not 0. Unlike g_EnumScheduleMain.none it is not the default of an unassigned
    ''' variable, which holds 0 and matches no member.
    ''' </summary>
    Public Enum g_KidoHoho
        idPassword = 1
        ansyoBango = 2
        none = 3
    End Enum

    ''' <summary>
    ''' buttonNone is 99, which leaves 5 through 98 unused, so stored integers keep "no button"
    ''' apart from every real choice. The default 0 is buttonCancel, not buttonNone.
    ''' </summary>
    Public Enum g_EnumButton
        buttonCancel = 0
        buttonOk = 1
        buttonModoru = 2
        buttonEnd = 3
        buttonToLogin = 4
        buttonNone = 99
    End Enum

    ''' <summary>
    ''' The stored numbers are 1 to 4, not the numbers in the member names.
    ''' CInt(g_EnumHozonKikan.kikan6) is 3, so code that needs the number 6 must map from the member
    ''' rather than convert it.
    ''' </summary>
    Public Enum g_EnumHozonKikan
        kikan2 = 1
        kikan4 = 2
        kikan6 = 3
        kikan12 = 4
    End Enum

    ''' <summary>
    ''' AppMode
    ''' </summary>
    Public Enum AppMode
        ''' <summary>
        ''' The values run from 0 to 3, with LT as the default 0.
        ''' </summary>
        LT = 0
        E_PAP = 1
        LT_SERVICE = 2
        SHARE_BOX = 3

    End Enum

    ''' <summary>
    ''' FolderTarget
    ''' </summary>
    Public Enum FolderTarget
        ''' <summary>
        ''' The values start at 1, so the default 0 of an unassigned FolderTarget names no target.
        ''' </summary>
        OAZUKARI = 1
        E_PAP = 2
        CUSTOMER_BOX_LIB = 3

    End Enum

    ''' <summary>
    ''' AppDetailMode
    ''' </summary>
    Public Enum AppDetailMode
        ''' <summary>
        ''' LT_REMOTE is 0 and so is what an unassigned variable holds.
        ''' </summary>
        LT_REMOTE = 0
        LT_EASY = 1
    End Enum

    ''' <summary>
    ''' GroupKbn
    ''' </summary>
    Public NotInheritable Class GroupKbn
        ''' <summary>
        ''' OFFICE
        ''' </summary>
        Public Const OFFICE As String = "0"
        ''' <summary>
        ''' CUSTOMER
        ''' </summary>
        Public Const CUSTOMER As String = "1"
    End Class

    ''' <summary>
    ''' FolderKbn
    ''' </summary>
    Public Class FolderKbn
        ''' <summary>
        ''' 区分1:個人用
        ''' </summary>
        Public Const FOLDER_KBN_OFFICE As String = "1"

        ''' <summary>
        ''' 区分2:統轄先事務所名
        ''' </summary>
        Public Const FOLDER_KBN_PAPWIN As String = "2"

        ''' <summary>
        ''' 区分3:事務所内共有
        ''' </summary>
        Public Const FOLDER_KBN_PUBLIC As String = "3"

        ''' <summary>
        ''' 区分5:顧問先…原則３所有flgがOFFで使用します。
        ''' </summary>
        Public Const FOLDER_KBN_CUSTOMER_BOX As String = "5"

        ''' <summary>
        ''' 区分6:顧問先資料ライブラリ
        ''' </summary>
        Public Const FOLDER_KBN_CUSTOMER_LIB As String = "6"

    End Class

    ''' <summary>
    ''' SavePoint
    ''' </summary>
    Public Class SavePoint
        ''' <summary>
        ''' These codes are strings, so they match only by exact text: "1" equals OAZUKARI, but " 1"
        ''' or "01" does not. The text "1" also appears in FolderKbn.FOLDER_KBN_OFFICE and
        ''' GroupKbn.CUSTOMER, so a code means something only together with the set it was taken
        ''' from.
        ''' </summary>
        Public Const OAZUKARI As String = "1"
        Public Const CUSTOMER_BOX As String = "2"
    End Class

#Region " メンバ 定数 "
    ''' <summary>
    ''' The entries down to g_Kaitou carry no extension, while the file names after them include
    ''' one. Each is used as a complete name segment when joined to a folder path.
    ''' </summary>
    Public Const g_BackUp As String = "BackUp"
    Public Const g_UpLoad As String = "UpLoad"
    Public Const g_DownLoad As String = "DownLoad"
    Public Const g_Schedule As String = "Schedule"
    Public Const g_EasyBackUp As String = "EasyBackUp"
    Public Const g_Kaitou As String = "解凍"
    Public Const g_SystemFile As String = "User.config"
    Public Const g_SystemIni As String = "system.ini"
    Public Const g_CommunicationLog As String = "Communication.Log"
    Public Const g_WorkingLog As String = "Working.Log"
    Public Const g_HelpFile As String = "Help.chm"
    Public Const g_KeiriData As String = "Keiridata.txt"
    ''' <summary>
    ''' Like the ExecFile names, this includes the .exe extension.
    ''' </summary>
    Public Const g_TaskExeName As String = "LocalToolTaskBackUp.exe"
    Public Const g_BackUpResultFile As String = "BackUpResult.txt"
    Public Const g_ScheduleFileName As String = "Schedule.txt"
    Public Const g_ScheduleConfigFile As String = "oScheduleList.xml"
    Public Const g_SystemLinkParam As String = "SystemLinkParam.xml" ' パラム用ファイル名(項目「g_BackUpResultFile」と同定数を定義)
    Public Const g_SystemLinkResult As String = "SystemLinkResult.xml" ' 結果用ファイル名(項目「g_BackUpResultFile」と同定数を定義)

    ' ロックファイルの接頭語('ex.「Lock_IZKKHIDOYUE」)
    Public Const LOCK_FILE_PREFIX As String = "Lock_"

    'ツール画面共通事項
    Public Const g_ErrorMsg001 As String = "ご利用可能なフォルダが存在しません。" & ChrW(13) & ChrW(10) & _
                                           "「データお預かり所」を使用してフォルダを作成してください。"
    ''' <summary>
    ''' ChrW of a constant and &amp; between constants are constant expressions in VB, which is why
    ''' the multi-line messages around here can still be declared Const.
    ''' </summary>
    Public Const g_ErrorMsg002 As String = "バックアップするフォルダが選択されていません。"
    Public Const g_ErrorMsg003 As String = "バックアップするファイルが選択されていません。"
    Public Const g_ErrorMsg004 As String = "スケジュールが選択されていません。"
    Public Const g_ErrorMsg005 As String = "バックアップの設定名が入力されていません。"
    Public Const g_ErrorMsg006 As String = "ダウンロードするファイルが選択されていません。"
    Public Const g_ErrorMsg007 As String = "前回指定した「初期値として表示するデータお預かり所のフォルダ」が存在しません。"
    Public Const g_ErrorMsg008 As String = "前回指定した「初期値として表示するダウンロード先フォルダ」が存在しません。"
    Public Const g_ErrorMsg009 As String = "前回指定した「イージーバックアップのバックアップ先フォルダ」が存在しません。"
    Public Const g_ErrorMsg010 As String = "選択したバックアップ設定を削除します。よろしいですか？"
    ''' <summary>
    ''' The text states the allowed day range of 1 to 31 but checks nothing itself. A day that falls
    ''' in range yet does not exist in its month has the separate text g_ErrorMsg016.
    ''' </summary>
    Public Const g_ErrorMsg011 As String = "登録できる日付は1日～31日までです。"
    Public Const g_ErrorMsg012 As String = "実行する日付に何も入力されていません。"
    Public Const g_ErrorMsg013 As String = "年が入力されていません。"
    Public Const g_ErrorMsg014 As String = "月が入力されていません。"
    Public Const g_ErrorMsg015 As String = "日が入力されていません。"
    Public Const g_ErrorMsg016 As String = "存在しない日付です。"
    ''' <summary>
    ''' The time range 0:00 to 23:59 means hours 0–23 and minutes 0–59. g_ErrorMsg018 and
    ''' g_ErrorMsg019 are the texts for an empty hour and an empty minute.
    ''' </summary>
    Public Const g_ErrorMsg017 As String = "登録できる時刻は0:00～23:59までです。"
    Public Const g_ErrorMsg018 As String = "時刻(時)が入力されていません。"
    Public Const g_ErrorMsg019 As String = "時刻(分)が入力されていません。"
    Public Const g_ErrorMsg020 As String = "曜日が選択されていません。"
    ''' <summary>
    ''' The CR LF pair splits this sentence partway through, so the dialog shows the line break
    ''' exactly there, whatever wrapping the dialog adds on top.
    ''' </summary>
    Public Const g_ErrorMsg021 As String = "ドラッグ＆ドロップはファイル１個し" & ChrW(13) & ChrW(10) & _
                                           "か対応していません。"
    Public Const g_ErrorMsg022 As String = "右クリックメニューから複数選択の起動は出来ません。" & ChrW(13) & ChrW(10) & _
                                           "もしくは、すでに起動しています。"

    'ファイルコピー共通
    Public Const g_ErrorMsg023 As String = "ダウンロードしたフォルダに同名のファイル（FileName）が存在します。" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "現在のファイル" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeOld" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "に次の新しいファイルを上書きしますか？" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeNew"
    ''' <summary>
    ''' As in g_ErrorMsg023, the words FileName, DateTimeOld and DateTimeNew are literal tokens, not
    ''' {0} items, so a caller fills them with String.Replace; String.Format would leave them
    ''' untouched. For example, Replace("FileName", "a.txt") turns （FileName） into （a.txt）.
    ''' </summary>
    Public Const g_ErrorMsg024 As String = "ダウンロード先に同名のファイル（FileName）が存在します。" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "現在のファイル" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeOld" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "に次の新しいファイルを上書きしますか？" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeNew"
    ''' <summary>
    ''' Drive is a literal token on the last line. Replacing it with "C" gives
    ''' "Cドライブの空き領域を増やしてください。". String.Replace is case-sensitive, so the token must be matched
    ''' exactly as Drive.
    ''' </summary>
    Public Const g_ErrorMsg025 As String = "RemoteBackUp:をインストールした" & ChrW(13) & ChrW(10) & _
                                           "ディスクの空き領域が足りません。 " & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "Driveドライブの空き領域を増やしてください。"

    ''' <summary>
    ''' This uses the same Drive token as g_ErrorMsg025, but its first line names the download
    ''' destination disk instead.
    ''' </summary>
    Public Const g_ErrorMsg026 As String = "ダウンロード先に指定した" & ChrW(13) & ChrW(10) & _
                                           "ディスクの空き領域が足りません。" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "Driveドライブの空き領域を増やしてください。"

    '認証時エラーメッセージ
    Public Const g_ErrorMsg027 As String = "ユーザーIDは半角英数字(最大80桁)で入力してください。"

    '認証時エラーメッセージ
    Public Const g_ErrorMsg029 As String = "ユーザーIDとパスワードは必須入力です。"

    'フォルダコピー共通
    Public Const g_ErrorMsg031 As String = "ダウンロードしたフォルダに同名のフォルダ（FolderName）が存在します。" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "現在のファイル" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeOld" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "に次の新しいファイルを上書きしますか？" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeNew"
    ''' <summary>
    ''' This is the folder form of g_ErrorMsg024: FolderName replaces FileName, while DateTimeOld
    ''' and DateTimeNew stay the same. The replacement steps for the file and folder texts therefore
    ''' differ only in the first token.
    ''' </summary>
    Public Const g_ErrorMsg032 As String = "ダウンロード先に同名のフォルダ（FolderName）が存在します。" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "現在のファイル" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeOld" & ChrW(13) & ChrW(10) & _
                                           "　" & ChrW(13) & ChrW(10) & _
                                           "に次の新しいファイルを上書きしますか？" & ChrW(13) & ChrW(10) & _
                                           "更新日時 DateTimeNew"

    'バックアップ、復旧共通
    Public Const g_ErrorMsg033 As String = "契約容量をオーバーするため、バックアップできません。" & ChrW(13) & ChrW(10) & _
                                           "契約容量の変更は「お預かり所」にてお申し込みください。"

    Public Const g_ErrorMsg034 As String = "バックアップに失敗しました。ネットワークが混雑している可能性があります。" & ChrW(13) & ChrW(10) & _
                                           "しばらくお待ちいただいてから、再度実行してください。"

    Public Const g_ErrorMsg035 As String = "バックアップを中止しました。"

    'クライアント起動時
    Public Const g_ErrorMsg036 As String = "ドラッグ＆ドロップはファイル、フォルダ１個しか対応していません。"

#End Region

#Region " 拡張定数 "
    ''' <summary>
    ''' pg1 and pg2 are literal tokens, and the messages from here to g_ErrorMsg042 expect a caller
    ''' to replace them with program names. Shown without replacement, they display pg1 and pg2 as
    ''' they are.
    ''' </summary>
    Public Const g_ErrorMsg037 As String = "pg1とpg2を同時に起動することは出来ません。" & ChrW(13) & ChrW(10) & "pg1が終了した後で実行してください。"
    Public Const g_ErrorMsg038 As String = "pg1が実行中のためpg2を起動することが出来ませんでした。"
    Public Const g_ErrorMsg039 As String = "別のpg1が実行中のためpg2を起動することが出来ませんでした。"
    Public Const g_ErrorMsg040 As String = "pg1はすでに起動しています。"
    Public Const g_ErrorMsg041 As String = "pg1はファイル１個しか対応していません。"
    Public Const g_ErrorMsg042 As String = "pg1はファイル、フォルダ１個しか対応していません。"
    Public Const g_ErrorMsg043 As String = "右クリックメニューはファイル１個しか対応していません。"
    Public Const g_ErrorMsg044 As String = "右クリックメニューはファイル、フォルダ１個しか対応していません。"
    Public Const g_ErrorMsg045 As String = "選択されたフォルダの場所が特定できません。" & ChrW(13) & ChrW(10) & "別のフォルダを選択してください。"
    Public Const g_ErrorMsg046 As String = "スケジュール名が入力されていません。"
    Public Const g_ErrorMsg047 As String = "選択したスケジュール設定を削除します。" & ChrW(13) & ChrW(10) & "よろしいですか？"
    Public Const g_ErrorMsg048 As String = "同じ名前のスケジュールが登録されています。"
    Public Const g_ErrorMsg049 As String = "選択したスケジュールは存在しません。"

    ''' <summary>
    ''' The CR LF pair here breaks the sentence in the middle, just before 違います, so the dialog shows
    ''' it on two lines.
    ''' </summary>
    Public Const g_ErrorMsg050 As String = "ユーザーID、またはパスワードが" & ChrW(13) & ChrW(10) & "違います。"
    Public Const g_ErrorMsg051 As String = "タウンロードが終了しました。"

    Public Const g_ErrorMsg052 As String = "暗証番号が違います。"
    Public Const g_ErrorMsg053 As String = "設定されている「データお預かり所」の" & ChrW(13) & ChrW(10) & "バックアップ先フォルダが存在しません。"

    Public Const g_ErrorMsg054 As String = "文書名を入力してください。"
    ''' <summary>
    ''' This and g_ErrorMsg059 state the same rule for the compression password, 1 to 8 half-width
    ''' alphanumeric characters. Only this one adds a request to change the setting, so an empty
    ''' password or a ninth character breaks the stated rule either way.
    ''' </summary>
    Public Const g_ErrorMsg055 As String = "圧縮時の暗号化パスワードは" & ChrW(13) & ChrW(10) & "半角英数字で１～８文字です。" & ChrW(13) & ChrW(10) & "設定を変更してください。"
    ''' <summary>
    ''' A limit of 50 full-width characters equals the 100 half-width characters of
    ''' MAX_LENGTH_FILE_NAME when each full-width character counts as two.
    ''' </summary>
    Public Const g_ErrorMsg056 As String = "文書名は全角50文字までになります。 "
    Public Const g_ErrorMsg057 As String = "コメントは全角50文字までになります。 "
    Public Const g_ErrorMsg058 As String = "起動時に暗証番号、またはID、パスワードを利用しない場合、データを盗まれる危険があります。" & ChrW(13) & ChrW(10) & "暗証番号、またはID、パスワードのご利用を強くお勧めします。"
    Public Const g_ErrorMsg059 As String = "圧縮時の暗号化パスワードは" & ChrW(13) & ChrW(10) & "半角英数字１～８文字です。"
    Public Const g_ErrorMsg060 As String = "認証に成功しました。"

    Public Const g_ErrorMsg061 As String = "スケジュールを登録できるバックアップ設定がありません。" & ChrW(13) & ChrW(10) & "バックアップ設定を作成してください。"
    Public Const g_ErrorMsg062 As String = "シャットダウン設定を有効にするとバックアップ終了後、" & ChrW(13) & ChrW(10) & "パソコンがシャットダウンされます。"
    Public Const g_ErrorMsg063 As String = "設定は保存されていません。よろしいですか？"
    Public Const g_ErrorMsg064 As String = "終了します。よろしいですか？"
    ''' <summary>
    ''' This is a composite format string for String.Format with three items: {0} document name, {1}
    ''' comment and {2} registration date, each on its own line followed by a CR LF. Passing fewer
    ''' than three arguments makes String.Format throw FormatException.
    ''' </summary>
    Public Const g_ErrorMsg065 As String = "以下のファイルを使用して復旧をおこないます。よろしいですか？" & ChrW(13) & ChrW(10) & _
                                           "文書名：{0}" & ChrW(13) & ChrW(10) & _
                                           "コメント：{1}" & ChrW(13) & ChrW(10) & _
                                           "登録日：{2}" & ChrW(13) & ChrW(10)
    Public Const g_ErrorMsg066 As String = "バックアップ処理の同時実行数が上限を超えたため、バックアップできませんでした。"

    Public Const g_ErrorMsg067 As String = "バックアップの設定が選択されていません。"
    Public Const g_ErrorMsg068 As String = "削除するファイルが選択されていません。"
    ''' <summary>
    ''' This one needs four arguments, {0} to {3}, with the file size in the fourth. Braces inside
    ''' an argument are harmless, because only the format string itself is parsed.
    ''' </summary>
    Public Const g_ErrorMsg069 As String = "データお預かり所に保存しているバックアップファイルを削除しますか？" & ChrW(13) & ChrW(10) & _
                                           "文書名：{0}" & ChrW(13) & ChrW(10) & _
                                           "コメント：{1}" & ChrW(13) & ChrW(10) & _
                                           "登録日：{2}" & ChrW(13) & ChrW(10) & _
                                           "ファイルサイズ：{3}" & ChrW(13) & ChrW(10)

    Public Const g_ErrorMsg070 As String = "選択されたバックアップ設定にネットワークフォルダが指定されています。" & ChrW(13) & ChrW(10) & _
                                           "スケジュール実行時にネットワークフォルダへアクセスできない場合は" & ChrW(13) & ChrW(10) & _
                                           "正しくバックアップされない可能性がありますので、ご確認ください。" & ChrW(13) & ChrW(10) & _
                                           "設定を登録してもよろしいですか？"
    ''' <summary>
    ''' This also takes four items, but {2} is a company ID and {3} a company name. An argument list
    ''' built for g_ErrorMsg069 would put a date and a size in those places.
    ''' </summary>
    Public Const g_ErrorMsg071 As String = "以下の内容で「顧問先BOX」に登録しますか？" & ChrW(13) & ChrW(10) & _
                                           "文書名：{0}" & ChrW(13) & ChrW(10) & _
                                           "コメント：{1}" & ChrW(13) & ChrW(10) & _
                                           "企業ID：{2}" & ChrW(13) & ChrW(10) & _
                                           "企業名：{3}" & ChrW(13) & ChrW(10)


#End Region

#Region " 顧問先BOX機能対応（ローカルツール対応） "
    ''' <summary>
    ''' The text offers two choices: 続行, which backs up and clears the transfer setting, and 除外,
    ''' which leaves those files out. g_ErrorMsg076 further down is the same text without the 除外
    ''' line.
    ''' </summary>
    Public Const g_ErrorMsg072 As String = "バックアップ対象のファイルの中に、ファイル転送を設定済みのものが存在します。" & ChrW(13) & ChrW(10) & _
                                           "バックアップを続行しますと、ファイル転送の設定が解除されます。" & ChrW(13) & ChrW(10) & _
                                           "[続行]…バックアップします。(ファイル転送設定は解除されます。)" & ChrW(13) & ChrW(10) & _
                                           "[除外]…ファイル転送設定済のファイルを除外してバックアップします。"
    Public Const g_ErrorMsg073 As String = "ファイル転送の設定が解除されますが、" & ChrW(13) & ChrW(10) & _
                                           "よろしいですか？"
    ''' <summary>
    ''' The text asks about "the following files" but holds no file list itself.
    ''' </summary>
    Public Const g_ErrorMsg074 As String = "ファイル転送を設定済のファイルは、バックアップの対象から除外されます。" & ChrW(13) & ChrW(10) & _
                                           "以下のファイルを除外してバックアップを実行しますか？"

    '顧問先BOX機能対応（その他機能でも使用）
    Public Const g_ErrorMsg075 As String = "対象のファイルは事務所にて使用中のため、" & ChrW(13) & ChrW(10) & _
                                           "バックアップすることはできません。"
#End Region

#Region " 20100521 エラー画面(メッセージ) "
    Public Const g_ErrorMsg076 As String = "バックアップ対象のファイルの中に、ファイル転送を設定済みのものが存在します。" & ChrW(13) & ChrW(10) & _
                                           "バックアップを続行しますと、ファイル転送の設定が解除されます。" & ChrW(13) & ChrW(10) & _
                                           "[続行]…バックアップします。(ファイル転送設定は解除されます。)"
#End Region

#Region " 20100528 Easyバックアップから起動時のエラーメッセージ "
    Public Const g_ErrorMsg077 As String = "指定されている「初期値として表示するデータお預かり所のフォルダ」が存在しません。"
    Public Const g_ErrorMsg078 As String = "指定されている「イージーバックアップのバックアップ先フォルダ」が存在しません。"
#End Region

#Region " クライアント「６お預かり所本体」機能対応（ローカルツール対応） "
    ''' <summary>
    ''' This is nearly the same as g_ErrorMsg075; they differ only in 側 and in where the comma and
    ''' line break fall. Each call site picks one wording by its name.
    ''' </summary>
    Public Const g_ErrorMsg079 As String = "対象のファイルは、事務所側にて使用中のため" & ChrW(13) & ChrW(10) & _
                                           "バックアップすることはできません。"
#End Region

#Region " 20110125 顧問先BOXのサイズ制限対応 "
    ''' <summary>
    ''' g_ErrorMsg080 adds a second line asking for the customer-box allowance to be raised, while
    ''' g_ErrorMsg081 is the first line on its own.
    ''' </summary>
    Public Const g_ErrorMsg080 As String = "割当量をオーバーするため、バックアップできません。" & ChrW(13) & ChrW(10) & _
                                           "顧問先BOXの割当量を増やしてください。"
    Public Const g_ErrorMsg081 As String = "割当量をオーバーするため、バックアップできません。"
#End Region

    ' 処理後の通信ログ(共通)
    Public Const g_CmUpLoadLogMsgOK As String = " OK(FTP)：アップロード"
    ''' <summary>
    ''' The communication-log texts begin with a space, so appending one directly after other text
    ''' leaves a gap. They name the channel in brackets: FTP for transfers and SOAP for information
    ''' requests and deletions.
    ''' </summary>
    Public Const g_CmUpLoadLogMsgNG As String = " NG(FTP)：アップロード"
    Public Const g_CmDownLoadLogMsgOK As String = " OK(FTP)：ダウンロード"
    Public Const g_CmDownLoadLogMsgNG As String = " NG(FTP)：ダウンロード"
    Public Const g_CmSoapLogMsgOK As String = " OK(SOAP)：情報取得"
    Public Const g_CmSoapLogMsgNG As String = " NG(SOAP)：情報取得"

    Public Const g_CmDeleteLogMsgOK As String = " OK(SOAP)：ファイル削除"
    Public Const g_CmDeleteLogMsgNG As String = " NG(SOAP)：ファイル削除"

    ' 通信エラー(共通)
    Public Const g_CmErrMsg999 As String = "err:999　　:"
    ''' <summary>
    ''' The error texts share a fixed layout: err:, a three-digit code, two full-width spaces and a
    ''' colon. That prefix is 12 columns wide when a full-width space counts as two (7 + 4 + 1),
    ''' which is why continuation lines such as the one in g_CmErrMsg002 start with 12 half-width
    ''' spaces.
    ''' </summary>
    Public Const g_CmErrMsg001 As String = "err:001　　:インターネットの接続に失敗しました。"
    ''' <summary>
    ''' g_CmErrMsg002 and g_CmErrMsg003 carry identical text, so only the code tells a reader which
    ''' failure occurred.
    ''' </summary>
    Public Const g_CmErrMsg002 As String = "err:002　　:サーバーが応答しません。" & ChrW(13) & ChrW(10) & _
                                           "            しばらくお待ちいただいてから、再度処理をおこなってください。"

    Public Const g_CmErrMsg003 As String = "err:003　　:サーバーが応答しません。" & ChrW(13) & ChrW(10) & _
                                           "            しばらくお待ちいただいてから、再度処理をおこなってください。"
    Public Const g_CmErrMsg004 As String = "err:004　　:キャンセルしました。"
    Public Const g_CmErrMsg005 As String = "err:005　　:FTPのURL形式エラーです。"
    Public Const g_CmErrMsg006 As String = "err:006　　:FTPがキャンセルされました。"
    Public Const g_CmErrMsg007 As String = "err:007　　:FTPの接続エラーです。"
    Public Const g_CmErrMsg008 As String = "err:008　　:FTPの送信エラーです。"
    Public Const g_CmErrMsg009 As String = "err:009　　:FTPのサーバエラーです。"
    Public Const g_CmErrMsg010 As String = "err:010　　:FTPのフォルダが見つかりません。"
    Public Const g_CmErrMsg011 As String = "err:011　　:FTPのファイルアクセスエラーです。"
    Public Const g_CmErrMsg012 As String = "err:012　　:システムエラーです。"

    ' ログインエラー
    Public Const g_Login_ERR_MISS_LOGIN As String = "err:013　　:ユーザーIDまたは、パスワードが違います。"
    ''' <summary>
    ''' Codes 013 to 033 continue the g_CmErrMsg numbering across the login, backup, restore,
    ''' folder-list, file-list, space and delete groups. Each code appears only once, even where the
    ''' wording repeats, as the authentication text does under 016, 020, 024, 027, 031 and 033.
    ''' </summary>
    Public Const g_Login_ERR_SHORT_CAPACITY As String = "err:014　　:「データお預かり所」のご利用申し込みが必要です。" & ChrW(13) & ChrW(10) & _
                                                        "            「データお預かり所」バナーからお申し込みください。"
    Public Const g_Login_ERR_NOTEXIST_FOLDER As String = "err:015　　:ご利用可能なフォルダがありません。" & ChrW(13) & ChrW(10) & _
                                                         "            「データお預かり所」を使用してフォルダを作成してください。"

    ' バックアップ時エラー
    Public Const g_Register_ERR_MISS_TICKET As String = "err:016　　:認証エラーが発生しました。" & ChrW(13) & ChrW(10) & _
                                                        "            ローカルツールを終了し、再度ログインしなおしてください。"
    ''' <summary>
    ''' The wording is the same as codes 015, 021, 025 and 028, so the code is what separates the
    ''' backup case from the others.
    ''' </summary>
    Public Const g_Register_ERR_NOTEXIST_FOLDER As String = "err:017　　:ご利用可能なフォルダがありません。" & ChrW(13) & ChrW(10) & _
                                                            "            「データお預かり所」を使用してフォルダを作成してください。"

    ''' <summary>
    ''' The text reports that the file may be infected by a virus, not that it is missing.
    ''' </summary>
    Public Const g_Register_ERR_FILE_NOTFOUND As String = "err:018　　:ファイルを登録できませんでした。" & ChrW(13) & ChrW(10) & _
                                                         "            このファイルはウイルスに感染している可能性があります。" & ChrW(13) & ChrW(10) & _
                                                         "            ファイルを確認の上、再度、実行してください。"

    Public Const g_Register_ERR_DISK_FULL As String = "err:019　　:契約容量をオーバーするため、バックアップできません。" & ChrW(13) & ChrW(10) & _
                                                       "            契約容量の変更は「データお預かり所」にてお申し込みください。"
    ' 復旧時エラー
    Public Const g_Restore_ERR_MISS_TICKET As String = "err:020　　:認証エラーが発生しました。" & ChrW(13) & ChrW(10) & _
                                                       "            ローカルツールを終了し、再度ログインしなおしてください。"
    Public Const g_Restore_ERR_NOTEXIST_FOLDER As String = "err:021　　:ご利用可能なフォルダがありません。" & ChrW(13) & ChrW(10) & _
                                                           "            「データお預かり所」を使用してフォルダを作成してください。"
    Public Const g_Restore_ERR_SHORT_CAPACITY As String = "err:022　　:「データお預かり所」が未契約です。"
    Public Const g_Restore_ERR_FILE_NOTFOUND As String = "err:023　　:「データお預かり所」にダウンロードするファイルが存在しません。"

    ' フォルダリストエラー
    Public Const g_FolderList_ERR_MISS_TICKET As String = "err:024　　:認証エラーが発生しました。" & ChrW(13) & ChrW(10) & _
                                                          "            ローカルツールを終了し、再度ログインしなおしてください。"
    Public Const g_FolderList_ERR_NOTEXIST_FOLDER As String = "err:025　　:ご利用可能なフォルダが存在しません。" & ChrW(13) & ChrW(10) & _
                                                              "            「データお預かり所」を使用してフォルダを作成してください。"
    Public Const g_FolderList_ERR_SHORT_CAPACITY As String = "err:026　　:「データお預かり所」が未契約です。"

    ' ファイルリストエラー
    Public Const g_GetFileList_ERR_MISS_TICKET As String = "err:027　　:認証エラーが発生しました。" & ChrW(13) & ChrW(10) & _
                                                           "            ローカルツールを終了し、再度ログインしなおしてください。"
    Public Const g_GetFileList_ERR_NOTEXIST_FOLDER As String = "err:028　　:ご利用可能なフォルダがありません。" & ChrW(13) & ChrW(10) & _
                                                               "            「データお預かり所」を使用してフォルダを作成してください。"
    Public Const g_GetFileList_ERR_FILE_NOTFOUND As String = "err:029　　:「データお預かり所」にダウンロードするファイルが存在しません。"
    Public Const g_GetFileList_ERR_SHORT_CAPACITY As String = "err:030　　:「データお預かり所」が未契約です。"

    ' 容量チェックエラー
    Public Const g_GetUsedSpace_ERR_MISS_TICKET As String = "err:031　　:認証エラーが発生しました。" & ChrW(13) & ChrW(10) & _
                                                            "            ローカルツールを終了し、再度ログインしなおしてください。"

    Public Const g_GetUsedSpace_ERR_SHORT_CAPACITY As String = "err:032　　:「データお預かり所」が未契約です。"

    ' ファイル削除エラー
    Public Const g_DeleteFileFTP_ERR_MISS_TICKET As String = "err:033　　:認証エラーが発生しました。" & ChrW(13) & ChrW(10) & _
                                                             "            ローカルツールを終了し、再度ログインしなおしてください。"

    ''' <summary>
    ''' The g_CmErrMsg series resumes at 034, after the operation-specific codes that ended at 033.
    ''' </summary>
    Public Const g_CmErrMsg034 As String = "err:034　　:指定されたファイルはウィルスに侵されている可能性があるため、保存されませんでした。"
    Public Const g_CmErrMsg035 As String = "err:035　　:イージーバックアップのバックアップ先に指定されたフォルダが存在しません。" & ChrW(13) & ChrW(10) & _
                                           "            バックアップ先フォルダが指定されていないか、もしくは削除された可能性があります。"
    Public Const g_CmErrMsg036 As String = "err:036　　:バックアップするファイルの容量が0バイトです。"
    ''' <summary>
    ''' The limit of 50 full-width characters including the extension matches g_WkErr010LogMsg and
    ''' the 100 half-width characters of MAX_LENGTH_FILE_NAME.
    ''' </summary>
    Public Const g_CmErrMsg037 As String = "err:037　　:ファイル名が全角50文字を超えています。（拡張子含む） "
    Public Const g_CmErrMsg038 As String = "err:038　　:大変ご迷惑をおかけしております。" & ChrW(13) & ChrW(10) & _
                                           "            「データお預かり所」はただいまメンテナンス中です。"

    Public Const g_CmErrMsg039 As String = "err:039　　:指定されたファイルは空き容量が不足していたか、ファイルがロックされていたため、保存できませんでした。"

#Region " 顧問先BOX機能対応（ローカルツール対応） "
    ' 顧問先BOX機能対応
    ' 顧問先使用権のないクライアントの場合
    Public Const g_CmErrMsg040 As String = "err:040    :顧問先使用権がありません。"
    ' 存在しない顧問先企業IDの情報を登録しようとした場合
    Public Const g_CmErrMsg041 As String = "err:041    :指定した顧問先IDは登録されていません。"
    ' 顧問先BOXを利用しようとした「開き手:事務所利用者」がいた場合
    Public Const g_CmErrMsg042 As String = "err:042    :事務所利用者は本機能を使用できません。"
    ' 顧問先BOXの容量が割り当てていない顧問先企業の場合
    Public Const g_CmErrMsg043 As String = "err:043    :顧問先BOXの容量が割当されていません。"
    ' ファイル転送に設定されているファイルの場合
    Public Const g_CmErrMsg044 As String = "err:044    :ファイル転送の設定が行われていたため、ファイルをバックアップできませんでした。"

#End Region

#Region " 20110125 顧問先BOXのサイズ制限対応 "
    ''' <summary>
    ''' These are the texts of g_ErrorMsg080 and g_ErrorMsg081 with a code in front. Codes 040 to
    ''' 044 above use four half-width spaces after the code instead of two full-width ones, and both
    ''' come to the same four columns.
    ''' </summary>
    Public Const g_CmErrMsg045 As String = "err:045　　:割当量をオーバーするため、バックアップできません。" & ChrW(13) & ChrW(10) & _
                                           "            顧問先BOXの割当量を増やしてください。"

    Public Const g_CmErrMsg046 As String = "err:046　　:割当量をオーバーするため、バックアップできません。"
#End Region

    ' バックアップ結果ログ用定数

    Public Const g_WkUpLoadLogMsgOK As String = "◎バックアップが正常に終了しました。"
    ''' <summary>
    ''' Result lines start with ◎ for success and ● for failure, so the outcome shows in the first
    ''' character. Each operation has one success text and one failure text.
    ''' </summary>
    Public Const g_WkDownLoadLogMsgOK As String = "◎ダウンロードが正常に終了しました。"
    Public Const g_WkDeleteLogMsgOK As String = "◎削除が正常に終了しました。"
    Public Const g_WkUpLoadLogMsgNG As String = "●バックアップに失敗しました。"
    Public Const g_WkDownLoadLogMsgNG As String = "●ダウンロードに失敗しました。"
    Public Const g_WkDeleteLogMsgNG As String = "●削除に失敗しました。"
    ''' <summary>
    ''' Each label is 16 columns wide and ends in ：, counting a full-width character as two, so the
    ''' values written after the labels line up. g_WkSpaceLogMsg is 8 full-width spaces and indents
    ''' continuation lines to the same column.
    ''' </summary>
    Public Const g_WkCpMotoLogMsg As String = "コピー元　　　："
    Public Const g_WkSpaceLogMsg As String = "　　　　　　　　"
    Public Const g_WkDlSakiLogMsg As String = "ダウンロード先："
    Public Const g_WkCpSakiLogMsg As String = "コピー先　　　："
    Public Const g_WkDlMotoLogMsg As String = "ダウンロード元："
    ''' <summary>
    ''' g_WkUlSakiLogMsg holds the same text as g_WkCpSakiLogMsg, and g_WkUlMotoLogMsg the same as
    ''' g_WkCpMotoLogMsg, so upload and copy lines read alike in the log.
    ''' </summary>
    Public Const g_WkUlSakiLogMsg As String = "コピー先　　　："
    Public Const g_WkUlMotoLogMsg As String = "コピー元　　　："
    Public Const g_WkDelLogMsg As String = "削除　　　　　："
    Public Const g_WkCompLogMsg As String = "圧縮　　　　　："
    ''' <summary>
    ''' Two full-width characters, three letters and seven half-width spaces give 4 + 3 + 7 columns,
    ''' plus 2 for ：, which makes the same 16 columns as the other labels.
    ''' </summary>
    Public Const g_WkDownLogMsg As String = "自動OFF       ："
    Public Const g_WkKaitoLogMsg As String = "解凍　　　　　："
    ''' <summary>
    ''' する and しない are the two values written after the compression, automatic-off and decompression
    ''' labels.
    ''' </summary>
    Public Const g_WkChkLogMsgOn As String = "する"
    Public Const g_WkChkLogMsgNone As String = "しない"
    ''' <summary>
    ''' g_WkErr000LogMsg and g_WkErr007LogMsg stop at the colon with no reason, so any detail comes
    ''' from what is appended after them. The other status texts carry a fixed reason.
    ''' </summary>
    Public Const g_WkErr000LogMsg As String = "状態　　　　　："
    Public Const g_WkErr001LogMsg As String = "状態　　　　　：通信中断"
    Public Const g_WkErr002LogMsg As String = "状態　　　　　：ユーザー指示"
    Public Const g_WkErr003LogMsg As String = "状態　　　　　：システムエラー"
    Public Const g_WkErr004LogMsg As String = "状態　　　　　：バックアップファイルが存在しません。"
    Public Const g_WkErr005LogMsg As String = "状態　　　　　：情報取得処理に失敗しました。"
    Public Const g_WkErr006LogMsg As String = "状態　　　　　：契約ディスク容量が足りません。"
    Public Const g_WkErr007LogMsg As String = "状態　　　　　："
    Public Const g_WkErr008LogMsg As String = "状態　　　　　：バックアップフォルダが存在しません。"
    Public Const g_WkErr009LogMsg As String = "状態　　　　　：バックアップ先フォルダが削除された可能性があります。"
    Public Const g_WkErr010LogMsg As String = "状態　　　　　：ファイル名が全角50文字を超えています。（拡張子含む） "
    Public Const g_WkErr011LogMsg As String = "状態　　　　　：ファイル転送の設定が行われていたため、ファイルをバックアップできませんでした。"
    Public Const g_WkErr012LogMsg As String = "状態　　　　　：事務所側にて使用中のため、ファイルをバックアップできませんでした。"
    Public Const g_WkErr013LogMsg As String = "状態　　　　　：割当量が足りません。"


    ' フォルダコピー関連定数

    Public Const g_FolderMarugoto As String = "フォルダまるごと"

    ''' <summary>
    ''' The text carries its own full-width brackets, so nothing needs to be added around it when it
    ''' is appended.
    ''' </summary>
    Public Const g_subFolderCopy As String = "（サブフォルダもコピー）"

    ' バックアップ終了 Messageボックス用定数

    Public Const g_ResultMsgBackUpOK As String = "のバックアップは" & ChrW(13) & ChrW(10) & _
                                                 "正常に終了しています。"
    ''' <summary>
    ''' These texts begin with の, so they read as a sentence only after a name. For example, "設定A"
    ''' &amp; g_ResultMsgBackUpOK gives 設定Aのバックアップは, a line break, then 正常に終了しています。
    ''' </summary>
    Public Const g_ResultMsgBackUpNG As String = "のバックアップに" & ChrW(13) & ChrW(10) & _
                                                  "失敗しました。再度、実行し" & ChrW(13) & ChrW(10) & _
                                                  "てください。"
    ''' <summary>
    ''' A partial failure has its own four-line text, kept apart from the OK and NG forms, and asks
    ''' the user to read the execution log.
    ''' </summary>
    Public Const g_ResultMsgBackUpPartOfNg As String = "のバックアップは" & ChrW(13) & ChrW(10) & _
                                                       "一部失敗しました。" & ChrW(13) & ChrW(10) & _
                                                       "ローカルツールを起動して、" & ChrW(13) & ChrW(10) & _
                                                       "実行ログを確認してください。"

    ' バックアップ用メッセージ定数
    Public Const g_BkMsg001 As String = "バックアップの終了"
    ''' <summary>
    ''' g_BkMsg001, g_BkMsg003 and g_BkMsg005 have no closing 。, while g_BkMsg002, g_BkMsg004 and
    ''' g_BkMsg006 do. g_BkMsg006 and g_BkMsg007 add the 50-character name rule, written with
    ''' full-width digits.
    ''' </summary>
    Public Const g_BkMsg002 As String = "バックアップが終了しました。"
    Public Const g_BkMsg003 As String = "一部のバックアップが失敗しました"
    Public Const g_BkMsg004 As String = "一部のバックアップが失敗しました。"
    Public Const g_BkMsg005 As String = "バックアップが失敗しました"
    Public Const g_BkMsg006 As String = "バックアップが失敗しました。" & ChrW(13) & ChrW(10) & _
                                        "（ファイル名又はフォルダ名が全角５０文字を" & ChrW(13) & ChrW(10) & _
                                        "超えるものはバックアップできません。）"
    Public Const g_BkMsg007 As String = "一部のバックアップが失敗しました。" & ChrW(13) & ChrW(10) & _
                                        "（ファイル名が全角５０文字を超えるものは" & ChrW(13) & ChrW(10) & _
                                        " バックアップできません。）"
    Public Const g_BkMsg008 As String = "エラー"

    ' Backツールの圧縮処理

    Public Const g_BkMsg009 As String = "圧縮が中断されました。" & ChrW(13) & ChrW(10) & _
                                        "意図しない中断の場合はディスクの空き領域が足りない可能性があります。"

    ' Backツールの圧縮処理
    Public Const g_BkMsg010 As String = "データお預かり所をインストールしたディスクの空き領域が足りません。"

    ' Backツールの圧縮処理
    Public Const g_BkMsg011 As String = "バックアップするファイルが存在しません。"


#Region " 20100304 拡張定数 "
    ' 最適化バックアップチェックのアップロード先フォルダ名称用
    Public Const g_PrefixUpLoadFileName As String = "RB"
#End Region

#Region " 20110120 定数の追加 "
    ' WebServiceのdefaultTimeOut値(ミリ秒)
    Public Const g_WebServiceDefTimeOut As Integer = 300000
#End Region
    ' バックアップファイル名の最大文字数(半角文字での最大文字数)の定数設定
    Public Const MAX_LENGTH_FILE_NAME As Integer = 100

    ' 例外発生時のファイル名
    Public Const DEBUG_FILE_NAME As String = "Exception.txt"

#Region " 色の設定 "

    ' 一覧ヘッダーの背景色
    Public Shared g_GridHeaderBackColor As Color = Color.DarkGray
    ' 一覧ヘッダーの文字色
    Public Shared g_GridHeaderForeColor As Color = Color.Black

#End Region

End Class
