-- Packet spots database, version 2: the quality of a spot (good, busted, new), and the table of
-- recorded spots that the spot quality filter's test reads (TS there is minutes, not a date).
BEGIN TRANSACTION;

ALTER TABLE PacketSpots ADD COLUMN [SpotQuality] INT DEFAULT 0;
ALTER TABLE PacketSpots ADD COLUMN [QualityTag] NVARCHAR(30) DEFAULT '';

CREATE TABLE IF NOT EXISTS PacketSpotTest (
  [nr] INTEGER PRIMARY KEY,
  [TS] INT NOT NULL,
  [Call] NVARCHAR(20) NOT NULL,
  [Freq] FLOAT DEFAULT 0,
  [Band] FLOAT DEFAULT 0,
  [SpotQuality] INT DEFAULT 0,
  [QualityTag] NVARCHAR(30) DEFAULT '');

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0002', '{0}');
PRAGMA user_version = 2;
COMMIT;
