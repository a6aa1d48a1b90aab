-- Packet spots database, version 1: the spots heard from the clusters.
BEGIN TRANSACTION;

CREATE TABLE IF NOT EXISTS DBInfo (
  [Key] NVARCHAR(50) NOT NULL PRIMARY KEY,
  [Value] NVARCHAR(255));

CREATE TABLE IF NOT EXISTS PacketSpots (
  [nr] INTEGER PRIMARY KEY AUTOINCREMENT,
  [TS] DATETIME NOT NULL,
  [Call] NVARCHAR(20) NOT NULL,
  [Freq] FLOAT DEFAULT 0,
  [QSXFreq] FLOAT DEFAULT 0,
  [Spotter] NVARCHAR(20),
  [Comment] NVARCHAR(255),
  [Band] FLOAT DEFAULT 0);
CREATE INDEX IF NOT EXISTS [PacketSpotsTS] ON PacketSpots([TS]);
CREATE INDEX IF NOT EXISTS [PacketSpotsCall] ON PacketSpots([Call]);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0001', '{0}');
PRAGMA user_version = 1;
COMMIT;
