-- Creates the station's tables in the database the connection opens.
CREATE TABLE [KNOCKINGBOX] (
    [fldKnockingBoxID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldKnockingBoxRFID] [varchar](50) NULL,
    [fldKnockingBoxSex] [varchar](10) NULL,
    [fldKnockingBoxDentition] [smallint] NULL,
    [fldKnockingBoxEarTag] [varchar](50) NULL,
    [fldKnockingBoxNotes] [varchar](255) NULL,
    [fldKnockingBoxProcessed] [bit] NOT NULL,
    [fldNLISException] [varchar](50) NULL,
    [fldNLISTestingAction] [varchar](255) NULL,
    [fldNLISTestingInstructions] [varchar](1000) NULL,
    [fldKnockingBoxDateTime] [datetime] NULL,
    [fldKnockingBoxLiveWgt] [decimal](18, 2) NULL
)
GO
CREATE TABLE [NLISExceptions] (
    [fldNLISExceptionID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldNLISExceptionType] [varchar](50) NULL,
    [fldNLISExceptionNLISID] [varchar](50) NULL,
    [fldNLISExceptionRFID] [varchar](50) NULL,
    [fldNLISExceptionStatusCode] [varchar](50) NULL,
    [fldNLISExceptionProgramCode] [varchar](50) NULL,
    [fldNLISExceptionDate] [datetime] NULL
)
GO
CREATE TABLE [NLISTesting] (
    [fldNLISTestingID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldNLISTestingType] [varchar](50) NULL,
    [fldNLISTestingProgram] [varchar](50) NULL,
    [fldNLISTestingstatusCode] [varchar](50) NULL,
    [fldNLISTestingStateCode] [varchar](50) NULL,
    [fldNLISTestingProcessorType] [varchar](50) NULL,
    [fldNLISTestingRegim] [varchar](50) NULL,
    [fldNLISTestingBasis] [varchar](50) NULL,
    [fldNLISTestingReportable] [varchar](50) NULL,
    [fldNLISTestingCritical] [varchar](50) NULL,
    [fldNLISTestingResidue] [varchar](50) NULL,
    [fldNLISTestingAction] [varchar](255) NULL,
    [fldNLISTestingInstructions] [varchar](1000) NULL
)
GO
CREATE TABLE [kbRFiDBuffer] (
    [RFiDBufferID] [uniqueidentifier] NOT NULL PRIMARY KEY,
    [ScannedDateTime] [datetime] NULL,
    [ScannedData] [nvarchar](max) NULL,
    [ScannedIsRFiD] [bit] NULL
)
GO
CREATE TABLE [CONFIG] (
    [fldConfigName] [varchar](50) NOT NULL PRIMARY KEY,
    [fldConfigValue] [varchar](255) NULL
)
GO
INSERT INTO [CONFIG] ([fldConfigName], [fldConfigValue]) VALUES ('RFiDSerialNumber', '1000')
GO
