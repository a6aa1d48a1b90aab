-- Admin database, version 6: indexes for the lookup searches by type with abbreviation or
-- subtype, and for the call history by section.
BEGIN TRANSACTION;

CREATE INDEX IF NOT EXISTS [LookupTypeAbbreviation] ON [lookup]([Type], [Abbreviation]);
CREATE INDEX IF NOT EXISTS [LookupTypeSubType] ON [lookup]([Type], [SubType]);
CREATE INDEX IF NOT EXISTS [CallHistSect] ON CallHist([Sect]);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0006', '{0}');
PRAGMA user_version = 6;
COMMIT;
