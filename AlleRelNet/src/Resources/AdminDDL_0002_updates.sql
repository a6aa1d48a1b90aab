-- Admin database, version 2: call history gets power and zones, file associations get goals.
BEGIN TRANSACTION;

ALTER TABLE CallHist ADD COLUMN [Power] VARCHAR(8);
ALTER TABLE CallHist ADD COLUMN [CqZone] INT;
ALTER TABLE CallHist ADD COLUMN [ITUZone] INT;
ALTER TABLE FileNames ADD COLUMN [Goals] VARCHAR(255);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0002', '{0}');
PRAGMA user_version = 2;
COMMIT;
