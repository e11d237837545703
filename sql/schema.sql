-- Database schema of briraRo and bradavel for SQL Server (T-SQL): every table, view and table-valued function the
-- code reads or writes, all in [_BRADAVEL]: the exams (briraRo.data, whose plug-ins take the database the host hands
-- them), the users, processing and reporting (bradavel). [online-dorterex], the database the program's briraRo
-- connection opens on at the login, stays empty. Applied by stubs/SqlServer/start.sh; first rows are in rows.sql.

CREATE DATABASE [online-dorterex]
GO
CREATE DATABASE [_BRADAVEL]
GO
USE [_BRADAVEL]
GO
CREATE SCHEMA [_exam]
GO
CREATE SCHEMA [_log]
GO
CREATE SCHEMA [_sys]
GO

CREATE TABLE [_exam].[Exams] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Category] INT NULL,
    [Exam] NVARCHAR(255) NOT NULL,
    [CountAnswersToPass] INT NULL,
    [EstimatedTime] NVARCHAR(8) NULL,
    [EstimatedTimeWarning] NVARCHAR(8) NULL,
    [CreditCost] INT NULL,
    [IsDemo] INT NOT NULL DEFAULT 0,
    [IsExercise] INT NOT NULL DEFAULT 0,
    [Description] NVARCHAR(MAX) NULL,
    [CountQuestions] INT NOT NULL DEFAULT 0
);
CREATE TABLE [_exam].[Questions] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Question] NVARCHAR(MAX) NOT NULL,
    [Order] INT NULL,
    [Description] NVARCHAR(MAX) NULL
);
CREATE TABLE [_exam].[Answers] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Question] INT NOT NULL,
    [Answer] NVARCHAR(MAX) NULL,
    [Order] INT NULL,
    [IsCorrect] INT NOT NULL DEFAULT 0,
    [Description] NVARCHAR(MAX) NULL
);
CREATE TABLE [_exam].[Chapters] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Chapter] NVARCHAR(255) NOT NULL,
    [Description] NVARCHAR(MAX) NULL
);
CREATE TABLE [_exam].[Categories] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_ID] INT NULL,
    [Category] NVARCHAR(255) NOT NULL,
    [Description] NVARCHAR(MAX) NULL,
    [IsLocked] INT NOT NULL DEFAULT 0,
    [IsEnabled] INT NOT NULL DEFAULT 1,
    [Order] INT NULL
);
CREATE TABLE [_exam].[Groups] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_ID] INT NULL,
    [Group] NVARCHAR(255) NOT NULL,
    [Description] NVARCHAR(MAX) NULL,
    [IsLocked] INT NOT NULL DEFAULT 0,
    [IsEnabled] INT NOT NULL DEFAULT 1,
    [Order] INT NULL
);
CREATE TABLE [_exam].[AssignExamsGroups] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_Exam] INT NOT NULL, [FK_Group] INT NOT NULL);
CREATE TABLE [_exam].[AssignExamsQuestions] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_Exam] INT NOT NULL, [FK_Question] INT NOT NULL);
CREATE TABLE [_exam].[AssignQuestionsChapters] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_Question] INT NOT NULL, [FK_Chapter] INT NOT NULL);
CREATE TABLE [_exam].[AssignGroupsUsers] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_Group] INT NOT NULL, [FK_User] INT NOT NULL);
CREATE TABLE [_exam].[AssignCategoriesUsers] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_Category] INT NOT NULL, [FK_User] INT NOT NULL);
CREATE TABLE [_exam].[Pictures] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Exam] INT NULL,
    [FK_Question] INT NULL,
    [FK_Answer] INT NULL,
    [FK_Help] INT NULL,
    [Picture] NVARCHAR(MAX) NULL,
    [PictureOriginal] NVARCHAR(MAX) NULL,
    [PictureThumbnail] NVARCHAR(MAX) NULL,
    [PictureURL] NVARCHAR(1000) NULL,
    [PictureURLOriginal] NVARCHAR(1000) NULL,
    [PictureURLThumbnail] NVARCHAR(1000) NULL
);
CREATE TABLE [_exam].[Videos] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Exam] INT NULL,
    [FK_Question] INT NULL,
    [FK_Answer] INT NULL,
    [FK_Help] INT NULL,
    [Video] NVARCHAR(MAX) NULL,
    [VideoThumbnail] NVARCHAR(MAX) NULL,
    [VideoURL] NVARCHAR(1000) NULL,
    [VideoThumbnailURL] NVARCHAR(1000) NULL
);
CREATE TABLE [_exam].[Help] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Exam] INT NULL,
    [FK_Question] INT NULL,
    [FK_Answer] INT NULL,
    [IsTip] BIT NOT NULL DEFAULT 0,
    [Help] NVARCHAR(MAX) NULL
);

CREATE TABLE [_log].[Exams] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SessionID] UNIQUEIDENTIFIER NOT NULL DEFAULT (NEWID()),
    [FK_Exam] INT NOT NULL,
    [FK_User] INT NOT NULL,
    [IsExercise] INT NOT NULL DEFAULT 0,
    [Start] DATETIME NULL,
    [End] DATETIME NULL,
    [Created] DATETIME NOT NULL DEFAULT (GETDATE()),
    [CreatedBy] NVARCHAR(128) NULL
);
CREATE TABLE [_log].[Questions] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SessionID] UNIQUEIDENTIFIER NOT NULL,
    [FK_Question] INT NOT NULL,
    [FK_User] INT NOT NULL,
    [IsMarked] INT NOT NULL DEFAULT 0,
    [Start] DATETIME NULL,
    [End] DATETIME NULL,
    [Created] DATETIME NOT NULL DEFAULT (GETDATE()),
    [CreatedBy] NVARCHAR(128) NULL
);
CREATE TABLE [_log].[Answers] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SessionID] UNIQUEIDENTIFIER NOT NULL,
    [FK_Answer] INT NOT NULL,
    [FK_User] INT NOT NULL,
    [Created] DATETIME NOT NULL DEFAULT (GETDATE()),
    [CreatedBy] NVARCHAR(128) NULL
);

CREATE TABLE [_sys].[Settings] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Type] NVARCHAR(50) NULL,
    [Key] NVARCHAR(255) NOT NULL,
    [Value] NVARCHAR(MAX) NULL,
    [Description] NVARCHAR(MAX) NULL
);
GO

-- The category tree as paths: Vector = the names from the root, joined by @Separator; Bottom = no children.
CREATE FUNCTION [_exam].[GetCategoriesVectors] (@Separator NVARCHAR(10) = N' - ', @StartID INT = 0)
RETURNS TABLE
AS
RETURN
WITH [v] ([ID], [Vector], [VectorLevel]) AS (
    SELECT c.[ID], CAST(c.[Category] AS NVARCHAR(4000)), 0
    FROM [_exam].[Categories] c
    WHERE ISNULL(c.[FK_ID], 0) = @StartID
    UNION ALL
    SELECT c.[ID], CAST(v.[Vector] + @Separator + c.[Category] AS NVARCHAR(4000)), v.[VectorLevel] + 1
    FROM [_exam].[Categories] c
    INNER JOIN [v] ON c.[FK_ID] = v.[ID]
)
SELECT v.[Vector], c.[Category] AS [VectorText], v.[VectorLevel], c.[ID], c.[FK_ID], c.[Description],
       CAST(c.[IsLocked] AS BIT) AS [IsLocked], CAST(c.[IsEnabled] AS BIT) AS [IsEnabled], c.[Order],
       CAST(CASE WHEN EXISTS (SELECT 1 FROM [_exam].[Categories] k WHERE k.[FK_ID] = c.[ID]) THEN 0 ELSE 1 END AS BIT) AS [Bottom]
FROM [v]
INNER JOIN [_exam].[Categories] c ON c.[ID] = v.[ID]
GO

CREATE FUNCTION [_exam].[GetGroupsVectors] (@Separator NVARCHAR(10) = N' - ', @StartID INT = 0)
RETURNS TABLE
AS
RETURN
WITH [v] ([ID], [Vector], [VectorLevel]) AS (
    SELECT g.[ID], CAST(g.[Group] AS NVARCHAR(4000)), 0
    FROM [_exam].[Groups] g
    WHERE ISNULL(g.[FK_ID], 0) = @StartID
    UNION ALL
    SELECT g.[ID], CAST(v.[Vector] + @Separator + g.[Group] AS NVARCHAR(4000)), v.[VectorLevel] + 1
    FROM [_exam].[Groups] g
    INNER JOIN [v] ON g.[FK_ID] = v.[ID]
)
SELECT v.[Vector], g.[Group] AS [VectorText], v.[VectorLevel], g.[ID], g.[FK_ID], g.[Description],
       CAST(g.[IsLocked] AS BIT) AS [IsLocked], CAST(g.[IsEnabled] AS BIT) AS [IsEnabled], g.[Order],
       CAST(CASE WHEN EXISTS (SELECT 1 FROM [_exam].[Groups] k WHERE k.[FK_ID] = g.[ID]) THEN 0 ELSE 1 END AS BIT) AS [Bottom]
FROM [v]
INNER JOIN [_exam].[Groups] g ON g.[ID] = v.[ID]
GO

-- One row per exam session, logged question and answer of that question. An answer is correct when it was chosen
-- exactly if it is a correct one; a question when each of its answers was so (the rule of
-- clsQuestion.IsAnsweredCorrect); an exam is passed with at least CountAnswersToPass correct questions.
CREATE VIEW [_log].[GetExamSessions] AS
SELECT le.[SessionID], le.[FK_User] AS [UserID], e.[ID] AS [ExamID], e.[Exam], e.[Description] AS [ExamDescription],
       e.[EstimatedTime] AS [ExamEstimatedTime], e.[EstimatedTimeWarning] AS [ExamEstimatedTimeWarning], e.[IsDemo], e.[CreditCost],
       e.[CountAnswersToPass], le.[IsExercise], le.[Start] AS [StartExam], le.[End] AS [EndExam],
       DATEDIFF(SECOND, le.[Start], le.[End]) AS [ExamRunTime],
       CASE WHEN (SELECT COUNT(*) FROM [_log].[Questions] lq2
                  WHERE lq2.[SessionID] = le.[SessionID]
                  AND NOT EXISTS (SELECT 1 FROM [_exam].[Answers] a2
                                  WHERE a2.[FK_Question] = lq2.[FK_Question]
                                  AND a2.[IsCorrect] <> CASE WHEN EXISTS (SELECT 1 FROM [_log].[Answers] la
                                                                          WHERE la.[SessionID] = le.[SessionID] AND la.[FK_Answer] = a2.[ID]) THEN 1 ELSE 0 END))
                 >= ISNULL(e.[CountAnswersToPass], 0) THEN 1 ELSE 0 END AS [ExamSuccess],
       q.[ID] AS [QuestionID], q.[Question], q.[Description] AS [QuestionDescription], q.[Order] AS [QuestionOrder], lq.[IsMarked],
       lq.[Start] AS [StartQuestion], lq.[End] AS [EndQuestion], DATEDIFF(SECOND, lq.[Start], lq.[End]) AS [QuestionRunTime],
       CASE WHEN NOT EXISTS (SELECT 1 FROM [_exam].[Answers] a2
                             WHERE a2.[FK_Question] = q.[ID]
                             AND a2.[IsCorrect] <> CASE WHEN EXISTS (SELECT 1 FROM [_log].[Answers] la
                                                                     WHERE la.[SessionID] = le.[SessionID] AND la.[FK_Answer] = a2.[ID]) THEN 1 ELSE 0 END)
            THEN 1 ELSE 0 END AS [CorrectQuestion],
       a.[ID] AS [AnswerID], a.[Answer], a.[Description] AS [AnswerDescription], a.[Order] AS [AnswerOrder], a.[IsCorrect],
       CASE WHEN a.[IsCorrect] = CASE WHEN EXISTS (SELECT 1 FROM [_log].[Answers] la
                                                   WHERE la.[SessionID] = le.[SessionID] AND la.[FK_Answer] = a.[ID]) THEN 1 ELSE 0 END
            THEN 1 ELSE 0 END AS [CorrectAnswer]
FROM [_log].[Exams] le
INNER JOIN [_exam].[Exams] e ON e.[ID] = le.[FK_Exam]
INNER JOIN [_log].[Questions] lq ON lq.[SessionID] = le.[SessionID]
INNER JOIN [_exam].[Questions] q ON q.[ID] = lq.[FK_Question]
INNER JOIN [_exam].[Answers] a ON a.[FK_Question] = q.[ID]
GO

CREATE SCHEMA [_user]
GO
CREATE SCHEMA [_processing]
GO
CREATE SCHEMA [_reporting]
GO

CREATE TABLE [_sys].[DataTypes] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DataType] NVARCHAR(50) NOT NULL,
    [Description] NVARCHAR(255) NULL
);

CREATE TABLE [_user].[Users] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [GUID] UNIQUEIDENTIFIER NOT NULL DEFAULT (NEWID()),
    [FK_Parent] INT NULL,
    [FK_Address] INT NULL,
    [User] NVARCHAR(255) NOT NULL UNIQUE,
    [Password] NVARCHAR(512) NULL,
    [IsAdmin] INT NOT NULL DEFAULT 0,
    [IsLocked] INT NOT NULL DEFAULT 0,
    [IsOnline] INT NOT NULL DEFAULT 0,
    [Expiry] DATETIME NULL,
    [LastLogin] DATETIME NULL,
    [LastLogoff] DATETIME NULL,
    [Executable] NVARCHAR(1000) NULL,
    [Description] NVARCHAR(MAX) NULL
);
CREATE TABLE [_user].[Settings] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_User] INT NOT NULL, [Key] NVARCHAR(255) NOT NULL, [Value] NVARCHAR(MAX) NULL);
CREATE TABLE [_user].[Permissions] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_User] INT NULL, [FK_Group] INT NULL, [Type] NVARCHAR(50) NOT NULL, [Value] NVARCHAR(255) NULL);
CREATE TABLE [_user].[Types] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [Type] NVARCHAR(50) NOT NULL);
CREATE TABLE [_user].[Groups] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [Group] NVARCHAR(255) NOT NULL, [Description] NVARCHAR(MAX) NULL);
CREATE TABLE [_user].[AssignGroupsUsers] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_Group] INT NOT NULL, [FK_User] INT NOT NULL);
CREATE TABLE [_user].[Log] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_User] INT NOT NULL,
    [FK_Type] INT NULL,
    [Timestamp] DATETIME NOT NULL,
    [Description] NVARCHAR(MAX) NULL
);
CREATE TABLE [_user].[Chat] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_UserTO] INT NOT NULL,
    [FK_UserFROM] INT NOT NULL,
    [Text] NVARCHAR(MAX) NULL,
    [Read] INT NOT NULL DEFAULT 0,
    [Created] DATETIME NOT NULL DEFAULT (GETDATE())
);
CREATE TABLE [_user].[DetailKeys] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_DataType] INT NULL,
    [Key] NVARCHAR(255) NOT NULL,
    [Order] INT NULL,
    [Template] NVARCHAR(255) NULL,
    [IsMandatory] SMALLINT NOT NULL DEFAULT 0,
    [IsMultiple] SMALLINT NOT NULL DEFAULT 0,
    [IsMultiline] SMALLINT NOT NULL DEFAULT 0,
    [IsShown] SMALLINT NOT NULL DEFAULT 1,
    [IsLocked] SMALLINT NOT NULL DEFAULT 0,
    [DefaultValue] NVARCHAR(255) NULL,
    [Description] NVARCHAR(MAX) NULL
);
CREATE TABLE [_user].[DetailKeyTexts] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_DetailKey] INT NOT NULL, [CultureInfo] NVARCHAR(20) NOT NULL, [Text] NVARCHAR(255) NULL);
-- The column order is read by position (ID, FK_DetailKey, CultureInfo, Value, Key).
CREATE TABLE [_user].[DetailKeyValues] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_DetailKey] INT NOT NULL, [CultureInfo] NVARCHAR(20) NOT NULL, [Value] NVARCHAR(MAX) NULL, [Key] NVARCHAR(255) NULL);
CREATE TABLE [_user].[Details] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Parent] INT NOT NULL,
    [FK_DetailKey] INT NOT NULL,
    [Value] NVARCHAR(MAX) NULL,
    [Filter01] NVARCHAR(255) NULL,
    [Filter02] NVARCHAR(255) NULL,
    [Filter03] NVARCHAR(255) NULL,
    [Filter04] NVARCHAR(255) NULL,
    [Filter05] NVARCHAR(255) NULL,
    [Order] INT NULL,
    [Description] NVARCHAR(MAX) NULL
);

CREATE TABLE [_processing].[Processes] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_ID] INT NULL,
    [Process] NVARCHAR(255) NOT NULL,
    [Description] NVARCHAR(MAX) NULL,
    [IsLocked] INT NOT NULL DEFAULT 0,
    [IsEnabled] INT NOT NULL DEFAULT 1,
    [Order] INT NULL
);
CREATE TABLE [_processing].[Parameters] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Process] INT NOT NULL,
    [FK_DataType] INT NULL,
    [Parameter] NVARCHAR(255) NOT NULL,
    [Description] NVARCHAR(MAX) NULL,
    [Value] NVARCHAR(MAX) NULL
);
CREATE TABLE [_processing].[Lists] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Process] INT NOT NULL,
    [Key] NVARCHAR(255) NULL,
    [Key1] NVARCHAR(255) NULL,
    [Key2] NVARCHAR(255) NULL,
    [Key3] NVARCHAR(255) NULL,
    [Key4] NVARCHAR(255) NULL,
    [Key5] NVARCHAR(255) NULL,
    [Value] NVARCHAR(MAX) NULL,
    [Order] INT NULL,
    [Type] NVARCHAR(50) NULL
);

CREATE TABLE [_reporting].[Groups] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [Group] NVARCHAR(255) NOT NULL, [Description] NVARCHAR(MAX) NULL);
CREATE TABLE [_reporting].[Reports] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [Report] NVARCHAR(255) NOT NULL, [Description] NVARCHAR(MAX) NULL);
CREATE TABLE [_reporting].[AssignGroupsReports] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_Group] INT NOT NULL, [FK_Report] INT NOT NULL);
CREATE TABLE [_reporting].[SettingKeys] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_DataType] INT NOT NULL,
    [Key] NVARCHAR(255) NOT NULL,
    [Order] INT NULL,
    [Template] NVARCHAR(255) NULL,
    [IsMandatory] SMALLINT NOT NULL DEFAULT 0,
    [IsMultiple] SMALLINT NOT NULL DEFAULT 0,
    [IsShown] SMALLINT NOT NULL DEFAULT 1,
    [IsLocked] SMALLINT NOT NULL DEFAULT 0,
    [IsMultiline] SMALLINT NOT NULL DEFAULT 0,
    [DefaultValue] NVARCHAR(255) NULL,
    [Description] NVARCHAR(MAX) NULL
);
CREATE TABLE [_reporting].[SettingKeyValues] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_SettingKey] INT NOT NULL, [CultureInfo] NVARCHAR(20) NOT NULL, [Key] NVARCHAR(255) NULL, [Value] NVARCHAR(MAX) NULL);
CREATE TABLE [_reporting].[SettingKeyTexts] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [FK_SettingKey] INT NOT NULL, [CultureInfo] NVARCHAR(20) NOT NULL, [Text] NVARCHAR(255) NULL);
CREATE TABLE [_reporting].[DataTypes] ([ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY, [DataType] NVARCHAR(50) NOT NULL, [Description] NVARCHAR(255) NULL);
-- Rows with the key 'DataSet' hold a report's query (Filter01 = data set name, Value = the SQL).
CREATE TABLE [_reporting].[Settings] (
    [ID] INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FK_Parent] INT NULL,
    [FK_SettingKey] INT NOT NULL,
    [Value] NVARCHAR(MAX) NULL,
    [Filter01] NVARCHAR(255) NULL,
    [Filter02] NVARCHAR(255) NULL,
    [Filter03] NVARCHAR(255) NULL,
    [Filter04] NVARCHAR(255) NULL,
    [Filter05] NVARCHAR(255) NULL,
    [Order] INT NULL,
    [Description] NVARCHAR(MAX) NULL
);
GO

CREATE VIEW [_user].[GetDetails] AS
SELECT d.[ID], d.[FK_Parent], d.[FK_DetailKey], k.[Key], d.[Value], t.[CultureInfo], t.[Text]
FROM [_user].[Details] d
INNER JOIN [_user].[DetailKeys] k ON k.[ID] = d.[FK_DetailKey]
LEFT JOIN [_user].[DetailKeyTexts] t ON t.[FK_DetailKey] = k.[ID]
GO

CREATE VIEW [_reporting].[GetReportsWithGroups] AS
SELECT r.[ID] AS [ReportID], agr.[FK_Group] AS [GroupID], r.[Report], r.[Description] AS [ReportDescription]
FROM [_reporting].[Reports] r
INNER JOIN [_reporting].[AssignGroupsReports] agr ON agr.[FK_Report] = r.[ID]
GO

-- The process tree as paths, like [_exam].[GetCategoriesVectors].
CREATE FUNCTION [_processing].[GetProcessVectors] (@Separator NVARCHAR(10) = N'.', @StartID INT = 0)
RETURNS TABLE
AS
RETURN
WITH [v] ([ID], [Vector], [VectorLevel]) AS (
    SELECT p.[ID], CAST(p.[Process] AS NVARCHAR(4000)), 0
    FROM [_processing].[Processes] p
    WHERE ISNULL(p.[FK_ID], 0) = @StartID
    UNION ALL
    SELECT p.[ID], CAST(v.[Vector] + @Separator + p.[Process] AS NVARCHAR(4000)), v.[VectorLevel] + 1
    FROM [_processing].[Processes] p
    INNER JOIN [v] ON p.[FK_ID] = v.[ID]
)
SELECT v.[Vector], p.[Process] AS [VectorText], v.[VectorLevel], p.[ID], p.[FK_ID], p.[Description],
       CAST(p.[IsLocked] AS BIT) AS [IsLocked], CAST(p.[IsEnabled] AS BIT) AS [IsEnabled], p.[ORDER],
       CAST(CASE WHEN EXISTS (SELECT 1 FROM [_processing].[Processes] k WHERE k.[FK_ID] = p.[ID]) THEN 0 ELSE 1 END AS BIT) AS [Bottom]
FROM [v]
INNER JOIN [_processing].[Processes] p ON p.[ID] = v.[ID]
GO
