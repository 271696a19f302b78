-- NMLogDB: the access log of the personal-number ledger, numbered per office and year.

CREATE TABLE M_CmmNumberLogInfo (
  JimushoID nvarchar(10) NOT NULL,
  Nendo int NOT NULL,
  RirekiID int NOT NULL,
  KakuninFlg bit NOT NULL DEFAULT 0,
  Shoribi datetime NULL,
  UserName nvarchar(60) NULL,
  SearchUserName nvarchar(60) NULL,
  KomonsakiName nvarchar(200) NULL,
  JigyoNendo nvarchar(50) NULL,
  Shori nvarchar(100) NULL,
  Naiyo nvarchar(max) NULL,
  Biko nvarchar(400) NULL,
  UserID nvarchar(20) NULL,
  AccountName nvarchar(100) NULL,
  LastUpdateUserID nvarchar(20) NULL,
  LastUpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, Nendo, RirekiID)
);

CREATE TABLE M_CmmNumberLogSaibanList (
  JimushoID nvarchar(10) NOT NULL,
  Nendo int NOT NULL,
  CurrentNumber int NOT NULL DEFAULT 0,
  PRIMARY KEY (JimushoID, Nendo)
);
