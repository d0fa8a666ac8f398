-- The tables that the Backup Now page and its helpers read and write.
CREATE TABLE [BackupSettings] (
    [BackupsToKeep] int NOT NULL,
    [BackupFilePath] nvarchar(max) NULL,
    [BackupUserName] nvarchar(max) NULL,
    [BackupPassword] nvarchar(max) NULL,
    [ExcludeDBBackup] bit NOT NULL
)
GO
CREATE TABLE [BackupStatus] (
    [BackupStatusID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BackupDate] datetime NOT NULL,
    [DBBackupName] nvarchar(max) NULL,
    [WebBackupName] nvarchar(max) NULL,
    [BackupDetail] nvarchar(max) NULL,
    [BackupStatus] bit NOT NULL
)
GO
CREATE TABLE [DebugInfo] (
    [DebugInfoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DebugDate] datetime NOT NULL,
    [Category] nvarchar(max) NULL,
    [Details] nvarchar(max) NULL,
    [DebugType] nvarchar(max) NULL
)
GO
CREATE TABLE [SecurityAdminRoles] (
    [UserID] nvarchar(100) NOT NULL,
    [RoleName] nvarchar(100) NOT NULL
)
GO
