-- DXLog database, version 3: schedules (skeds) with a station at a time and frequency.
BEGIN TRANSACTION;

CREATE TABLE IF NOT EXISTS Skeds (
  [Time] DATETIME NOT NULL,
  [Call] NVARCHAR(20) NOT NULL,
  [Frequency] FLOAT DEFAULT 0,
  [Mode] NVARCHAR(10),
  [Comment] NVARCHAR(255),
  [Deleted] INT DEFAULT 0);

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0003', '{0}');
PRAGMA user_version = 3;
COMMIT;
