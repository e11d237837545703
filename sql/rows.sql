-- Rows that a first login and the jobs read. The administrator 'admin' has no password here: the program stores
-- passwords encrypted by its own clsSecurity.EncryptString with static_GlobalPassword, so start.sh sets it (and the
-- encrypted FTP login) with the program's bradavel.foundation.dll once that is built.

USE [_BRADAVEL]
GO
INSERT INTO [_user].[Types] ([Type]) VALUES ('Login'), ('Logoff'), ('ContextSwitch'), ('PlugIn');
INSERT INTO [_user].[Users] ([User], [Password], [IsAdmin], [IsLocked], [IsOnline], [Description]) VALUES ('admin', NULL, 1, 0, 0, 'Administrator');
INSERT INTO [_user].[Settings] ([FK_User], [Key], [Value]) SELECT [ID], 'Credits', '1000' FROM [_user].[Users] WHERE [User] = 'admin';
GO

USE [online-dorterex]
GO
-- Exam media: uploaded to FTP_URL + WebFilePathAbsolute, shown from website + WebFilePathRelative.
INSERT INTO [_sys].[Settings] ([Key], [Value]) VALUES
    ('website', 'http://127.0.0.1/'),
    ('FTP_URL', 'ftp://127.0.0.1/'),
    ('FTP_Username', NULL),
    ('FTP_Password', NULL),
    ('WebFilePathAbsolute', 'media/'),
    ('WebFilePathRelative', 'media/'),
    ('DefaultPictureFormat', 'png'),
    ('PictureHeight', '600'),
    ('PictureWidth', '800'),
    ('PictureThumbnailHeight', '120'),
    ('PictureThumbnailWidth', '160'),
    ('PictureSuffix', ''),
    ('PictureSuffixOriginal', '_original'),
    ('PictureSuffixThumbnail', '_thumbnail'),
    ('VideoSuffix', ''),
    ('VideoSuffixThumbnail', '_thumbnail'),
    ('DefaultVideoFormat', 'mp4'),
    ('DefaultVideoThumbnailFormat', 'png'),
    ('DefaultCreditCost', '0'),
    ('AutoTranslateExam', '0'),
    ('AutoTranslateQuestions', '0'),
    ('AutoTranslateAnswers', '0'),
    ('AutoTranslateSourceCulture', 'de-DE');
GO

USE [_BRADAVEL]
GO
-- Reporting: the data type of the setting keys, the keys a report reads (031 clsReport), the export
-- types the Export menu offers (per culture; '' is the invariant culture of a run under LANG=C.UTF-8)
-- and one sample report, ReportsInGroups.rdlc, that ships in the program folder (Path 'local').
INSERT INTO [_reporting].[DataTypes] ([DataType], [Description]) VALUES ('String', 'Text');
INSERT INTO [_reporting].[SettingKeys] ([FK_DataType], [Key], [Order], [IsMandatory], [IsMultiple], [IsShown], [Description]) VALUES
    (1, 'Path', 1, 1, 0, 1, 'Folder of the report file; local = the program folder'),
    (1, 'File', 2, 1, 0, 1, 'Report file (.rdlc); {culture} stands for the current culture'),
    (1, 'ExportType', 3, 1, 0, 1, 'Format Export writes: XLS, PDF, EMF or CSV'),
    (1, 'DataSet', 4, 0, 1, 1, 'A data set of the report: Filter01 = its name, Value = its query');
INSERT INTO [_reporting].[SettingKeyValues] ([FK_SettingKey], [CultureInfo], [Value])
SELECT k.[ID], c.[CultureInfo], t.[Value]
FROM [_reporting].[SettingKeys] k
CROSS JOIN (SELECT 'en-US' AS [CultureInfo] UNION ALL SELECT 'de-DE' UNION ALL SELECT '') c
CROSS JOIN (SELECT 'XLS' AS [Value] UNION ALL SELECT 'PDF' UNION ALL SELECT 'EMF' UNION ALL SELECT 'CSV') t
WHERE k.[Key] = 'ExportType';
INSERT INTO [_reporting].[Groups] ([Group], [Description]) VALUES ('Samples', 'Sample reports');
INSERT INTO [_reporting].[Reports] ([Report], [Description]) VALUES ('Reports in groups', 'Every report with its groups');
INSERT INTO [_reporting].[AssignGroupsReports] ([FK_Group], [FK_Report])
SELECT g.[ID], r.[ID] FROM [_reporting].[Groups] g, [_reporting].[Reports] r WHERE g.[Group] = 'Samples' AND r.[Report] = 'Reports in groups';
INSERT INTO [_reporting].[Settings] ([FK_Parent], [FK_SettingKey], [Value], [Filter01], [Order])
SELECT r.[ID], k.[ID], v.[Value], v.[Filter01], k.[Order]
FROM [_reporting].[Reports] r
CROSS JOIN [_reporting].[SettingKeys] k
INNER JOIN (SELECT 'Path' AS [Key], 'local' AS [Value], NULL AS [Filter01]
            UNION ALL SELECT 'File', 'ReportsInGroups.rdlc', NULL
            UNION ALL SELECT 'ExportType', 'PDF', NULL
            UNION ALL SELECT 'DataSet', 'SELECT g.[Group], r.[Report], r.[Description] FROM [_BRADAVEL].[_reporting].[Groups] g INNER JOIN [_BRADAVEL].[_reporting].[AssignGroupsReports] a ON a.[FK_Group] = g.[ID] INNER JOIN [_BRADAVEL].[_reporting].[Reports] r ON r.[ID] = a.[FK_Report] ORDER BY g.[Group], r.[Report]', 'ReportsInGroups') v ON v.[Key] = k.[Key]
WHERE r.[Report] = 'Reports in groups';
GO
