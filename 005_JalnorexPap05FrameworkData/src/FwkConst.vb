''' <summary>
''' フレームワーク共通定数。別名を持つ列挙子は同じ値をとる。
''' </summary>
Public NotInheritable Class FwkConst

    ''' <summary>
    ''' The private constructor prevents instances; the class only holds nested enums.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 実行形態（レジストリ SystemInfo\LocalType の数値）。
    ''' 0 以下はクライアントアップデートの対象（Pap05Main）。2,3 はモバイル持出の判定をしない。
    ''' </summary>
    Public Enum LocalType
        ''' <summary>LANクライアント</summary>
        localOnly = 0
        ''' <summary>
        ''' Aliases share one value, so they compare equal; Enum.ToString on such a value may return
        ''' any of its names, so never rely on the name that comes back.
        ''' </summary>
        SinkiLocal = 0
        Client = 0
        vLocalClient = 0
        ''' <summary>サーバ</summary>
        Server = 1
        vLocalServer = 1
        ''' <summary>ローカル運用</summary>
        Local = 2
        MasterLocal = 2
        ''' <summary>モバイル</summary>
        Mobile = 3
        Guest = 3
        vLocalMobile = 3
        ''' <summary>リモートステーション</summary>
        remocon = 4
        RS = 4
        vLocalRemote = 4
        ''' <summary>保護用（親）</summary>
        protectionSinkRoot = 5
        MasterTestLocal = 5
        ''' <summary>保護用（子）</summary>
        protectionSinkLeaves = 6
        MasterTestAsibetsu = 6
    End Enum

    ''' <summary>画面の開き方</summary>
    Public Enum FormOpenMode
        ''' <summary>
        ''' These values are implicit (0 to 4), so inserting or reordering members changes the
        ''' stored numbers.
        ''' </summary>
        Open
        OpenReplace
        OpenAppend
        OpenDialog
        Window
    End Enum

    ''' <summary>個人情報ログ区分</summary>
    Public Enum PersonalInfoLogKbn
        ''' <summary>
        ''' These are implicit values 0 to 8; the order matters wherever the number is stored.
        ''' </summary>
        PersonalInfoLogKbn_Start
        PersonalInfoLogKbn_End
        PersonalInfoLogKbn_Out
        PersonalInfoLogKbn_In
        PersonalInfoLogKbn_Data
        PersonalInfoLogKbn_Delete
        PersonalInfoLogKbn_Copy
        PersonalInfoLogKbn_Backup
        PersonalInfoLogKbn_Restore
    End Enum

    ''' <summary>接続先データベース（Pap05 以外はログDB）</summary>
    Public Enum DataBaseType
        ''' <summary>
        ''' Both members are 0; no other database is listed here.
        ''' </summary>
        Pap05 = 0
        Pap05DB = 0
    End Enum

    ''' <summary>財務システム区分</summary>
    Public Enum ZaiSystemKbn
        IsNotZaimu = 0
        IsZaimu = 1
    End Enum

    ''' <summary>年末調整・給与セット区分（SystemInfo.NkyuyoSetKbn "0"/"1"）</summary>
    Public Enum NkyuyoSetKbn
        None = 0
        NoValid = 1
    End Enum

    ''' <summary>電子申告パッケージID（名前でライセンス行と照合する）</summary>
    Public Enum PackageID
        ''' <summary>
        ''' Members are numbered 0 to 5 implicitly, and renaming one changes which licence row it
        ''' matches.
        ''' </summary>
        Hts
        Kkt
        Nen
        Npc
        Zps
        Szk
    End Enum

    ''' <summary>オプションライセンス状態</summary>
    Public Enum OptionLicenceKbn
        ''' <summary>未契約</summary>
        None = 0
        ''' <summary>
        ''' UnRegistered is an alias of None, Registered and Valid are aliases of HasLicence, and
        ''' Tokigiregire (2) has no alias.
        ''' </summary>
        UnRegistered = 0
        ''' <summary>契約中</summary>
        HasLicence = 1
        Registered = 1
        Valid = 1
        ''' <summary>期限切れ</summary>
        Tokigiregire = 2
    End Enum

    ''' <summary>ライセンス・機能権限区分</summary>
    Public Enum LicenceFuncPermissionKbn
        ''' <summary>
        ''' Allow and HasLicenceHasFuncPermission are both 2, so a licence with function permission
        ''' and "allowed" cannot be told apart.
        ''' </summary>
        NoLicence = 0
        HasLicence = 1
        HasLicenceHasFuncPermission = 2
        Allow = 2
    End Enum

    ''' <summary>顧問先ID重複区分</summary>
    Public Enum DuplicateKomonsakiIDFlg
        ''' <summary>
        ''' These are implicit values 0 to 2, in order of increasing match.
        ''' </summary>
        UNMATCHED
        GROUPMATCHED
        ALLMATCHED
    End Enum

    ''' <summary>顧問先区分（Komonsaki.Kubun）</summary>
    Public Enum KomonsakiKubun
        Hojin = 0
        Kojin = 1
    End Enum

    ''' <summary>事務所連携区分</summary>
    Public Enum JimushoRenkeiKbn
        None = 0
        Use = 1
    End Enum

    ''' <summary>顧問先連携状態（DB値 "0"/"1"）</summary>
    Public Enum KomonsakiRenkeiStatus
        ''' <summary>
        ''' The numeric values match the DB strings, so "1" converted to Integer gives Komplete,
        ''' which is the same value as Renkei.
        ''' </summary>
        NoNyuryoku = 0
        NotRenkei = 0
        Komplete = 1
        Renkei = 1
    End Enum

    ''' <summary>顧問先連携更新区分</summary>
    Public Enum KomonsakiRenkeiUpdateKbn
        ''' <summary>
        ''' These are implicit values 0 to 2.
        ''' </summary>
        None
        Update
        Delete
    End Enum

    ''' <summary>ひろば会員区分</summary>
    Public Enum HirobaMember
        None = 0
        Use = 1
    End Enum

    ''' <summary>ひろばログイン状態</summary>
    Public Enum HirobaLoginSetting
        None
        All
    End Enum

    ''' <summary>ゆりかご会員区分</summary>
    Public Enum YurikagoMember
        None = 0
        Member = 1
        ''' <summary>
        ''' UsageShinseisho (2) has no alias and sits above Member.
        ''' </summary>
        UsageShinseisho = 2
    End Enum

    ''' <summary>ゆりかごログイン状態</summary>
    Public Enum YurikagoLoginSetting
        ''' <summary>
        ''' These are implicit values 0 to 2.
        ''' </summary>
        None
        Customer
        CustomerAndLogin
    End Enum

    ''' <summary>マイナンバーロック状態</summary>
    Public Enum MyNumberLockStatus
        ''' <summary>
        ''' These are implicit values 0 to 4, so NotLocked is the default of an unset field.
        ''' </summary>
        NotLocked
        AllLocked
        BatchLogLocked
        LogLocked
        UnInstalled
    End Enum

    ''' <summary>文字寄せ</summary>
    Public Enum TextHAlign
        ''' <summary>
        ''' These names are lower case, unlike the other enums.
        ''' </summary>
        left = 0
        right = 1
        center = 2
    End Enum

    ''' <summary>チェックデジット判定結果</summary>
    Public Enum CheckDigitKbn
        GoodCheckDigit = 0
        ''' <summary>
        ''' Error and Not are VB keywords, so they need brackets when declared.
        ''' </summary>
        [Error] = 1
        [Not] = 2
    End Enum

    ''' <summary>シートの項目ヘルプ種別（0:シートごと、1:列ごと、2:行ごと）</summary>
    Public Enum SheetHelpKind
        ''' <summary>
        ''' Each of 0, 1 and 2 has two names; ColHead (3) and RohHead (4) have none, and the summary
        ''' does not list them.
        ''' </summary>
        All = 0
        EachSheet = 0
        Col = 1
        EachColumn = 1
        Row = 2
        EachRow = 2
        ColHead = 3
        RohHead = 4
    End Enum

    ''' <summary>マルチロウシートの項目ヘルプ種別（0:シートごと、1:セルごと）</summary>
    Public Enum MultiRowSheetHelpKind
        ''' <summary>
        ''' Four names share 0 and three share 1, so code written against any of the naming sets
        ''' gets the same values.
        ''' </summary>
        All = 0
        SHEET = 0
        GridEtc = 0
        HelpKindOneSheetForOne = 0
        CELL = 1
        GridItem = 1
        HelpKindOneCellForOne = 1
    End Enum

End Class
