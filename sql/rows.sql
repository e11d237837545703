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
