/*
 * Holds the bracket-quoted SQL Server names that the data layer builds its query text from: the
 * database, its schemas, and the tables, views, table-valued functions and columns it uses. Every
 * member is a public static string field. None is readonly, so any code can reassign one at
 * runtime and every later query built from it changes. Callers either concatenate a value as it
 * stands or strip the brackets and add their own. For example, clsVideos turns static_Database,
 * static_schema_exam and static_table_Videos into [online-dorterex].[_exam].[Videos].
 */
using System;

namespace briraRo.data
{
	public class _Variables
	{
		/// <summary>
		/// The constructor does nothing. Every member is static, so the fields can be read without
		/// creating an instance.
		/// </summary>
		public _Variables()
		{
				
		}

		/// <summary>
		/// The separators keep a space on each side. Code that splits on them must match the whole
		/// three-character string, not just the middle character.
		/// </summary>
		public static string static_VectorSeperator = " - ";

		public static string static_ChapterSeperator = " | ";

		/// <summary>
		/// Starting credits are stored as text, so a caller that needs a number must parse "0"
		/// itself.
		/// </summary>
		public static string static_InitialCredits = "0";

		/// <summary>
		/// This starts with the same value as static_Database. Because static_Database can be
		/// reassigned, this copy still holds the starting value afterwards.
		/// </summary>
		public static string static_DatabaseOriginal = "[online-dorterex]";
		/// <summary>
		/// The brackets are needed because the name contains a hyphen, which T-SQL accepts inside
		/// an identifier only when it is quoted. clsVideos uses this value both as it stands and
		/// stripped and rebracketed, so either form has to stay a valid identifier.
		/// </summary>
		public static string static_Database = "[online-dorterex]";
		/// <summary>
		/// In clsVideos, the Videos and Pictures tables live in the exam schema, and the Settings
		/// table is opened through the sys schema.
		/// </summary>
		public static string static_schema_exam = "[_exam]";
		public static string static_schema_client = "[_client]";
		public static string static_schema_sys = "[_sys]";
		public static string static_schema_log = "[_log]";
		/// <summary>
		/// Column fields follow the pattern static_attribute_&lt;Table&gt;_&lt;Column&gt;. Many
		/// tables share a column name such as [ID], but each table has its own field, so renaming a
		/// column in one table means changing only that table's field.
		/// </summary>
		public static string static_attribute_Clients_ID = "[ID]";
		public static string static_attribute_Clients_FK_ID = "[FK_ID]";
		public static string static_attribute_Clients_Name = "[Client]";
		public static string static_attribute_Clients_Description = "[Description]";
		public static string static_attribute_Clients_IsLocked = "[IsLocked]";
		public static string static_attribute_Clients_IsEnabled = "[IsEnabled]";
		/// <summary>
		/// [Order] must stay bracketed because ORDER is a reserved word in T-SQL; a bare name would
		/// break any query built from it. The same applies to [Group], [Key], [End] and [Help]
		/// further down.
		/// </summary>
		public static string static_attribute_Clients_Order = "[Order]";
		public static string static_attribute_Categories_ID = "[ID]";
		public static string static_attribute_Categories_FK_ID = "[FK_ID]";
		public static string static_attribute_Categories_Name = "[Category]";
		public static string static_attribute_Categories_Description = "[Description]";
		public static string static_attribute_Categories_IsLocked = "[IsLocked]";
		public static string static_attribute_Categories_IsEnabled = "[IsEnabled]";
		public static string static_attribute_Categories_Order = "[Order]";
		/// <summary>
		/// The Chapters fields cover only ID, name and description, with no FK_ID, lock, enable or
		/// order columns like the other hierarchy tables have.
		/// </summary>
		public static string static_attribute_Chapters_ID = "[ID]";
		public static string static_attribute_Chapters_Chapter = "[Chapter]";
		public static string static_attribute_Chapters_Description = "[Description]";
		public static string static_attribute_Groups_ID = "[ID]";
		public static string static_attribute_Groups_FK_ID = "[FK_ID]";
		public static string static_attribute_Groups_Name = "[Group]";
		public static string static_attribute_Groups_Description = "[Description]";
		public static string static_attribute_Groups_IsLocked = "[IsLocked]";
		public static string static_attribute_Groups_IsEnabled = "[IsEnabled]";
		public static string static_attribute_Groups_Order = "[Order]";
		public static string static_attribute_Exams_ID = "[ID]";
		/// <summary>
		/// An exam points to its category through this foreign-key column. This differs from the
		/// generic [FK_ID] that Clients, Categories and Groups use.
		/// </summary>
		public static string static_attribute_Exams_FK_Category = "[FK_Category]";
		public static string static_attribute_Exams_Exam = "[Exam]";
		public static string static_attribute_Exams_CountAnswersToPass = "[CountAnswersToPass]";
		public static string static_attribute_Exams_EstimatedTime = "[EstimatedTime]";
		public static string static_attribute_Exams_EstimatedTimeWarning = "[EstimatedTimeWarning]";
		public static string static_attribute_Exams_CreditCost = "[CreditCost]";
		public static string static_attribute_Exams_IsDemo = "[IsDemo]";
		public static string static_attribute_Exams_IsExercise = "[IsExercise]";
		public static string static_attribute_Exams_Description = "[Description]";
		public static string static_attribute_Questions_ID = "[ID]";
		public static string static_attribute_Questions_Order = "[Order]";
		public static string static_attribute_Questions_Question = "[Question]";
		public static string static_attribute_Questions_Description = "[Description]";
		public static string static_attribute_Answers_ID = "[ID]";
		public static string static_attribute_Answers_FK_Question = "[FK_Question]";
		public static string static_attribute_Answers_Order = "[Order]";
		public static string static_attribute_Answers_Answer = "[Answer]";
		public static string static_attribute_Answers_IsCorrect = "[IsCorrect]";
		public static string static_attribute_Answers_Description = "[Description]";
		/// <summary>
		/// Each Assign* group names one link table: an [ID] column plus one foreign-key column for
		/// each side it joins.
		/// </summary>
		public static string static_attribute_AssignExamsQuestions_ID = "[ID]";
		public static string static_attribute_AssignExamsQuestions_FK_Exam = "[FK_Exam]";
		public static string static_attribute_AssignExamsQuestions_FK_Question = "[FK_Question]";
		public static string static_attribute_AssignExamsGroups_ID = "[ID]";
		public static string static_attribute_AssignExamsGroups_FK_Exam = "[FK_Exam]";
		public static string static_attribute_AssignExamsGroups_FK_Group = "[FK_Group]";
		public static string static_attribute_AssignGroupsUsers_ID = "[ID]";
		public static string static_attribute_AssignGroupsUsers_FK_Group = "[FK_Group]";
		public static string static_attribute_AssignGroupsUsers_FK_User = "[FK_User]";
		public static string static_attribute_AssignQuestionsChapters_ID = "[ID]";
		public static string static_attribute_AssignQuestionsChapters_FK_Question = "[FK_Question]";
		public static string static_attribute_AssignQuestionsChapters_FK_Chapter = "[FK_Chapter]";
		/// <summary>
		/// These are the columns of the rows that the function named by
		/// static_function_GetCategoriesVectors returns. The field names match the category table's
		/// columns plus the Vector, VectorText, VectorLevel and Bottom columns.
		/// </summary>
		public static string static_attribute_GetCategoriesVectors_Vector = "[Vector]";
		public static string static_attribute_GetCategoriesVectors_VectorText = "[VectorText]";
		public static string static_attribute_GetCategoriesVectors_VectorLevel = "[VectorLevel]";
		public static string static_attribute_GetCategoriesVectors_ID = "[ID]";
		public static string static_attribute_GetCategoriesVectors_FK_ID = "[FK_ID]";
		public static string static_attribute_GetCategoriesVectors_Description = "[Description]";
		public static string static_attribute_GetCategoriesVectors_IsLocked = "[IsLocked]";
		public static string static_attribute_GetCategoriesVectors_IsEnabled = "[IsEnabled]";
		public static string static_attribute_GetCategoriesVectors_Order = "[Order]";
		public static string static_attribute_GetCategoriesVectors_Bottom = "[Bottom]";
		/// <summary>
		/// This is the same column set as the category function's, for the function named by
		/// static_function_GetGroupsVectors.
		/// </summary>
		public static string static_attribute_GetGroupsVectors_Vector = "[Vector]";
		public static string static_attribute_GetGroupsVectors_VectorText = "[VectorText]";
		public static string static_attribute_GetGroupsVectors_VectorLevel = "[VectorLevel]";
		public static string static_attribute_GetGroupsVectors_ID = "[ID]";
		public static string static_attribute_GetGroupsVectors_FK_ID = "[FK_ID]";
		public static string static_attribute_GetGroupsVectors_Description = "[Description]";
		public static string static_attribute_GetGroupsVectors_IsLocked = "[IsLocked]";
		public static string static_attribute_GetGroupsVectors_IsEnabled = "[IsEnabled]";
		public static string static_attribute_GetGroupsVectors_Order = "[Order]";
		public static string static_attribute_GetGroupsVectors_Bottom = "[Bottom]";
		/// <summary>
		/// A picture row has one foreign-key column for each kind of owner. Callers such as
		/// clsVideos.Update pass one of these column names to choose the owner, then strip [ and ]
		/// and the "FK_" prefix to build file names.
		/// </summary>
		public static string static_attribute_Pictures_ID = "[ID]";
		public static string static_attribute_Pictures_FK_Exam = "[FK_Exam]";
		public static string static_attribute_Pictures_FK_Question = "[FK_Question]";
		public static string static_attribute_Pictures_FK_Answer = "[FK_Answer]";
		public static string static_attribute_Pictures_FK_Help = "[FK_Help]";
		/// <summary>
		/// Three stored-picture columns are paired with three URL columns. clsVideos.Update writes
		/// PictureURL, PictureURLOriginal and PictureURLThumbnail with relative web paths.
		/// </summary>
		public static string static_attribute_Pictures_Picture = "[Picture]";
		public static string static_attribute_Pictures_PictureOriginal = "[PictureOriginal]";
		public static string static_attribute_Pictures_PictureThumbnail = "[PictureThumbnail]";
		public static string static_attribute_Pictures_PictureURL = "[PictureURL]";
		public static string static_attribute_Pictures_PictureURLOriginal = "[PictureURLOriginal]";
		public static string static_attribute_Pictures_PictureURLThumbnail = "[PictureURLThumbnail]";
		/// <summary>
		/// clsVideos.Create inserts a video row with only one of these FK columns set, then fills
		/// VideoURL and VideoThumbnailURL once the upload is done.
		/// </summary>
		public static string static_attribute_Videos_ID = "[ID]";
		public static string static_attribute_Videos_FK_Exam = "[FK_Exam]";
		public static string static_attribute_Videos_FK_Question = "[FK_Question]";
		public static string static_attribute_Videos_FK_Answer = "[FK_Answer]";
		public static string static_attribute_Videos_FK_Help = "[FK_Help]";
		public static string static_attribute_Videos_Video = "[Video]";
		public static string static_attribute_Videos_VideoThumbnail = "[VideoThumbnail]";
		public static string static_attribute_Videos_VideoURL = "[VideoURL]";
		public static string static_attribute_Videos_VideoThumbnailURL = "[VideoThumbnailURL]";
		/// <summary>
		/// A help row can point to an exam, a question or an answer. IsTip is kept as its own flag
		/// column beside the help text.
		/// </summary>
		public static string static_attribute_Help_ID = "[ID]";
		public static string static_attribute_Help_FK_Exam = "[FK_Exam]";
		public static string static_attribute_Help_FK_Question = "[FK_Question]";
		public static string static_attribute_Help_FK_Answer = "[FK_Answer]";
		public static string static_attribute_Help_IsTip = "[IsTip]";
		public static string static_attribute_Help_Help = "[Help]";
		/// <summary>
		/// clsVideos never reads these columns by name. It passes the database, sys schema and
		/// Settings table to a settings-table object and asks for values by key, such as FTP_URL.
		/// </summary>
		public static string static_attribute_Settings_ID = "[ID]";
		public static string static_attribute_Settings_Type = "[Type]";
		public static string static_attribute_Settings_Key = "[Key]";
		public static string static_attribute_Settings_Value = "[Value]";
		public static string static_attribute_Settings_Description = "[Description]";
		/// <summary>
		/// The log tables each record a SessionID and a foreign key to the user, beside the exam,
		/// question or answer involved. The exam and question logs also carry Start and End.
		/// </summary>
		public static string static_attribute_log_Exams_ID = "[ID]";
		public static string static_attribute_log_Exams_SessionID = "[SessionID]";
		public static string static_attribute_log_Exams_FK_Exam = "[FK_Exam]";
		public static string static_attribute_log_Exams_FK_User = "[FK_User]";
		public static string static_attribute_log_Exams_IsExercise = "[IsExercise]";
		public static string static_attribute_log_Exams_Start = "[Start]";
		public static string static_attribute_log_Exams_End = "[End]";
		public static string static_attribute_log_Exams_Created = "[Created]";
		public static string static_attribute_log_Exams_CreatedBy = "[CreatedBy]";
		public static string static_attribute_log_Questions_ID = "[ID]";
		public static string static_attribute_log_Questions_SessionID = "[SessionID]";
		public static string static_attribute_log_Questions_FK_Question = "[FK_Question]";
		public static string static_attribute_log_Questions_FK_User = "[FK_User]";
		public static string static_attribute_log_Questions_IsMarked = "[IsMarked]";
		public static string static_attribute_log_Questions_Start = "[Start]";
		public static string static_attribute_log_Questions_End = "[End]";
		public static string static_attribute_log_Questions_Created = "[Created]";
		public static string static_attribute_log_Questions_CreatedBy = "[CreatedBy]";
		public static string static_attribute_log_Answers_ID = "[ID]";
		public static string static_attribute_log_Answers_SessionID = "[SessionID]";
		public static string static_attribute_log_Answers_FK_Answer = "[FK_Answer]";
		public static string static_attribute_log_Answers_FK_User = "[FK_User]";
		public static string static_attribute_log_Answers_Created = "[Created]";
		public static string static_attribute_log_Answers_CreatedBy = "[CreatedBy]";
		/// <summary>
		/// Table fields keep their brackets, so they can be concatenated into query text between
		/// "." separators without further quoting.
		/// </summary>
		public static string static_table_AssignClientsUsers = "[AssignClientsUsers]";
		public static string static_table_Clients = "[Clients]";
		public static string static_table_Answers = "[Answers]";
		public static string static_table_AssignCategoriesUsers = "[AssignCategoriesUsers]";
		public static string static_table_AssignExamsGroups = "[AssignExamsGroups]";
		public static string static_table_AssignGroupsUsers = "[AssignGroupsUsers]";
		public static string static_table_AssignExamsQuestions = "[AssignExamsQuestions]";
		public static string static_table_AssignQuestionsChapters = "[AssignQuestionsChapters]";
		public static string static_table_Categories = "[Categories]";
		public static string static_table_Chapters = "[Chapters]";
		public static string static_table_Exams = "[Exams]";
		public static string static_table_Groups = "[Groups]";
		public static string static_table_Help = "[Help]";
		public static string static_table_Pictures = "[Pictures]";
		public static string static_table_Questions = "[Questions]";
		public static string static_table_Videos = "[Videos]";
		public static string static_table_Settings = "[Settings]";
		/// <summary>
		/// Views are named apart from tables, but their values follow the same bracketed form.
		/// </summary>
		public static string static_view_GetGroupsCategoriesExams = "[GetGroupsCategoriesExams]";
		public static string static_view_GetExamSessions = "[GetExamSessions]";
		/// <summary>
		/// These functions are referenced by name like tables. Their result columns for categories
		/// and groups are listed in the GetCategoriesVectors and GetGroupsVectors fields above.
		/// </summary>
		public static string static_function_GetClientsVectors = "[GetClientsVectors]";
		public static string static_function_GetCategoriesVectors = "[GetCategoriesVectors]";
		public static string static_function_GetGroupsVectors = "[GetGroupsVectors]";
	}
    
}
