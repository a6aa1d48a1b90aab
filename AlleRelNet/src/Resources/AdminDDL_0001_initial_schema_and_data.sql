-- Admin database, version 1: settings, lookup lists, country tables, call history,
-- file associations, antennas and radio band/mode memory.
BEGIN TRANSACTION;

CREATE TABLE IF NOT EXISTS DBInfo (
  [Key] NVARCHAR(50) NOT NULL PRIMARY KEY,
  [Value] NVARCHAR(255));

CREATE TABLE IF NOT EXISTS Settings (
  [Section] NVARCHAR(50) NOT NULL,
  [Keyy] NVARCHAR(100) NOT NULL PRIMARY KEY,
  [Default] NVARCHAR(255));

CREATE TABLE IF NOT EXISTS [lookup] (
  [AutoNR] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Type] NVARCHAR(10) NOT NULL,
  [Key] NVARCHAR(1000),
  [Abbreviation] NVARCHAR(50),
  [SubType] NVARCHAR(10) DEFAULT '');

CREATE TABLE IF NOT EXISTS CTYDAT (
  [MasterPrefix] NVARCHAR(10) NOT NULL PRIMARY KEY,
  [IsStarred] TINYINT DEFAULT 0,
  [Name] NVARCHAR(50),
  [CQZone] SMALLINT DEFAULT 0,
  [IARUZone] SMALLINT DEFAULT 0,
  [Continent] NVARCHAR(2),
  [Latitude] FLOAT DEFAULT 0,
  [Longitude] FLOAT DEFAULT 0,
  [GMTCorrection] FLOAT DEFAULT 0);

CREATE TABLE IF NOT EXISTS Prefixes (
  [Prefix] NVARCHAR(20) NOT NULL,
  [MasterPrefix] NVARCHAR(10) NOT NULL,
  [IsStarred] TINYINT DEFAULT 0,
  [CQZone] SMALLINT,
  [IARUZone] SMALLINT,
  [IsCall] BOOLEAN DEFAULT 0,
  PRIMARY KEY ([Prefix], [MasterPrefix]));

CREATE TABLE IF NOT EXISTS CtyPrefix (
  [MasterPrefix] NVARCHAR(10) NOT NULL,
  [Prefix] NVARCHAR(20) NOT NULL,
  [CQZone] SMALLINT,
  [IARUZone] SMALLINT,
  PRIMARY KEY ([MasterPrefix], [Prefix]));

CREATE TABLE IF NOT EXISTS CallHist (
  [Call] NVARCHAR(15) NOT NULL PRIMARY KEY,
  [Name] NVARCHAR(20),
  [Locator1] NVARCHAR(6),
  [Locator2] NVARCHAR(6),
  [Sect] NVARCHAR(8),
  [State] NVARCHAR(8),
  [CK] INT,
  [BirthDate] DATETIME,
  [Exchange1] NVARCHAR(12),
  [MiscText] NVARCHAR(15),
  [UserText] NVARCHAR(60),
  [LastUpdateNote] NVARCHAR(255));

CREATE TABLE IF NOT EXISTS FileNames (
  [ContestName] NVARCHAR(10) NOT NULL,
  [SubType] NVARCHAR(9) NOT NULL,
  [MasterDTA] NVARCHAR(255),
  [CallHist] NVARCHAR(255),
  [CWMessages] NVARCHAR(255),
  [SSBMessages] NVARCHAR(255),
  [DigiMessages] NVARCHAR(255),
  PRIMARY KEY ([ContestName], [SubType]));

CREATE TABLE IF NOT EXISTS Antennas (
  [Code] INT NOT NULL PRIMARY KEY,
  [Antenna] NVARCHAR(255),
  [Bands] NVARCHAR(255),
  [Ports] NVARCHAR(255),
  [Offset] INT DEFAULT 0,
  [Bidirectional] BOOLEAN DEFAULT 0);

CREATE TABLE IF NOT EXISTS BandModeFrequency (
  [RadioNr] INT NOT NULL,
  [Mode] NVARCHAR(10) NOT NULL,
  [Frequency] FLOAT NOT NULL,
  PRIMARY KEY ([RadioNr], [Mode], [Frequency]));

-- Version stamp that UpdateDBVersion overwrites with the program version on every start.
INSERT INTO [lookup] ([Type], [Key], [Abbreviation], [SubType]) VALUES ('DBVersion', 'DBVersion', '1.0.10000', '');

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0001', '{0}');
PRAGMA user_version = 1;
COMMIT;
