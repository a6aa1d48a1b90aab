-- Admin database, version 5: translated texts of the windows (menus, labels, tool tips and the
-- message dictionaries), one row per control property and language.
BEGIN TRANSACTION;

CREATE TABLE IF NOT EXISTS Translations (
  [ContainerName] NVARCHAR(50) NOT NULL,
  [ControlName] NVARCHAR(50) NOT NULL,
  [ControlType] NVARCHAR(50),
  [PropertyType] NVARCHAR(20),
  [LanguageID] NVARCHAR(10) NOT NULL,
  [PIndex] INT DEFAULT 0,
  [Parent] NVARCHAR(50),
  [TextValue] NVARCHAR(2000));
CREATE INDEX IF NOT EXISTS [TranslationsContainerLanguage] ON Translations([ContainerName], [LanguageID]);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0005', '{0}');
PRAGMA user_version = 5;
COMMIT;
