-- DXLog database, version 2: contacts get the computer that logged them, whether this computer
-- logged them, a unique id and the claimed flag.
BEGIN TRANSACTION;

ALTER TABLE DXLOG ADD COLUMN [NetBiosName] NVARCHAR(255) DEFAULT '';
ALTER TABLE DXLOG ADD COLUMN [IsOriginal] BOOLEAN DEFAULT 1;
ALTER TABLE DXLOG ADD COLUMN [ID] NVARCHAR(32) DEFAULT '';
ALTER TABLE DXLOG ADD COLUMN [CLAIMEDQSO] INT DEFAULT 1;
CREATE INDEX IF NOT EXISTS [DXLogID] ON [DXLOG]([ID]);
CREATE INDEX IF NOT EXISTS [RCV] ON [DXLOG]([RCV] ASC);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0002', '{0}');
PRAGMA user_version = 2;
COMMIT;
