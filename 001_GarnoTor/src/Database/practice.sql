-- Practice database (SQL Server): what the persistent classes do not create but the jobs read.
-- The SQL Server stand-in (stubs/sqlserver.py) loads this file into a new database file; the
-- program's AutoCreateOption.SchemaOnly then adds the mapped tables and columns that are missing.

-- Mapped tables that the RemindersToSend view reads, with the columns it reads.
CREATE TABLE [dbo].[Client] (
    [ClientGUID] uniqueidentifier NOT NULL PRIMARY KEY,
    [SMS_Reminder] bit NULL,
    [Email_Reminder] bit NULL
);

-- RemindPhone, RemindLetter and RecordSerialNumber (the appointment's GUID as text) are named
-- only by SMSProcessor.UpdateAppointmentReminderInfo.
CREATE TABLE [dbo].[Appointments] (
    [AppointmentGUID] uniqueidentifier NOT NULL PRIMARY KEY,
    [ClientGUID] uniqueidentifier NULL,
    [AppointmentDate] datetime NULL,
    [AppointmentStartTime] datetime NULL,
    [LabelID] int NULL,
    [PractitionerID] int NULL,
    [AppointmentCancelled] bit NULL,
    [RemindPhone] bit NOT NULL DEFAULT 0,
    [RemindLetter] bit NOT NULL DEFAULT 0,
    [RecordSerialNumber] AS (CONVERT(nvarchar(36), [AppointmentGUID]))
);

-- Options read by Main.getDBOptionValue.
CREATE TABLE [dbo].[DBOptions] (
    [DBOptionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DBOption] nvarchar(50) NULL,
    [DBOptionValue] nvarchar(50) NULL
);

-- Read by SchedulerMainForm.CheckConnection; a row with 'VoiceOnly' marks a voice-only licence.
CREATE TABLE [dbo].[tbclinicCard] (
    [VoiceOnlyClinicLicense] nvarchar(50) NULL
);
GO

-- Appointments still to be reminded: DeliveryType 3 for clients who take SMS reminders, 1 for
-- those who take e-mail ones, until UpdateAppointmentReminderInfo marks the appointment.
CREATE VIEW [dbo].[RemindersToSend] AS
SELECT a.[AppointmentGUID], a.[ClientGUID], a.[AppointmentDate], a.[AppointmentStartTime],
       a.[LabelID], a.[PractitionerID], 3 AS [DeliveryType]
FROM [dbo].[Appointments] a INNER JOIN [dbo].[Client] c ON c.[ClientGUID] = a.[ClientGUID]
WHERE c.[SMS_Reminder] = 1 AND a.[RemindPhone] = 0 AND a.[AppointmentCancelled] = 0
UNION ALL
SELECT a.[AppointmentGUID], a.[ClientGUID], a.[AppointmentDate], a.[AppointmentStartTime],
       a.[LabelID], a.[PractitionerID], 1 AS [DeliveryType]
FROM [dbo].[Appointments] a INNER JOIN [dbo].[Client] c ON c.[ClientGUID] = a.[ClientGUID]
WHERE c.[Email_Reminder] = 1 AND a.[RemindLetter] = 0 AND a.[AppointmentCancelled] = 0;
GO
