-- Backups go to the local folder as the local account that the start command makes; the user
-- "admin" may run them.
INSERT INTO [BackupSettings] (BackupsToKeep, BackupFilePath, BackupUserName, BackupPassword, ExcludeDBBackup) VALUES (3, N'/var/backups/backupnow', N'.\backupsvc', N'Backup-Svc-2026', 0)
GO
INSERT INTO [SecurityAdminRoles] (UserID, RoleName) VALUES (N'admin', N'PS Backups and Upgrades')
GO
