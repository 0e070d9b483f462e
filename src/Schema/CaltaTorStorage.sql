-- The table of one workspace on CaltaTor storage, in database `workspaces`. The vendor's storage
-- server provides it; its name is the workspace's root id (the short id that comes with the
-- server coordinates, WS_SFTP_Root), so replace ROOT_ID with that id before loading, e.g.
--   sed 's/ROOT_ID/DR0000000001/' CaltaTorStorage.sql | mariadb workspaces
-- Columns as src/SQL_File.vb and src/Code_SyncMySQL.vb use them: one row per file, folder
-- (file_name '') or log file and storage place (servernr 1 to 3); ihelp_filepathnamesrvnr is the
-- MD5 of servernr & file_pathname (32 hex digits, or 47 with dashes).
CREATE TABLE IF NOT EXISTS ROOT_ID (
  id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  workspaceid VARCHAR(40) NOT NULL,
  servernr INT NOT NULL,
  file_name VARCHAR(255) NOT NULL,
  file_path VARCHAR(1024) NOT NULL,
  file_pathname VARCHAR(1024) NOT NULL,
  file_size_Byte BIGINT NOT NULL,
  file_content LONGBLOB NOT NULL,
  ihelp_filepathnamesrvnr VARCHAR(47) NOT NULL,
  KEY hash_per_server (servernr, ihelp_filepathnamesrvnr)
) DEFAULT CHARSET = utf8mb4;
