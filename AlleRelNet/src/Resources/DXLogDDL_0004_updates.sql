-- DXLog database, version 4: skeds are shared between networked computers, so each gets a
-- unique id, its contest and the station that made it.
BEGIN TRANSACTION;

ALTER TABLE Skeds ADD COLUMN [GUID] NVARCHAR(40) DEFAULT '';
ALTER TABLE Skeds ADD COLUMN [ContestName] NVARCHAR(20) DEFAULT '';
ALTER TABLE Skeds ADD COLUMN [OriginStation] NVARCHAR(50) DEFAULT '';
CREATE INDEX IF NOT EXISTS [SkedsGUID] ON Skeds([GUID]);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0004', '{0}');
PRAGMA user_version = 4;
COMMIT;
