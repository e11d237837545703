-- Rows that a first login and the jobs read. The administrator 'admin' has no password here: the program stores
-- passwords encrypted by its own clsSecurity.EncryptString with static_GlobalPassword, so start.sh sets it (and the
-- encrypted FTP login) with the program's bradavel.foundation.dll once that is built.

USE [_BRADAVEL]
GO
INSERT INTO [_user].[Types] ([Type]) VALUES ('Login'), ('Logoff'), ('ContextSwitch'), ('PlugIn');
INSERT INTO [_user].[Users] ([User], [Password], [IsAdmin], [IsLocked], [IsOnline], [Description]) VALUES ('admin', NULL, 1, 0, 0, 'Administrator');
INSERT INTO [_user].[Settings] ([FK_User], [Key], [Value]) SELECT [ID], 'Credits', '1000' FROM [_user].[Users] WHERE [User] = 'admin';
GO

-- Exam media: uploaded to FTP_URL + WebFilePathAbsolute, shown from website + WebFilePathRelative.
INSERT INTO [_sys].[Settings] ([Key], [Value]) VALUES
    ('website', 'http://127.0.0.1:8080/'),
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
    ('VideoSuffixThumbnail', '_videothumbnail'),
    ('DefaultVideoFormat', 'mp4'),
    ('DefaultVideoThumbnailFormat', 'png'),
    ('DefaultCreditCost', '0'),
    ('AutoTranslateExam', '0'),
    ('AutoTranslateQuestions', '0'),
    ('AutoTranslateAnswers', '0'),
    ('AutoTranslateSourceCulture', 'de-DE');
GO

-- Reporting: the data type of the setting keys, the keys a report reads (bradavel.reporting.data clsReport), the export
-- types the Export menu and the settings grid's list offer (the grid stores the [Key], which clsReport.Export reads;
-- per culture: 'Default' after a login with no saved culture, the languages' cultures, and '' for the invariant
-- culture of a run under LANG=C.UTF-8)
-- and one sample report, ReportsInGroups.rdlc, that ships in the program folder (Path 'local').
INSERT INTO [_reporting].[DataTypes] ([DataType], [Description]) VALUES ('String', 'Text');
INSERT INTO [_reporting].[SettingKeys] ([FK_DataType], [Key], [Order], [IsMandatory], [IsMultiple], [IsShown], [Description]) VALUES
    (1, 'Path', 1, 1, 0, 1, 'Folder of the report file; local = the program folder'),
    (1, 'File', 2, 1, 0, 1, 'Report file (.rdlc); {culture} stands for the current culture'),
    (1, 'ExportType', 3, 1, 0, 1, 'Format Export writes: XLS, PDF, EMF or CSV'),
    (1, 'DataSet', 4, 0, 1, 1, 'A data set of the report: Filter01 = its name, Value = its query');
INSERT INTO [_reporting].[SettingKeyValues] ([FK_SettingKey], [CultureInfo], [Key], [Value])
SELECT k.[ID], c.[CultureInfo], t.[Value], t.[Value]
FROM [_reporting].[SettingKeys] k
CROSS JOIN (SELECT 'Default' AS [CultureInfo] UNION ALL SELECT 'en-US' UNION ALL SELECT 'de-DE' UNION ALL SELECT '') c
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

-- The demo exam a new user sees (IsDemo = 1 shows it to every user): two categories, one exam with a single-answer
-- and a multiple-answer question, a chapter, a picture and a help for the exam and for its first question, and a
-- video for the exam. The media files are made and served by stubs/WebSite/start.sh.
INSERT INTO [_exam].[Categories] ([FK_ID], [Category], [Description], [Order]) VALUES (NULL, 'Demo', 'Exams to try the program', 1);
INSERT INTO [_exam].[Categories] ([FK_ID], [Category], [Description], [Order]) SELECT [ID], 'First steps', 'A first short exam', 1 FROM [_exam].[Categories] WHERE [Category] = 'Demo';
INSERT INTO [_exam].[Exams] ([FK_Category], [Exam], [CountAnswersToPass], [EstimatedTime], [EstimatedTimeWarning], [CreditCost], [IsDemo], [IsExercise], [Description], [CountQuestions])
    SELECT [ID], 'Demo exam', 1, '00:10:00', '00:02:00', 0, 1, 0, 'Two questions: one with a single answer, one with several answers.', 2 FROM [_exam].[Categories] WHERE [Category] = 'First steps';
INSERT INTO [_exam].[Questions] ([Question], [Order], [Description]) VALUES
    ('Which of these is a prime number?', 1, 'One answer is correct.'),
    ('Which of these are even numbers?', 2, 'Several answers are correct.');
INSERT INTO [_exam].[Answers] ([FK_Question], [Answer], [Order], [IsCorrect]) SELECT [ID], '7', 1, 1 FROM [_exam].[Questions] WHERE [Order] = 1 AND [Question] LIKE 'Which of these is a prime%';
INSERT INTO [_exam].[Answers] ([FK_Question], [Answer], [Order], [IsCorrect]) SELECT [ID], '8', 2, 0 FROM [_exam].[Questions] WHERE [Order] = 1 AND [Question] LIKE 'Which of these is a prime%';
INSERT INTO [_exam].[Answers] ([FK_Question], [Answer], [Order], [IsCorrect]) SELECT [ID], '9', 3, 0 FROM [_exam].[Questions] WHERE [Order] = 1 AND [Question] LIKE 'Which of these is a prime%';
INSERT INTO [_exam].[Answers] ([FK_Question], [Answer], [Order], [IsCorrect]) SELECT [ID], '2', 1, 1 FROM [_exam].[Questions] WHERE [Question] LIKE 'Which of these are even%';
INSERT INTO [_exam].[Answers] ([FK_Question], [Answer], [Order], [IsCorrect]) SELECT [ID], '3', 2, 0 FROM [_exam].[Questions] WHERE [Question] LIKE 'Which of these are even%';
INSERT INTO [_exam].[Answers] ([FK_Question], [Answer], [Order], [IsCorrect]) SELECT [ID], '4', 3, 1 FROM [_exam].[Questions] WHERE [Question] LIKE 'Which of these are even%';
INSERT INTO [_exam].[AssignExamsQuestions] ([FK_Exam], [FK_Question]) SELECT e.[ID], q.[ID] FROM [_exam].[Exams] e, [_exam].[Questions] q WHERE e.[Exam] = 'Demo exam' AND q.[Question] LIKE 'Which of these %';
INSERT INTO [_exam].[Chapters] ([Chapter], [Description]) VALUES ('Numbers', 'Questions about numbers');
INSERT INTO [_exam].[AssignQuestionsChapters] ([FK_Question], [FK_Chapter]) SELECT q.[ID], c.[ID] FROM [_exam].[Questions] q, [_exam].[Chapters] c WHERE q.[Question] LIKE 'Which of these %' AND c.[Chapter] = 'Numbers';
INSERT INTO [_exam].[Pictures] ([FK_Exam], [PictureURL], [PictureURLOriginal], [PictureURLThumbnail])
    SELECT [ID], 'media/1_Exam.png', 'media/1_Exam_original.png', 'media/1_Exam_thumbnail.png' FROM [_exam].[Exams] WHERE [Exam] = 'Demo exam';
INSERT INTO [_exam].[Pictures] ([FK_Question], [PictureURL], [PictureURLOriginal], [PictureURLThumbnail])
    SELECT [ID], 'media/2_Question.png', 'media/2_Question_original.png', 'media/2_Question_thumbnail.png' FROM [_exam].[Questions] WHERE [Question] LIKE 'Which of these is a prime%';
INSERT INTO [_exam].[Videos] ([FK_Exam], [VideoURL], [VideoThumbnailURL])
    SELECT [ID], 'media/1_Exam.mp4', 'media/1_Exam_videothumbnail.png' FROM [_exam].[Exams] WHERE [Exam] = 'Demo exam';
INSERT INTO [_exam].[Help] ([FK_Exam], [IsTip], [Help]) SELECT [ID], 0, 'Pick the answers you think are right; Finish shows the result.' FROM [_exam].[Exams] WHERE [Exam] = 'Demo exam';
INSERT INTO [_exam].[Help] ([FK_Question], [IsTip], [Help]) SELECT [ID], 1, 'A prime number can only be divided by 1 and itself.' FROM [_exam].[Questions] WHERE [Question] LIKE 'Which of these is a prime%';
GO
