-- Creates the station's database. The two file paths below are the preset ones that
-- CreateDatabaseForSingle and CreateDatabaseForEnterprise swap for the configured DBFilePath and
-- DBLogPath settings. The name is the DatabaseName setting's; CreateDatabaseForEnterprise puts
-- the name the operator enters in its place.
CREATE DATABASE [KnockingBox] ON PRIMARY
( NAME = N'KnockingBox', FILENAME = N'C:\Program Files\Microsoft SQL Server\MSSQL\Data\KnockingBox.mdf' )
LOG ON
( NAME = N'KnockingBox_log', FILENAME = N'C:\Program Files\Microsoft SQL Server\MSSQL\Data\KnockingBox_log.ldf' )
GO
