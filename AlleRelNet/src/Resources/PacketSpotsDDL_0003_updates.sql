-- Packet spots database, version 3: how often each call was spotted, kept across restarts.
BEGIN TRANSACTION;

CREATE TABLE IF NOT EXISTS SpotCount (
  [Call] NVARCHAR(20) NOT NULL PRIMARY KEY,
  [TS] DATETIME NOT NULL,
  [Count] INT DEFAULT 0);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0003', '{0}');
PRAGMA user_version = 3;
COMMIT;
