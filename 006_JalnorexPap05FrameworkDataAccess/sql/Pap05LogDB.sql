-- Pap05LogDB: the process log of the framework's screens and its numbering.

CREATE TABLE T_FwkProcessLog (
  JimushoID nvarchar(10) NOT NULL,
  LogNumber int NOT NULL,
  CallLogNumber int NOT NULL DEFAULT 0,
  UserID nvarchar(20) NULL,
  SubSystemID nvarchar(10) NULL,
  SubSystemVersion int NOT NULL DEFAULT 0,
  NaibuID int NOT NULL DEFAULT 0,
  KomonsakiID nvarchar(10) NULL,
  ClassName nvarchar(200) NULL,
  StartTime datetime NULL,
  EndTime datetime NULL,
  PRIMARY KEY (JimushoID, LogNumber)
);

CREATE TABLE M_FwkSaibanList (
  JimushoID nvarchar(10) NOT NULL,
  NumberKey nvarchar(50) NOT NULL,
  CurrentNumber int NOT NULL DEFAULT 0,
  PRIMARY KEY (JimushoID, NumberKey)
);
