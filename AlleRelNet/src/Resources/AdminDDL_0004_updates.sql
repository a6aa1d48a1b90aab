-- Admin database, version 4: the antenna table with sectors, one row for each code 0 to 64
-- (codes are fixed; the rest of a row is edited in the configurer).
BEGIN TRANSACTION;

CREATE TABLE IF NOT EXISTS Antennas_New (
  [Code] INT NOT NULL PRIMARY KEY,
  [Antenna] NVARCHAR(255) DEFAULT '',
  [Bands] NVARCHAR(255) DEFAULT '',
  [Ports] NVARCHAR(255) DEFAULT '',
  [Offset] INT DEFAULT 0,
  [Bidirectional] BOOLEAN DEFAULT 0,
  [Sector] NVARCHAR(255) DEFAULT '');

INSERT OR IGNORE INTO Antennas_New ([Code], [Antenna], [Bands], [Ports], [Offset], [Bidirectional])
  SELECT [Code], IFNULL([Antenna], ''), IFNULL([Bands], ''), IFNULL([Ports], ''), IFNULL([Offset], 0), IFNULL([Bidirectional], 0)
  FROM Antennas WHERE [Code] BETWEEN 0 AND 64;

WITH RECURSIVE codes(n) AS (SELECT 0 UNION ALL SELECT n + 1 FROM codes WHERE n < 64)
INSERT OR IGNORE INTO Antennas_New ([Code]) SELECT n FROM codes;

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0004', '{0}');
PRAGMA user_version = 4;
COMMIT;
