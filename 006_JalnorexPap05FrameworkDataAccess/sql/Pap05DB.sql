-- Pap05DB: schema and seed of the framework database (office "Jalnorex00").
-- Users: "u1" (office user, administrator) and "k1" (client user), both with password "pw".
-- Clients: 00001 (NaibuID 1 = 2024, 2 = 2025) and 00002 (NaibuID 3 = 2024, 4 = 2025); NaibuID 4 has no
-- Nen basic data, so the prior-year walk-back leads to 3. No row makes a licence or trial check pass.

CREATE TABLE M_FwkSystemInfo (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  ePAPSetupFlg bit NOT NULL DEFAULT 0,
  DwldSetupFlg bit NOT NULL DEFAULT 0,
  LowCostFlg bit NOT NULL DEFAULT 0,
  LowCostKomonsakiCount int NOT NULL DEFAULT 0,
  NkyuyoSetKbn nvarchar(1) NULL,
  NkyuyoSystemKbn nvarchar(1) NULL,
  RemoteKbn nvarchar(1) NULL,
  NetNaviShowFlg bit NOT NULL DEFAULT 0,
  ClientDownloadFlg bit NOT NULL DEFAULT 0,
  UpdateNoticeKbn bit NOT NULL DEFAULT 0,
  KomonsakiLicense int NOT NULL DEFAULT 0,
  KomonsakiFromKigen datetime NULL,
  KomonsakiToKigen datetime NULL,
  KomonsakiRenkeiKbn nvarchar(1) NULL,
  KomonsakiRenkeiID nvarchar(50) NULL,
  KomonsakiRenkeiPassword nvarchar(200) NULL
);

CREATE TABLE M_FwkSystemControl (
  JimushoID nvarchar(10) NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  SubSystemName nvarchar(100) NULL,
  TrialFlg bit NOT NULL DEFAULT 0,
  LicenseCount int NOT NULL DEFAULT 0,
  FromKigen datetime NULL,
  ToKigen datetime NULL,
  PRIMARY KEY (JimushoID, SubSystemID)
);

CREATE TABLE M_ZaiSystemInfo (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  SystemKbn nvarchar(10) NULL,
  SystemName nvarchar(100) NULL,
  Option1 bit NOT NULL DEFAULT 0, Option1ToKigen datetime NULL,
  Option2 bit NOT NULL DEFAULT 0, Option2ToKigen datetime NULL,
  Option3 bit NOT NULL DEFAULT 0, Option3ToKigen datetime NULL,
  Option4 bit NOT NULL DEFAULT 0, Option4ToKigen datetime NULL,
  Option5 bit NOT NULL DEFAULT 0, Option5ToKigen datetime NULL
);

CREATE TABLE M_FwkUser (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  UserName nvarchar(60) NULL,
  UserNameRyakusyo nvarchar(20) NULL,
  Password nvarchar(50) NULL,
  AdminiPermission bit NOT NULL DEFAULT 0,
  KomonsakiUserKbn bit NOT NULL DEFAULT 0,
  FuncPermissionFlg bit NOT NULL DEFAULT 0,
  KomonsakiPermissionFlg bit NOT NULL DEFAULT 0,
  WindowsAccount nvarchar(100) NULL,
  WindowsPassword nvarchar(100) NULL,
  KeiriSystemKbn int NOT NULL DEFAULT 0,
  InternalID nvarchar(50) NULL,
  MobileState bit NOT NULL DEFAULT 0,
  PrintItemSettingKbn nvarchar(1) NULL,
  ZaiUserSetteiMenuKbn nvarchar(1) NULL,
  NkyUserSetteiMenuKbn nvarchar(1) NULL,
  SupplyOrderFlg bit NULL,
  SupplyOrderID nvarchar(50) NULL,
  SupplyOrderPassword nvarchar(200) NULL,
  HirobaMemberSetting int NULL,
  HirobaUserID nvarchar(100) NULL,
  HirobaPassword nvarchar(200) NULL,
  KomonsakiBoxMember bit NOT NULL DEFAULT 0,
  YurikagoMemberSetting int NULL,
  YurikagoUserID nvarchar(100) NULL,
  YurikagoPassword nvarchar(200) NULL,
  Informationfingerveins nvarchar(max) NULL, Informationfingerveins2 nvarchar(max) NULL,
  Informationfingerveins3 nvarchar(max) NULL, Informationfingerveins4 nvarchar(max) NULL,
  Informationfingerveins5 nvarchar(max) NULL, Informationfingerveins6 nvarchar(max) NULL,
  Informationfingerveins7 nvarchar(max) NULL, Informationfingerveins8 nvarchar(max) NULL,
  Informationfingerveins9 nvarchar(max) NULL, Informationfingerveins10 nvarchar(max) NULL,
  Comments nvarchar(100) NULL, Comments2 nvarchar(100) NULL, Comments3 nvarchar(100) NULL,
  Comments4 nvarchar(100) NULL, Comments5 nvarchar(100) NULL, Comments6 nvarchar(100) NULL,
  Comments7 nvarchar(100) NULL, Comments8 nvarchar(100) NULL, Comments9 nvarchar(100) NULL,
  Comments10 nvarchar(100) NULL,
  PRIMARY KEY (JimushoID, UserID)
);

CREATE TABLE T_FwkLoginUser (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  TerminalGuid nvarchar(50) NOT NULL,
  TerminalName nvarchar(100) NULL,
  LoginAccount nvarchar(100) NULL,
  LoginTime datetime NULL,
  PollingTime datetime NULL,
  PRIMARY KEY (JimushoID, UserID)
);

CREATE TABLE T_FwkLogOffInfo (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  NaibuID int NOT NULL,
  PRIMARY KEY (JimushoID, UserID)
);

CREATE TABLE M_FwkBackupInfo (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  ExecutionChk bit NOT NULL DEFAULT 0
);

CREATE TABLE T_FwkSubSystemPermission (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  UpdateUserID nvarchar(20) NULL,
  PRIMARY KEY (JimushoID, UserID, SubSystemID)
);

CREATE TABLE M_FwkFuncList (
  FuncID nvarchar(20) NOT NULL PRIMARY KEY,
  FuncName nvarchar(100) NULL,
  PermissionFlg bit NOT NULL DEFAULT 1,
  UseMobile bit NOT NULL DEFAULT 0,
  ManagerFlg bit NOT NULL DEFAULT 0
);

CREATE TABLE T_FwkFuncPermission (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  FuncID nvarchar(20) NOT NULL,
  PRIMARY KEY (JimushoID, UserID, FuncID)
);

CREATE TABLE T_FwkKomonsakiPermission (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  PRIMARY KEY (JimushoID, UserID, KomonsakiID)
);

CREATE TABLE M_CmmOptionLicenceInfo (
  JimushoID nvarchar(10) NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  OptionLicenceID nvarchar(20) NOT NULL,
  SubSystemName nvarchar(100) NULL,
  SubSystemSortNumber int NOT NULL DEFAULT 0,
  OptionLicenceName nvarchar(100) NULL,
  IsVersionInfoDisplay bit NOT NULL DEFAULT 0,
  IsOptionLicenceInfoDisplay bit NOT NULL DEFAULT 0,
  SortNumber int NOT NULL DEFAULT 0,
  FromKigen datetime NULL,
  ToKigen datetime NULL,
  LicenceType nvarchar(1) NULL,
  UpdateUserID nvarchar(20) NULL,
  PRIMARY KEY (JimushoID, SubSystemID, OptionLicenceID)
);

CREATE TABLE M_FwkDssLicenceInfo (
  JimushoID nvarchar(10) NOT NULL,
  PackageID nvarchar(10) NOT NULL,
  DataVersion int NOT NULL,
  PRIMARY KEY (JimushoID, PackageID, DataVersion)
);

CREATE TABLE T_FwkVersionControl (
  JimushoID nvarchar(10) NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  DataVersion int NOT NULL,
  Revision nvarchar(20) NULL,
  DisplayVersion nvarchar(50) NULL,
  ConvertJudgeDate datetime NULL,
  UpdateHistory nvarchar(max) NULL,
  PRIMARY KEY (JimushoID, SubSystemID, DataVersion)
);

CREATE TABLE T_FwkExclusion (
  ExclusionGuid nvarchar(50) NOT NULL,
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NULL,
  NaibuID int NOT NULL DEFAULT 0,
  FromNendo datetime NULL,
  ToNendo datetime NULL,
  SystemFromNendo datetime NULL,
  SystemToNendo datetime NULL,
  SubSystemID nvarchar(10) NULL,
  DetailesFuncID nvarchar(20) NULL,
  RegistTime datetime NULL
);

CREATE TABLE T_FwkMobileControl (
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  IsTounen bit NOT NULL DEFAULT 0,
  IsExcludeMyNumber bit NOT NULL DEFAULT 0,
  CheckOutTime datetime NULL,
  PRIMARY KEY (JimushoID, KomonsakiID)
);

CREATE TABLE M_FwkSaibanList (
  JimushoID nvarchar(10) NOT NULL,
  NumberKey nvarchar(50) NOT NULL,
  CurrentNumber int NOT NULL DEFAULT 0,
  PRIMARY KEY (JimushoID, NumberKey)
);

CREATE TABLE M_CmmPersonalInfoLogInfo (
  JimushoID nvarchar(10) NOT NULL,
  Nendo int NOT NULL,
  RirekiID int NOT NULL,
  Shoribi datetime NULL,
  UserName nvarchar(60) NULL,
  SearchUserName nvarchar(60) NULL,
  KomonsakiName nvarchar(200) NULL,
  ShoriNendo nvarchar(20) NULL,
  Shori nvarchar(100) NULL,
  Naiyo nvarchar(max) NULL,
  UserID nvarchar(20) NULL,
  AccountName nvarchar(100) NULL,
  LastUpdateUserID nvarchar(20) NULL,
  LastUpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, Nendo, RirekiID)
);

CREATE TABLE M_CmmPersonalInfoLogSaibanList (
  JimushoID nvarchar(10) NOT NULL,
  Nendo int NOT NULL,
  CurrentNumber int NOT NULL DEFAULT 0,
  PRIMARY KEY (JimushoID, Nendo)
);

CREATE TABLE M_FwkMessageInfo (
  MessageID nvarchar(100) NOT NULL PRIMARY KEY,
  MessageTitle nvarchar(100) NULL,
  MessageContents nvarchar(max) NULL,
  MessageLevel int NOT NULL DEFAULT 0,
  CustomBottomText1 nvarchar(50) NULL,
  CustomBottomText2 nvarchar(50) NULL,
  CustomBottomText3 nvarchar(50) NULL,
  CustomBottomText4 nvarchar(50) NULL,
  MessageIsHTML bit NOT NULL DEFAULT 0,
  OutputSize int NOT NULL DEFAULT 0,
  ButtonInitFocus int NOT NULL DEFAULT 0
);

CREATE TABLE T_FwkMessageBoard (
  JimushoID nvarchar(10) NOT NULL,
  MessageBoardGUID nvarchar(50) NOT NULL,
  UserID nvarchar(20) NULL,
  Title nvarchar(100) NULL,
  JimushoUserContents nvarchar(max) NULL,
  KomonsakiUserContents nvarchar(max) NULL,
  JimushoNameAddKbn bit NOT NULL DEFAULT 0,
  EntryDate datetime NULL,
  UpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, MessageBoardGUID)
);

CREATE TABLE T_FwkMessageBoardUser (
  JimushoID nvarchar(10) NOT NULL,
  MessageBoardGUID nvarchar(50) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  KidokuKbn bit NOT NULL DEFAULT 0,
  PRIMARY KEY (JimushoID, MessageBoardGUID, UserID)
);

CREATE TABLE M_CmmSideMenuInfo (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  FormID nvarchar(100) NOT NULL,
  SortNumber int NOT NULL DEFAULT 0,
  UpdateUserID nvarchar(20) NULL
);

CREATE TABLE M_FwkHelpInfo (
  HelpID nvarchar(100) NOT NULL,
  ControlID nvarchar(100) NOT NULL,
  IsSystem bit NOT NULL DEFAULT 1,
  HelpNamespace nvarchar(200) NULL,
  HelpContext int NOT NULL DEFAULT 0,
  PRIMARY KEY (HelpID, ControlID)
);

CREATE TABLE M_FwkFixGuide (
  SubSystemID nvarchar(10) NOT NULL,
  DataVersion int NOT NULL DEFAULT 0,
  FormID nvarchar(100) NOT NULL,
  ControlName nvarchar(100) NOT NULL,
  GuideText nvarchar(max) NULL
);

CREATE TABLE M_FwkClassInfo (
  ClassName nvarchar(100) NOT NULL,
  SubSystemVersion int NOT NULL DEFAULT 0,
  AssemblyFile nvarchar(200) NOT NULL,
  IsSystem bit NOT NULL DEFAULT 1,
  ClassKbn nvarchar(2) NOT NULL DEFAULT 'UI',
  PRIMARY KEY (ClassName, SubSystemVersion, ClassKbn)
);

CREATE TABLE T_FwkTreeBase (
  JimushoID nvarchar(10) NOT NULL,
  NaibuID int NOT NULL,
  UIClassName nvarchar(100) NOT NULL,
  NodeKey nvarchar(200) NOT NULL,
  CheckState int NOT NULL DEFAULT 0,
  UserID nvarchar(20) NULL,
  PRIMARY KEY (JimushoID, NaibuID, UIClassName, NodeKey)
);

CREATE TABLE M_FwkKinoKyokaDispManageInfo (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  Revision1 int NOT NULL,
  Revision2 int NOT NULL,
  Revision3 int NOT NULL,
  FormNodeID nvarchar(100) NOT NULL,
  ControlName nvarchar(100) NOT NULL,
  IchijiHihyojiFlg bit NOT NULL DEFAULT 0
);

CREATE TABLE T_FwkKaiseiSplash (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  DataVersion int NOT NULL,
  PRIMARY KEY (JimushoID, UserID, SubSystemID, DataVersion)
);

CREATE TABLE M_FwkReportList (
  GroupCode nvarchar(20) NOT NULL,
  DataVersion int NOT NULL DEFAULT 0,
  SortNumber int NOT NULL DEFAULT 0,
  ClassName1 nvarchar(100) NOT NULL,
  ClassName2 nvarchar(100) NULL,
  FormName nvarchar(100) NULL,
  DirectPrintA3 bit NOT NULL DEFAULT 0,
  Teishutsu int NULL, Jumen int NULL, Etc1 int NULL, Etc2 int NULL, Hikae int NULL, JimushoHikae int NULL,
  IsActiveReports bit NOT NULL DEFAULT 0,
  TrademarkUse bit NOT NULL DEFAULT 0
);

CREATE TABLE M_FwkPrintBusu (
  JimushoID nvarchar(10) NOT NULL,
  NaibuID int NOT NULL,
  ClassName nvarchar(100) NOT NULL,
  FormName nvarchar(100) NOT NULL,
  TeishutsuBusu int NULL, JumenBusu int NULL, Etc1Busu int NULL, Etc2Busu int NULL,
  HikaeBusu int NULL, JimushoHikaeBusu int NULL,
  UpdateUserID nvarchar(20) NULL,
  PRIMARY KEY (JimushoID, NaibuID, ClassName, FormName)
);

CREATE TABLE M_FwkPrintItemGeneral (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  OutputInitSetting int NOT NULL DEFAULT 0
);

CREATE TABLE M_FwkPrintItemDefault (
  GroupCode nvarchar(20) NOT NULL,
  ClassName nvarchar(100) NOT NULL,
  FormName nvarchar(100) NULL,
  ItemID nvarchar(50) NOT NULL,
  ItemName nvarchar(100) NULL,
  TeishutsuPrintUmu bit NOT NULL DEFAULT 1,
  HikaePrintUmu bit NOT NULL DEFAULT 1
);

CREATE TABLE M_FwkPrintItem (
  JimushoID nvarchar(10) NOT NULL,
  UserID nvarchar(20) NOT NULL DEFAULT '',
  JigyoNendo int NOT NULL,
  ClassName nvarchar(100) NOT NULL,
  ItemID nvarchar(50) NOT NULL,
  ItemName nvarchar(100) NULL,
  TeishutsuPrintUmu bit NOT NULL DEFAULT 1,
  HikaePrintUmu bit NOT NULL DEFAULT 1
);

CREATE TABLE M_FwkDwldControl (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  DownloadType nvarchar(1) NULL
);

CREATE TABLE M_FwkDwldNoticeControl (
  NoticeKbn nvarchar(2) NOT NULL,
  NoticeID nvarchar(20) NOT NULL,
  Contents nvarchar(max) NULL,
  UpdateTime datetime NULL,
  PublicDate datetime NULL,
  UseNoticeFlg bit NOT NULL DEFAULT 1,
  ServerNoticeFlg bit NOT NULL DEFAULT 0,
  PRIMARY KEY (NoticeKbn, NoticeID)
);

CREATE TABLE M_CmmJimushoInfo (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  JimushoName nvarchar(100) NULL,
  ZeirishiName nvarchar(60) NULL,
  ZeirishiHoujinKbn bit NOT NULL DEFAULT 0,
  TodofukenName nvarchar(10) NULL,
  ZipCode nvarchar(8) NULL,
  Address1 nvarchar(100) NULL,
  Tel nvarchar(20) NULL,
  ExportFolderPath nvarchar(260) NULL
);

CREATE TABLE M_CmmZeirishiInfo (
  JimushoID nvarchar(10) NOT NULL,
  Renban int NOT NULL,
  ZeirishiName nvarchar(60) NULL,
  Furigana nvarchar(100) NULL,
  ShikibetsuNumber nvarchar(20) NULL,
  PRIMARY KEY (JimushoID, Renban)
);

CREATE TABLE M_CmmJimushoShohyo (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  ShohyoImage varbinary(max) NULL
);

CREATE TABLE M_CmmKomonsakiShohyo (
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  ShohyoImage varbinary(max) NULL,
  PRIMARY KEY (JimushoID, KomonsakiID)
);

CREATE TABLE M_CmmKomonsakiInfo (
  JimushoID nvarchar(10) NOT NULL,
  NaibuID int NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  KomonsakiName nvarchar(100) NULL,
  KomonsakiNameFurigana nvarchar(100) NULL,
  ShikibetsuNumber nvarchar(20) NULL,
  ZennenNaibuID int NULL,
  ParentNaibuID int NULL,
  ParentKbn bit NOT NULL DEFAULT 0,
  FukusuJigyoKbn bit NOT NULL DEFAULT 0,
  GroupID int NULL,
  FromJigyoNendo datetime NULL,
  ToJigyoNendo datetime NULL,
  FromBasicJigyoNendo datetime NULL,
  ToBasicJigyoNendo datetime NULL,
  HojinKojinKbn bit NOT NULL DEFAULT 1,
  ShimebiMonth int NOT NULL DEFAULT 12,
  ShimebiDay int NOT NULL DEFAULT 31,
  Yago nvarchar(100) NULL,
  YagoFurigana nvarchar(100) NULL,
  ZipCode nvarchar(8) NULL,
  Address1 nvarchar(100) NULL,
  Address2 nvarchar(100) NULL,
  AddressFurigana1 nvarchar(100) NULL,
  AddressFurigana2 nvarchar(100) NULL,
  Tel1 nvarchar(20) NULL,
  Fax nvarchar(20) NULL,
  HojinNumber nvarchar(13) NULL,
  DaihyoshaName nvarchar(60) NULL,
  DaihyoshaNameFurigana nvarchar(60) NULL,
  DaihyoshaZipCode nvarchar(8) NULL,
  DaihyoshaAddress1 nvarchar(100) NULL,
  DaihyoshaAddress2 nvarchar(100) NULL,
  DaihyoshaAddressFurigana1 nvarchar(100) NULL,
  DaihyoshaAddressFurigana2 nvarchar(100) NULL,
  DaihyoshaTel nvarchar(20) NULL,
  JigyoShumoku nvarchar(100) NULL,
  HomePageAddress nvarchar(200) NULL,
  MailAddress nvarchar(200) NULL,
  KanyoZeirishi nvarchar(60) NULL,
  SetsuritsuDate datetime NULL,
  Shihonkin decimal(15,0) NULL,
  TeishutsusakiZeimushoCode nvarchar(8) NULL,
  TeishutsusakiZeimushoName nvarchar(20) NULL,
  PRIMARY KEY (JimushoID, NaibuID)
);

CREATE TABLE M_CmmKomonsakiShoriKbn (
  JimushoID nvarchar(10) NOT NULL,
  NaibuID int NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  SubSystemUseFlg bit NOT NULL DEFAULT 0,
  DataVersion int NOT NULL DEFAULT 0,
  FromJigyoNendo datetime NULL,
  ToJigyoNendo datetime NULL,
  LastUpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, NaibuID, SubSystemID)
);

CREATE TABLE M_CmmKomonsakiKanyoZeirishiInfo (
  JimushoID nvarchar(10) NOT NULL,
  NaibuID int NOT NULL,
  JimushoNameOutputKbn bit NOT NULL DEFAULT 0,
  JimushoNameOutput nvarchar(100) NULL,
  ZeirishiNameOutputKbn bit NOT NULL DEFAULT 0,
  ZeirishiNameOutput nvarchar(100) NULL,
  ZeirishiKatagaki nvarchar(60) NULL,
  ZeirishiChokujyu bit NOT NULL DEFAULT 0,
  DssZeirishiNameOutputKbn bit NOT NULL DEFAULT 0,
  DssZeirishiNameOutput nvarchar(100) NULL,
  PRIMARY KEY (JimushoID, NaibuID)
);

CREATE TABLE M_CmmKomonsakiValue (
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  CorporateID nvarchar(50) NULL,
  PRIMARY KEY (JimushoID, KomonsakiID)
);

CREATE TABLE M_CmmKomonsakiRenkei (
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  YurikagoClientNo nvarchar(50) NULL,
  KomonsakiRenkeiStatus nvarchar(1) NULL,
  UpdateKbn nvarchar(1) NULL,
  UpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, KomonsakiID)
);

CREATE TABLE T_FwkYurikagoJournal (
  JournalID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  UpdateKbn nvarchar(1) NULL,
  UpdateTime datetime NULL,
  AutoUpdateFlg bit NOT NULL DEFAULT 0
);

CREATE TABLE T_FwkSubSystemPassword (
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  Password nvarchar(50) NULL,
  UserID nvarchar(20) NULL,
  UserName nvarchar(60) NULL,
  UpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, KomonsakiID, SubSystemID)
);

CREATE TABLE T_FwkQueryNotification (
  JimushoID nvarchar(10) NOT NULL,
  NaibuID int NOT NULL,
  SubSystemID nvarchar(10) NOT NULL,
  SubSystemVersion int NOT NULL DEFAULT 0,
  Identifier nvarchar(100) NOT NULL,
  UserID nvarchar(20) NULL,
  Paramater1 nvarchar(200) NULL,
  Paramater2 nvarchar(200) NULL,
  Paramater3 nvarchar(200) NULL,
  UpdateTime datetime NULL
);

CREATE TABLE M_FwkDataList (
  SubSystemID nvarchar(10) NOT NULL,
  TableName nvarchar(100) NOT NULL,
  NendoKbn bit NOT NULL DEFAULT 0,
  TableAttribute nvarchar(2) NOT NULL,
  Option2 nvarchar(10) NULL, Option3 nvarchar(10) NULL, Option4 nvarchar(10) NULL, Option5 nvarchar(10) NULL,
  PRIMARY KEY (SubSystemID, TableName)
);

CREATE TABLE M_CmmTodofukenCode (
  TodofukenCode nvarchar(2) NOT NULL PRIMARY KEY,
  TodofukenName nvarchar(10) NOT NULL
);

CREATE TABLE M_CmmZipCode (
  ZipCode nvarchar(7) NOT NULL,
  Address nvarchar(200) NOT NULL,
  AddressKana nvarchar(200) NULL,
  TodofukenName nvarchar(10) NOT NULL,
  ShikuchosonKbn nvarchar(1) NOT NULL,
  ShikuchosonCode nvarchar(6) NOT NULL,
  ShichosonCode nvarchar(6) NOT NULL
);

CREATE TABLE M_CmmBankCategory (
  BankCategory nvarchar(20) NOT NULL,
  BankKyodoCodeFrom nvarchar(4) NOT NULL,
  BankKyodoCodeTo nvarchar(4) NOT NULL,
  SortNumber int NOT NULL DEFAULT 0
);

CREATE TABLE M_CmmBank (
  BankKyodoCode nvarchar(4) NOT NULL PRIMARY KEY,
  BankName nvarchar(50) NOT NULL,
  BankNameFurigana nvarchar(50) NULL
);

CREATE TABLE M_CmmZeimusho (
  ZeimushoNumber nvarchar(8) NOT NULL PRIMARY KEY,
  ZeimushoName nvarchar(20) NOT NULL
);

CREATE TABLE M_NenBasicInfo2024 (JimushoID nvarchar(10) NOT NULL, NaibuID int NOT NULL, KaishaName nvarchar(100) NULL, UpdateVersion nvarchar(10) NULL, PRIMARY KEY (JimushoID, NaibuID));
CREATE TABLE M_NenBasicInfo2025 (JimushoID nvarchar(10) NOT NULL, NaibuID int NOT NULL, KaishaName nvarchar(100) NULL, UpdateVersion nvarchar(10) NULL, PRIMARY KEY (JimushoID, NaibuID));
CREATE TABLE M_NenShainInfo2024 (JimushoID nvarchar(10) NOT NULL, NaibuID int NOT NULL, KanriID int NOT NULL, ShainCode nvarchar(10) NULL, ShainName nvarchar(60) NULL, TeiseiTaihiKbn nvarchar(1) NOT NULL DEFAULT '0', PRIMARY KEY (JimushoID, NaibuID, KanriID));
CREATE TABLE M_NenShainInfo2025 (JimushoID nvarchar(10) NOT NULL, NaibuID int NOT NULL, KanriID int NOT NULL, ShainCode nvarchar(10) NULL, ShainName nvarchar(60) NULL, TeiseiTaihiKbn nvarchar(1) NOT NULL DEFAULT '0', PRIMARY KEY (JimushoID, NaibuID, KanriID));

CREATE TABLE M_DssXmlInfo (JimushoID nvarchar(10) NOT NULL, KomonsakiID nvarchar(10) NOT NULL, XmlFileName nvarchar(200) NULL);
CREATE TABLE M_DssEtaxTenpu (JimushoID nvarchar(10) NOT NULL, KomonsakiID nvarchar(10) NOT NULL, TenpuName nvarchar(200) NULL);
CREATE TABLE M_DssEtaxTenpuJiyo (JimushoID nvarchar(10) NOT NULL, KomonsakiID nvarchar(10) NOT NULL, Jiyo nvarchar(200) NULL);
CREATE TABLE M_DssEtaxShinkokuTokureiTodokede (JimushoID nvarchar(10) NOT NULL, KomonsakiID nvarchar(10) NOT NULL, TodokedeDate datetime NULL);
CREATE TABLE M_DssAutoDirectSetteiEtax (JimushoID nvarchar(10) NOT NULL, KomonsakiID nvarchar(10) NOT NULL, DirectKbn nvarchar(1) NULL);
CREATE TABLE M_DssELtaxRiyoTodokedeNew (JimushoID nvarchar(10) NOT NULL, KomonsakiID nvarchar(10) NOT NULL, TodokedeDate datetime NULL);
CREATE TABLE M_DssELtaxRiyoTodokedeNewMeisai (JimushoID nvarchar(10) NOT NULL, KomonsakiID nvarchar(10) NOT NULL, Meisai nvarchar(200) NULL);

-- ---------------------------------------------------------------------------------------------
-- Seed
-- ---------------------------------------------------------------------------------------------
INSERT INTO M_FwkSystemInfo (JimushoID, NkyuyoSetKbn, NkyuyoSystemKbn, RemoteKbn) VALUES
  ('Jalnorex00', '0', '0', '0');
-- Nen is installed (a row exists) but holds no licence: no seats and an expiry long past.
INSERT INTO M_FwkSystemControl (JimushoID, SubSystemID, SubSystemName, TrialFlg, LicenseCount, FromKigen, ToKigen) VALUES
  ('Jalnorex00', 'Nen', N'年末調整', 0, 0, '1900-01-01', '1900-01-01');
INSERT INTO M_FwkBackupInfo (JimushoID, ExecutionChk) VALUES
  ('Jalnorex00', 0);
INSERT INTO M_FwkDwldControl (JimushoID, DownloadType) VALUES
  ('Jalnorex00', '9');
INSERT INTO M_FwkPrintItemGeneral (JimushoID, OutputInitSetting) VALUES
  ('Jalnorex00', 0);

INSERT INTO M_FwkUser (JimushoID, UserID, UserName, UserNameRyakusyo, Password, AdminiPermission, KomonsakiUserKbn, FuncPermissionFlg, KomonsakiPermissionFlg, InternalID, PrintItemSettingKbn, SupplyOrderFlg) VALUES
  ('Jalnorex00', 'u1', N'事務所 太郎', N'太郎', 'pw', 1, 0, 1, 1, 'I0001', '0', 0),
  ('Jalnorex00', 'k1', N'顧問先 花子', N'花子', 'pw', 0, 1, 0, 0, 'I0002', '0', 0),
  -- the e-PAP cloud user of stubs/WebServices/data/cloud.xml (group G0001 on this database): the cloud checks the password
  ('Jalnorex00', 'cloud01', N'山田 太郎', N'山田', '', 1, 0, 1, 1, '100001', '0', 0);
-- cloud02 of cloud.xml, a client user (KomonsakiUserKbn 1, as k1): the tool refuses it
INSERT INTO M_FwkUser (JimushoID, UserID, UserName, UserNameRyakusyo, Password, AdminiPermission, KomonsakiUserKbn, FuncPermissionFlg, KomonsakiPermissionFlg, InternalID, PrintItemSettingKbn, SupplyOrderFlg) VALUES
  ('Jalnorex00', 'cloud02', N'佐藤 花子', N'佐藤', '', 0, 1, 1, 0, '100002', '0', 0);
INSERT INTO T_FwkSubSystemPermission (JimushoID, UserID, SubSystemID, UpdateUserID) VALUES
  ('Jalnorex00', 'u1', 'Nen', 'u1');
INSERT INTO T_FwkKomonsakiPermission (JimushoID, UserID, KomonsakiID) VALUES
  ('Jalnorex00', 'k1', '00001');

INSERT INTO M_FwkFuncList (FuncID, FuncName, PermissionFlg, UseMobile, ManagerFlg) VALUES
  ('MyNumber', N'マイナンバー', 1, 0, 0),
  ('KmnF', N'顧問先管理', 1, 1, 0),
  ('DelF', N'顧問先削除', 1, 0, 1),
  ('KhkF', N'顧問先複写', 1, 0, 0);

INSERT INTO T_FwkVersionControl (JimushoID, SubSystemID, DataVersion, Revision, DisplayVersion, ConvertJudgeDate, UpdateHistory) VALUES
  ('Jalnorex00', 'Fwk', 0, '1.0.0', N'', NULL, NULL),
  ('Jalnorex00', 'Cmm', 0, '1.0.0', N'', NULL, NULL),
  ('Jalnorex00', 'Nen', 2024, '24.1.0', N'令和6年版', '2024-01-01', N'令和6年分の年末調整に対応しました。'),
  ('Jalnorex00', 'Nen', 2025, '25.1.0', N'令和7年版', '2025-01-01', N'令和7年分の年末調整に対応しました。');

INSERT INTO M_CmmJimushoInfo (JimushoID, JimushoName, ZeirishiName, ZeirishiHoujinKbn, TodofukenName, ZipCode, Address1, Tel, ExportFolderPath) VALUES
  ('Jalnorex00', N'ジャルノレックス会計事務所', N'事務所 太郎', 0, N'東京都', '1000001', N'東京都千代田区千代田1-1', '03-0000-0000', N'/tmp/jalnorex-epap/ePAP/DataLib');
INSERT INTO M_CmmZeirishiInfo (JimushoID, Renban, ZeirishiName, Furigana, ShikibetsuNumber) VALUES
  ('Jalnorex00', 1, N'事務所 太郎', N'ジムショ タロウ', '012345');

INSERT INTO M_CmmKomonsakiInfo (JimushoID, NaibuID, KomonsakiID, KomonsakiName, KomonsakiNameFurigana, ZennenNaibuID, FromJigyoNendo, ToJigyoNendo, FromBasicJigyoNendo, ToBasicJigyoNendo, HojinKojinKbn, ShimebiMonth, ShimebiDay, ZipCode, Address1, Tel1, KanyoZeirishi, TeishutsusakiZeimushoCode, TeishutsusakiZeimushoName) VALUES
  ('Jalnorex00', 1, '00001', N'株式会社サンプル商事', N'サンプルショウジ', NULL, '2024-01-01', '2024-12-31', '2024-01-01', '2024-12-31', 0, 12, 31, '1050001', N'東京都港区虎ノ門1-1', '03-1111-1111', N'事務所 太郎', '01101', N'麹町'),
  ('Jalnorex00', 2, '00001', N'株式会社サンプル商事', N'サンプルショウジ', 1, '2025-01-01', '2025-12-31', '2025-01-01', '2025-12-31', 0, 12, 31, '1050001', N'東京都港区虎ノ門1-1', '03-1111-1111', N'事務所 太郎', '01101', N'麹町'),
  ('Jalnorex00', 3, '00002', N'有限会社テスト工業', N'テストコウギョウ', NULL, '2024-01-01', '2024-12-31', '2024-01-01', '2024-12-31', 0, 12, 31, '5300001', N'大阪府大阪市北区梅田1-1', '06-2222-2222', N'事務所 太郎', '21101', N'北'),
  ('Jalnorex00', 4, '00002', N'有限会社テスト工業', N'テストコウギョウ', 3, '2025-01-01', '2025-12-31', '2025-01-01', '2025-12-31', 0, 12, 31, '5300001', N'大阪府大阪市北区梅田1-1', '06-2222-2222', N'事務所 太郎', '21101', N'北');
INSERT INTO M_CmmKomonsakiShoriKbn (JimushoID, NaibuID, SubSystemID, SubSystemUseFlg, DataVersion, FromJigyoNendo, ToJigyoNendo) VALUES
  ('Jalnorex00', 1, 'Nen', 1, 2024, '2024-01-01', '2024-12-31'),
  ('Jalnorex00', 2, 'Nen', 1, 2025, '2025-01-01', '2025-12-31'),
  ('Jalnorex00', 3, 'Nen', 1, 2024, '2024-01-01', '2024-12-31'),
  ('Jalnorex00', 4, 'Nen', 1, 2025, '2025-01-01', '2025-12-31');
INSERT INTO M_CmmKomonsakiKanyoZeirishiInfo (JimushoID, NaibuID) VALUES
  ('Jalnorex00', 1),
  ('Jalnorex00', 2),
  ('Jalnorex00', 3),
  ('Jalnorex00', 4);
INSERT INTO M_CmmKomonsakiValue (JimushoID, KomonsakiID, CorporateID) VALUES
  ('Jalnorex00', '00002', 'SB00002');

INSERT INTO M_NenBasicInfo2024 (JimushoID, NaibuID, KaishaName) VALUES
  ('Jalnorex00', 1, N'株式会社サンプル商事'),
  ('Jalnorex00', 3, N'有限会社テスト工業');
INSERT INTO M_NenBasicInfo2025 (JimushoID, NaibuID, KaishaName) VALUES
  ('Jalnorex00', 2, N'株式会社サンプル商事');
INSERT INTO M_NenShainInfo2024 (JimushoID, NaibuID, KanriID, ShainCode, ShainName, TeiseiTaihiKbn) VALUES
  ('Jalnorex00', 1, 1, '0001', N'佐藤 一郎', '0'),
  ('Jalnorex00', 3, 1, '0001', N'田中 三郎', '0');
INSERT INTO M_NenShainInfo2025 (JimushoID, NaibuID, KanriID, ShainCode, ShainName, TeiseiTaihiKbn) VALUES
  ('Jalnorex00', 2, 1, '0001', N'佐藤 一郎', '0'),
  ('Jalnorex00', 2, 2, '0002', N'鈴木 二郎', '0'),
  ('Jalnorex00', 2, 3, '0003', N'高橋 退職', '1'),
  ('Jalnorex00', 3, 1, '0001', N'田中 三郎', '0'),
  ('Jalnorex00', 3, 2, '0002', N'伊藤 四郎', '0');

-- Table catalogue: TableAttribute '1' = common tables, '2' = tables keyed by client (NaibuID).
INSERT INTO M_FwkDataList (SubSystemID, TableName, NendoKbn, TableAttribute, Option2) VALUES
  ('Fwk', 'M_FwkUser', 0, '1', '0'),
  ('Fwk', 'M_FwkSaibanList', 0, '1', '0'),
  ('Fwk', 'T_FwkLoginUser', 0, '1', '0'),
  ('Fwk', 'M_FwkPrintBusu', 0, '2', '1'),
  ('Fwk', 'T_FwkTreeBase', 0, '2', '1'),
  ('Cmm', 'M_CmmJimushoInfo', 0, '1', '0'),
  ('Cmm', 'M_CmmKomonsakiInfo', 0, '2', '1'),
  ('Cmm', 'M_CmmKomonsakiShoriKbn', 0, '2', '1'),
  ('Nen', 'M_NenBasicInfo', 1, '2', '1'),
  ('Nen', 'M_NenShainInfo', 1, '2', '1');

-- Screens opened by name (FormController / InstanceUtil).
INSERT INTO M_FwkClassInfo (ClassName, SubSystemVersion, AssemblyFile, IsSystem, ClassKbn) VALUES
  ('frmCmmTopMenu', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmCmmCloudKigyoTopMenu', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmCmmSideMenu', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmCmmKomonsakiSelect', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmCmmSubsystemPasswordSetti', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmCmmTodokedeRenkei', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmCmmKomonsakiInfo', 0, 'Common2.UI.dll', 1, 'UI'),
  ('frmCmmKomonsakiInfoKojin', 0, 'Common2.UI.dll', 1, 'UI'),
  ('frmCmmInfo', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmCmmShainGraph', 0, 'Common.UI.dll', 1, 'UI'),
  ('frmFwkMsgOutput', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkMessageBoard', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkMessageBoardEdit', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkZipcodeSearch', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkHojinNumberSelect', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkInvitation', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkInvitationList', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkLibSelect', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkSubSystemPassword', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkUserNotPermission', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkNetworkMsg', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkMaintenance', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI'),
  ('frmFwkGraphBase', 0, 'Jalnorex.Pap05.Framework.UI.dll', 1, 'UI');

-- Messages shown by ID; %1% and the like are replaced by the caller's parameters.
INSERT INTO M_FwkMessageInfo (MessageID, MessageTitle, MessageContents, MessageLevel) VALUES
  ('FWK_Con_DeleteMessageBoard', N'確認', N'選択した伝言を削除します。よろしいですか？', 2),
  ('Fwk_Err_DeadLockMessageBoardEdit', N'エラー', N'他のユーザが伝言板を更新中です。しばらくしてから再度登録してください。', 0),
  ('Fwk_Err_NoInputTitleMessageBoardEdit', N'エラー', N'タイトルを入力してください。', 0),
  ('Fwk_Err_HojinGuide_Name', N'エラー', N'法人名を入力してください。', 0),
  ('Fwk_Err_HojinGuide_100over', N'ワーニング', N'検索結果が100件を超えました。条件を絞り込んでください。', 1),
  ('Fwk_Err_InvitationPassWord', N'エラー', N'パスワードは6文字以上で入力してください。', 0),
  ('Fwk_Err_PwdInput001', N'エラー', N'パスワードが正しくありません。', 0),
  ('Fwk_Wrn_LocalDriveTimeout', N'ワーニング', N'ドライブへの接続に時間がかかっています。ネットワークの設定を確認してください。', 1),
  ('Cmm_Err_Internet', N'エラー', N'インターネットに接続できませんでした。', 0),
  ('Cmm_Err_ShareBoxException', N'エラー', N'顧問先BOXへの連携でエラーが発生しました。%1%', 0),
  ('Cmm_Err_ShareBoxNotID01', N'エラー', N'顧問先BOXの利用者IDが設定されていません。', 0),
  ('Cmm_Err_ShareBoxNotUserID', N'エラー', N'顧問先BOXのユーザIDが設定されていません。', 0),
  ('Cmm_Err_ShareBoxNotPassword', N'エラー', N'顧問先BOXのパスワードが設定されていません。', 0),
  ('Cmm_Err_ShareBoxNotTool', N'エラー', N'アップロードツールがインストールされていません。', 0),
  ('Cmm_Inf_ShareBoxCANCEL', N'インフォメーション', N'アップロードを中止しました。(%1%)', 3),
  ('Fwk_ShareBoxLocalToolIniErr', N'エラー', N'アップロードツールの設定ファイルが読み込めません。', 0),
  ('Fwk_ShareBoxLoginErr', N'エラー', N'顧問先BOXにログインできませんでした。', 0),
  ('Fwk_ShareBoxCapacityErr', N'エラー', N'顧問先BOXの容量が不足しています。', 0),
  ('Fwk_ShareBoxFolderErr', N'エラー', N'顧問先BOXのフォルダが見つかりません。', 0),
  ('Fwk_ShareBoxMaintenanceErr', N'エラー', N'顧問先BOXはメンテナンス中です。', 0),
  ('Fwk_ShareBoxAccessPermissionErr', N'エラー', N'顧問先BOXへのアクセス権限がありません。', 0),
  ('Fwk_ShareBoxCorporateIDErr', N'エラー', N'顧問先BOXの法人IDが正しくありません。', 0),
  ('Fwk_ShareBoxCustomerErr', N'エラー', N'顧問先BOXの顧客情報が正しくありません。', 0),
  ('Fwk_ShareBoxNotFoundBoxErr', N'エラー', N'顧問先BOXが見つかりません。', 0),
  ('Fwk_ShareBoxInternetErr', N'エラー', N'インターネットに接続できませんでした。', 0),
  ('Fwk_ShareBoxServerNoReplyErr', N'エラー', N'顧問先BOXのサーバから応答がありません。', 0),
  ('Fwk_ShareBoxTicketErr', N'エラー', N'認証の有効期限が切れました。%1%を開き直してください。', 0),
  ('Fwk_ShareBoxNotContractErr', N'エラー', N'顧問先BOXのご契約がありません。', 0),
  ('Fwk_ShareBoxNotExistErr', N'エラー', N'顧問先BOXのユーザが存在しません。', 0),
  ('Fwk_ShareBoxNotFoundErr', N'エラー', N'顧問先BOXの情報が見つかりません。', 0);

INSERT INTO M_CmmTodofukenCode (TodofukenCode, TodofukenName) VALUES
  ('01', N'北海道'),
  ('02', N'青森県'),
  ('03', N'岩手県'),
  ('04', N'宮城県'),
  ('05', N'秋田県'),
  ('06', N'山形県'),
  ('07', N'福島県'),
  ('08', N'茨城県'),
  ('09', N'栃木県'),
  ('10', N'群馬県'),
  ('11', N'埼玉県'),
  ('12', N'千葉県'),
  ('13', N'東京都'),
  ('14', N'神奈川県'),
  ('15', N'新潟県'),
  ('16', N'富山県'),
  ('17', N'石川県'),
  ('18', N'福井県'),
  ('19', N'山梨県'),
  ('20', N'長野県'),
  ('21', N'岐阜県'),
  ('22', N'静岡県'),
  ('23', N'愛知県'),
  ('24', N'三重県'),
  ('25', N'滋賀県'),
  ('26', N'京都府'),
  ('27', N'大阪府'),
  ('28', N'兵庫県'),
  ('29', N'奈良県'),
  ('30', N'和歌山県'),
  ('31', N'鳥取県'),
  ('32', N'島根県'),
  ('33', N'岡山県'),
  ('34', N'広島県'),
  ('35', N'山口県'),
  ('36', N'徳島県'),
  ('37', N'香川県'),
  ('38', N'愛媛県'),
  ('39', N'高知県'),
  ('40', N'福岡県'),
  ('41', N'佐賀県'),
  ('42', N'長崎県'),
  ('43', N'熊本県'),
  ('44', N'大分県'),
  ('45', N'宮崎県'),
  ('46', N'鹿児島県'),
  ('47', N'沖縄県');

-- ShikuchosonKbn '2' marks a ward of a designated city, whose city code is ShichosonCode.
INSERT INTO M_CmmZipCode (ZipCode, Address, AddressKana, TodofukenName, ShikuchosonKbn, ShikuchosonCode, ShichosonCode) VALUES
  ('1000001', N'東京都千代田区千代田', N'トウキョウトチヨダクチヨダ', N'東京都', '1', '131016', '131016'),
  ('1000005', N'東京都千代田区丸の内', N'トウキョウトチヨダクマルノウチ', N'東京都', '1', '131016', '131016'),
  ('1050001', N'東京都港区虎ノ門', N'トウキョウトミナトクトラノモン', N'東京都', '1', '131032', '131032'),
  ('5300001', N'大阪府大阪市北区梅田', N'オオサカフオオサカシキタクウメダ', N'大阪府', '2', '271276', '271004'),
  ('0600001', N'北海道札幌市中央区北一条西', N'ホッカイドウサッポロシチュウオウクキタ1ジョウニシ', N'北海道', '2', '011011', '011002');

INSERT INTO M_CmmBankCategory (BankCategory, BankKyodoCodeFrom, BankKyodoCodeTo, SortNumber) VALUES
  (N'銀行', '0001', '0999', 1),
  (N'信用金庫', '1000', '1999', 2),
  (N'信用組合', '2000', '2999', 3),
  (N'ゆうちょ銀行', '9900', '9900', 4);
INSERT INTO M_CmmBank (BankKyodoCode, BankName, BankNameFurigana) VALUES
  ('0001', N'みずほ銀行', N'ミズホ'),
  ('0005', N'三菱ＵＦＪ銀行', N'ミツビシユーエフジェイ'),
  ('0009', N'三井住友銀行', N'ミツイスミトモ'),
  ('1310', N'朝日信用金庫', N'アサヒシンキン'),
  ('2011', N'第一勧業信用組合', N'ダイイチカンギョウシンクミ'),
  ('9900', N'ゆうちょ銀行', N'ユウチョ');

INSERT INTO M_CmmZeimusho (ZeimushoNumber, ZeimushoName) VALUES
  ('01101', N'麹町'),
  ('01102', N'神田'),
  ('01103', N'日本橋'),
  ('01111', N'芝'),
  ('21101', N'北');
