-- Sample schema of the SQL Server stand-in's tests: database SqlServerTest (the real schemas ship with part 006).
-- Written the way SQL Server scripts a table, to go through the stand-in's translator.
SET ANSI_NULLS ON
GO
CREATE TABLE [dbo].[M_CmmKomonsakiInfo](
	[JimushoID] [nvarchar](10) NOT NULL,
	[NaibuID] [int] NOT NULL,
	[KomonsakiID] [nvarchar](20) NOT NULL,
	[KomonsakiName] [nvarchar](100) NULL,
	[FromJigyoNendo] [datetime] NULL,
	[ToJigyoNendo] [datetime] NULL,
	[ZennenNaibuID] [int] NULL,
 CONSTRAINT [PK_M_CmmKomonsakiInfo] PRIMARY KEY CLUSTERED ([JimushoID] ASC, [NaibuID] ASC) WITH (PAD_INDEX = OFF) ON [PRIMARY]
) ON [PRIMARY]
GO
CREATE TABLE M_CmmKomonsakiShoriKbn (JimushoID nvarchar(10) NOT NULL, NaibuID int NOT NULL, SubSystemID nvarchar(3) NOT NULL,
    SubSystemUseFlg bit NOT NULL DEFAULT ((0)), DataVersion int NULL, FromJigyoNendo datetime NULL, ToJigyoNendo datetime NULL,
    PRIMARY KEY (JimushoID, NaibuID, SubSystemID));
CREATE TABLE M_NenShainInfo2024 (JimushoID nvarchar(10) NOT NULL, NaibuID int NOT NULL, KanriID int NOT NULL,
    ShainCode nvarchar(10) NULL, ShainName nvarchar(50) NULL, TeiseiTaihiKbn char(1) NOT NULL DEFAULT '0');
CREATE TABLE M_CmmJimushoInfo (JimushoID nvarchar(10) NOT NULL PRIMARY KEY, ExportFolderPath nvarchar(260) NULL);
CREATE TABLE M_FwkUser (JimushoID nvarchar(10) NOT NULL, UserID nvarchar(20) NOT NULL, UserName nvarchar(50) NULL,
    KomonsakiUserKbn bit NOT NULL DEFAULT 0, PRIMARY KEY (JimushoID, UserID));
CREATE TABLE T_TypeSample (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, Big bigint NULL, Flag bit NULL, Name nvarchar(50) NULL,
    Memo ntext NULL, Stamp datetime NULL, Amount decimal(12,3) NULL, Price money NULL, Data varbinary(max) NULL,
    Uid uniqueidentifier NULL, Rate float NULL);
