-- DXLog database, version 1: the contacts (DXLOG), the contest definitions (Contest), the logs
-- started from them (ContestInstance) and the station (Station).
BEGIN TRANSACTION;

CREATE TABLE IF NOT EXISTS DBInfo (
  [Key] NVARCHAR(50) NOT NULL PRIMARY KEY,
  [Value] NVARCHAR(255));

CREATE TABLE IF NOT EXISTS DXLOG (
  [TS] DATETIME NOT NULL,
  [Call] NVARCHAR(20) NOT NULL,
  [Freq] FLOAT DEFAULT 0,
  [QSXFreq] FLOAT DEFAULT 0,
  [Mode] NVARCHAR(10),
  [ContestName] NVARCHAR(20),
  [SNT] NVARCHAR(10),
  [RCV] NVARCHAR(10),
  [CountryPrefix] NVARCHAR(8),
  [StationPrefix] NVARCHAR(8),
  [QTH] NVARCHAR(25),
  [Name] NVARCHAR(20),
  [Comment] NVARCHAR(60),
  [NR] INT DEFAULT 0,
  [Sect] NVARCHAR(8),
  [Prec] NVARCHAR(1),
  [CK] INT DEFAULT 0,
  [ZN] INT DEFAULT 0,
  [SentNr] INT DEFAULT 0,
  [Points] INT DEFAULT 0,
  [IsMultiplier1] INT DEFAULT 0,
  [IsMultiplier2] INT DEFAULT 0,
  [Power] NVARCHAR(8),
  [Band] FLOAT DEFAULT 0,
  [WPXPrefix] NVARCHAR(8),
  [Exchange1] NVARCHAR(20),
  [RadioNr] INT DEFAULT 1,
  [ContestNr] INT NOT NULL DEFAULT 0,
  [IsMultiplier3] INT DEFAULT 0,
  [MiscText] NVARCHAR(20),
  [IsRunQSO] INT DEFAULT 0,
  [ContactType] NVARCHAR(1),
  [Run1Run2] INT DEFAULT 1,
  [GridSquare] NVARCHAR(8),
  [Operator] NVARCHAR(20),
  [Continent] NVARCHAR(2),
  [RoverLocation] NVARCHAR(10),
  [RadioInterfaced] INT DEFAULT 1,
  [NetworkedCompNr] INT DEFAULT 0,
  PRIMARY KEY ([TS], [Call]));
CREATE INDEX IF NOT EXISTS [ContestNrTS] ON [DXLOG]([ContestNr], [TS]);
CREATE INDEX IF NOT EXISTS [DXLogCall] ON [DXLOG]([Call]);

CREATE TABLE IF NOT EXISTS Contest (
  [Name] NVARCHAR(10) NOT NULL PRIMARY KEY,
  [DisplayName] NVARCHAR(50) NULL,
  [CabrilloName] NVARCHAR(15) NOT NULL,
  [Mode] NVARCHAR(6) NOT NULL,
  [DupeType] SMALLINT DEFAULT 0 NULL,
  [Multiplier1Name] NVARCHAR(15) DEFAULT 'N/A' NULL,
  [Multiplier2Name] NVARCHAR(15) DEFAULT 'N/A' NULL,
  [Period] INT DEFAULT 2 NOT NULL,
  [PointsPerContact] INT DEFAULT 0 NULL,
  [Multiplier3Name] NVARCHAR(15) NULL,
  [CabrilloVersion] NVARCHAR(20) NULL);

CREATE TABLE IF NOT EXISTS ContestInstance (
  [ContestID] INT NOT NULL PRIMARY KEY,
  [ContestName] NVARCHAR(10) NOT NULL,
  [StartDate] DATETIME,
  [OperatorCategory] NVARCHAR(30),
  [ContestNR] INT NOT NULL,
  [BandCategory] NVARCHAR(20),
  [PowerCategory] NVARCHAR(10),
  [ModeCategory] NVARCHAR(10),
  [OverlayCategory] NVARCHAR(20),
  [TransmitterCategory] NVARCHAR(20),
  [AssistedCategory] NVARCHAR(20),
  [StationCategory] NVARCHAR(20),
  [TimeCategory] NVARCHAR(20),
  [ClaimedScore] INT DEFAULT 0,
  [Operators] NVARCHAR(255),
  [SentExchange] NVARCHAR(255),
  [Soapbox] NVARCHAR(2000),
  [SubType] NVARCHAR(9) DEFAULT '');
CREATE INDEX IF NOT EXISTS [ContestInstanceNR] ON ContestInstance([ContestNR]);

CREATE TABLE IF NOT EXISTS [Station] (
  [Call] NVARCHAR(20) NOT NULL,
  [Name] NVARCHAR(50),
  [Street1] NVARCHAR(50),
  [Street2] NVARCHAR(50),
  [City] NVARCHAR(30),
  [State] NVARCHAR(8),
  [Zip] NVARCHAR(25),
  [Country] NVARCHAR(30),
  [GridSquare] NVARCHAR(8) DEFAULT 'Unknown',
  [LicenseClass] NVARCHAR(10) DEFAULT 'Unknown',
  [Latitude] FLOAT DEFAULT 0,
  [Longitude] FLOAT DEFAULT 0,
  [PacketNode] NVARCHAR(10) DEFAULT 'N/A',
  [ARRLSection] NVARCHAR(4),
  [Club] NVARCHAR(50),
  [IARUZone] SMALLINT DEFAULT 0,
  [CQZone] SMALLINT NOT NULL,
  [STXeq] NVARCHAR(50),
  [SPowe] NVARCHAR(20),
  [SAnte] NVARCHAR(30),
  [SAntH1] NVARCHAR(15),
  [SAntH2] NVARCHAR(15),
  [RoverQTH] NVARCHAR(10),
  PRIMARY KEY ([Call]));

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0001', '{0}');
PRAGMA user_version = 1;
COMMIT;
