-- Admin database, version 3: default buttons of the telnet (packet cluster) window.
-- Abbreviation is the caption, Key the command sent to the cluster.
BEGIN TRANSACTION;

DELETE FROM [lookup] WHERE [Type] = 'PACKET';
INSERT INTO [lookup] ([Type], [Key], [Abbreviation], [SubType]) VALUES
  ('PACKET', 'SH/DX', 'Spots', ''),
  ('PACKET', 'SH/DX 30', 'Last 30', ''),
  ('PACKET', 'SH/MYDX', 'My Spots', ''),
  ('PACKET', 'SH/WWV', 'WWV', ''),
  ('PACKET', 'SH/USERS', 'Users', ''),
  ('PACKET', 'BYE', 'Bye', '');

REPLACE INTO DBInfo ([Key], [Value]) VALUES ('Migration0003', '{0}');
PRAGMA user_version = 3;
COMMIT;
