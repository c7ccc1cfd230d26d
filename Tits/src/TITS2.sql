-- The TITS database template (TITS2.mdb): a SQLite file that the OLE DB stand-in (stubs/OleDb)
-- opens in place of the Access file. Tits copies it to its per-user folder on its first start.
-- Text columns compare without regard to case, as Access does.
CREATE TABLE titles (
  n INTEGER PRIMARY KEY,
  caption TEXT COLLATE NOCASE NOT NULL DEFAULT '',
  path TEXT COLLATE NOCASE NOT NULL DEFAULT '',
  image TEXT COLLATE NOCASE NOT NULL DEFAULT '',
  author TEXT COLLATE NOCASE NOT NULL DEFAULT '',
  category TEXT COLLATE NOCASE NOT NULL DEFAULT '',
  info TEXT COLLATE NOCASE NOT NULL DEFAULT '',
  type INTEGER NOT NULL DEFAULT 0,
  tag INTEGER NOT NULL DEFAULT 0,
  tstamp INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE categories (category TEXT COLLATE NOCASE NOT NULL);
CREATE TABLE types (code INTEGER NOT NULL, info TEXT NOT NULL);
CREATE TABLE programs (name TEXT NOT NULL DEFAULT '', path TEXT NOT NULL DEFAULT '', param TEXT NOT NULL DEFAULT '');
-- The key generator: the next key of titles.
CREATE TABLE pknumber (n INTEGER NOT NULL);
INSERT INTO types VALUES (0, 'ファイル');
INSERT INTO types VALUES (1, 'ディレクトリ');
INSERT INTO types VALUES (2, 'ボリューム');
INSERT INTO types VALUES (3, 'URL');
INSERT INTO pknumber VALUES (1);
