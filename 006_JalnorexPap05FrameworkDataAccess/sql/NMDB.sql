-- NMDB: the personal-number (my-number) ledger of office "Jalnorex00".
-- Number holds the encoded number; the office accountant's own entry has KomonsakiID ''.

CREATE TABLE M_CmmNumberInfo (
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  NumberID int NOT NULL,
  NumberShoriID nvarchar(10) NULL,
  DataKubun int NOT NULL DEFAULT 0,
  Name nvarchar(100) NULL,
  Address nvarchar(200) NULL,
  JugyoinNumberID int NOT NULL DEFAULT 0,
  HyojiID int NOT NULL DEFAULT 0,
  HonninKakunin nvarchar(50) NULL,
  Biko nvarchar(200) NULL,
  LastUpdateUserID nvarchar(20) NULL,
  LastUpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, KomonsakiID, NumberID)
);

CREATE TABLE M_CmmNumberBasicInfo (
  JimushoID nvarchar(10) NOT NULL,
  KomonsakiID nvarchar(10) NOT NULL,
  NumberID int NOT NULL,
  Number nvarchar(200) NULL,
  LastUpdateUserID nvarchar(20) NULL,
  LastUpdateTime datetime NULL,
  PRIMARY KEY (JimushoID, KomonsakiID, NumberID)
);

CREATE TABLE M_CmmNumberSaibanList (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  CurrentNumber int NOT NULL DEFAULT 0
);

CREATE TABLE M_CmmMyNumberSetting (
  JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
  LockStatus nvarchar(1) NULL,
  AuthiID nvarchar(50) NULL,
  NumberHokankoURL nvarchar(400) NULL,
  LastUpdateUserID nvarchar(20) NULL,
  LastUpdateTime datetime NULL
);

CREATE TABLE M_FwkDataList (
  SubSystemID nvarchar(10) NOT NULL,
  TableName nvarchar(100) NOT NULL,
  NendoKbn bit NOT NULL DEFAULT 0,
  TableAttribute nvarchar(2) NOT NULL,
  Option2 nvarchar(10) NULL, Option3 nvarchar(10) NULL, Option4 nvarchar(10) NULL, Option5 nvarchar(10) NULL,
  PRIMARY KEY (SubSystemID, TableName)
);

INSERT INTO M_CmmMyNumberSetting (JimushoID, LockStatus) VALUES ('Jalnorex00', '0');
INSERT INTO M_CmmNumberSaibanList (JimushoID, CurrentNumber) VALUES ('Jalnorex00', 0);
INSERT INTO M_FwkDataList (SubSystemID, TableName, NendoKbn, TableAttribute) VALUES
  ('Cmm', 'M_CmmNumberInfo', 0, '2'),
  ('Cmm', 'M_CmmNumberBasicInfo', 0, '2'),
  ('Cmm', 'M_CmmNumberSaibanList', 0, '1'),
  ('Cmm', 'M_CmmMyNumberSetting', 0, '1');
