using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using bradavel.data;
using bradavel.data.enums;
using bradavel.users.data;
using bradavel.windows.controls.grids;
using bradavel.windows.interfaces;
using briraRo.data.answer;
using briraRo.data.chapter;
using briraRo.data.exam;
using briraRo.data.group;
using briraRo.data.picture;
using briraRo.data.question;

using Xunit;
using V = briraRo.data._Variables;

namespace Manage.Tests
{
    /// <summary>
    /// The management plug-ins as the administrator meets them, against the database of stubs/SqlServer; every test
    /// makes its own group, exam and names.
    /// </summary>
    public class ManageTests
    {
        readonly string id = DateTime.Now.Ticks.ToString();
        readonly clsData data;

        public ManageTests()
        {
            data = new clsData(clsEnums.ConnectionTypes.SQLServer, Environment.GetEnvironmentVariable("MANAGE_TESTS_SQLSERVER") ?? "127.0.0.1,1433", "online-dorterex", "sa", "briraRo");
            data.ConnectionCreate();
            briraRo.foundation._Variables.static_clsData = data;
            // The host hands each plug-in its database, where the exam data is read and written.
            new briraRo.exams.clsStart().input_PlugInDatabase = bradavel.users.data._Variables.static_Database;
            bradavel.users.data._Variables.current_clsUser = new clsUser(ref data, "admin");
            // An error is written to the log instead of waiting in a dialog.
            bradavel.windows._Variables.static_ShowError = false;
        }

        int Insert(string sql)
        {
            return Convert.ToInt32(data.GetValue(sql + " SELECT @@IDENTITY", 0, 0));
        }

        int NewExam(int group)
        {
            int category = Insert("INSERT INTO [_BRADAVEL].[_exam].[Categories] ([Category]) SELECT 'Category " + id + "'");
            return new clsExams(data).CreateExam(category, group, "Exam " + id, 1, "00:10:00", "00:08:00", 0, 0, "");
        }

        int NewGroup()
        {
            return Insert("INSERT INTO [_BRADAVEL].[_exam].[Groups] ([Group]) SELECT 'Group " + id + "'");
        }

        /// <summary>Starts the plug-in as the host does and returns its window.</summary>
        static Form Start(clsPlugInInterfaceStandard plugIn)
        {
            plugIn.input_PlugInKey = plugIn.GetType().Namespace;
            plugIn.Load();
            Application.DoEvents();
            return Application.OpenForms.Cast<Form>().Last(f => (string)f.Tag == plugIn.GetType().Namespace);
        }

        static T Find<T>(Form form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true).Single();
        }

        static System.Collections.Generic.IEnumerable<Control> All(Control parent)
        {
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
        }

        /// <summary>
        /// Clicks the row showing text in the exams window's view of band (under the group's row), then the context menu
        /// item, and answers the dialogs it opens in turn.
        /// </summary>
        static void Menu(Form form, int group, int band, string text, string item, params Action<Form>[] answers)
        {
            ctlGridDataSet grid = Find<ctlGridDataSet>(form, "ctlGridDataSet_Exams");
            grid.ActiveRow = grid.Rows.Cast<Infragistics.Win.UltraWinGrid.UltraGridRow>().Single(r => Convert.ToInt32(r.Cells["ID"].Value) == group);
            DataGridView view = grid.Controls.OfType<DataGridView>().ElementAt(band);
            view.Focus();
            view.CurrentCell = view.Rows.Cast<DataGridViewRow>().SelectMany(r => r.Cells.Cast<DataGridViewCell>()).First(c => c.Visible && text.Equals(c.Value));
            var queue = new System.Collections.Generic.Queue<Action<Form>>(answers);
            var done = new System.Collections.Generic.HashSet<Form>();
            using (Timer timer = new Timer { Interval = 200, Enabled = true })
            {
                timer.Tick += (s, e) =>
                {
                    Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && !done.Contains(f));
                    if (top != null && done.Add(top)) { if (queue.Count > 0) queue.Dequeue()(top); else top.Close(); }
                };
                grid.ContextMenuStrip.Items[item].PerformClick();
            }
            Assert.Equal(answers.Length, done.Count);
        }

        static readonly Action<Form> Yes = f => f.DialogResult = DialogResult.Yes;

        /// <summary>Picks the entry of a frmListSelector that its Shown selected (the only one).</summary>
        static readonly Action<Form> PickFirst = f => f.GetType().GetMethod("dataGridView_List_DoubleClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(f, new object[] { null, EventArgs.Empty });

        /// <summary>Types the file name into Mono's open file dialog and opens it.</summary>
        static Action<Form> OpenFile(string path)
        {
            return f =>
            {
                All(f).OfType<ComboBox>().First(c => c.DropDownStyle != ComboBoxStyle.DropDownList).Text = path;
                All(f).OfType<Button>().First(b => b.Text == "Open").PerformClick();
            };
        }

        [Fact]
        public void Exams_AnExamWithAQuestionAndTwoAnswersIsShownInTheWindow()
        {
            int group = NewGroup(), exam = NewExam(group);
            int question = new clsQuestions(data).CreateQuestion(exam, "Question " + id, 1, "");
            new clsAnswers(data).CreateAnswer(question, "Right", 1, 1, "");
            new clsAnswers(data).CreateAnswer(question, "Wrong", 2, 0, "");
            new clsChapters(data).AddQuestionToChapter(question, Insert("INSERT INTO [_BRADAVEL].[_exam].[Chapters] ([Chapter]) SELECT 'Chapter " + id + "'"));

            using (Form form = Start(new briraRo.exams.clsStart()))
            {
                DataSet shown = Find<ctlGridDataSet>(form, "ctlGridDataSet_Exams").input_DataSet;
                Assert.Equal("Exam " + id, shown.Tables[V.static_table_Exams].Select("ID = " + exam).Single()["Exam"]);
                Assert.Equal("Question " + id, shown.Tables[V.static_table_Questions].Select("FK_Exam = " + exam).Single()["Question"]);
                Assert.Equal(new[] { "Right:1", "Wrong:0" }, shown.Tables[V.static_table_Answers].Select("FK_Question = " + question, "Order").Select(a => a["Answer"] + ":" + a["IsCorrect"]));

                Menu(form, group, 3, "Wrong", "ToolStripMenuItem_Delete", Yes);
                Assert.Equal("Right", new clsExam(data, exam).Questions.Single().Answers.Single().Answer);
                Menu(form, group, 2, "Question " + id, "ToolStripMenuItem_Delete", Yes);
                Assert.Empty(new clsExam(data, exam).Questions);
                Assert.DoesNotContain(question, new clsQuestions(data).GetQuestionsOutbound("EXAM", exam).Select(q => q.Key));
                Assert.Equal("0", data.GetValue("SELECT COUNT(*) FROM [_BRADAVEL].[_exam].[AssignQuestionsChapters] WHERE [FK_Question] = " + question, 0, 0).ToString());
                Menu(form, group, 1, "Exam " + id, "ToolStripMenuItem_Delete", Yes);
                Assert.False(new clsExams(data).Exists("Exam " + id));
            }
        }

        [Fact]
        public void QuestionsAdd_TheSearchLeavesOnlyTheQuestionsWithTheTextVisible()
        {
            int group = NewGroup(), exam = NewExam(group);
            clsQuestions questions = new clsQuestions(data);
            questions.RemoveFromExam(questions.CreateQuestion(exam, "A question " + id, 1, ""), exam);
            questions.RemoveFromExam(questions.CreateQuestion(exam, "Question " + id, 2, ""), exam);

            using (Form form = Start(new briraRo.exams.clsStart()))
            {
                string[] shown = null;
                Menu(form, group, 1, "Exam " + id, "ToolStripMenuItem_QuestionsAdd", f =>
                {
                    Find<TextBox>(f, "ctlTextBox_Search").Text = "Question " + id;
                    shown = Find<DataGridView>(f, "DataGridView_Questions").Rows.Cast<DataGridViewRow>().Where(r => r.Visible).Select(r => r.Cells["Value"].Value.ToString()).ToArray();
                    f.Close();
                });
                Assert.Equal(new[] { "Question " + id }, shown);
            }
        }

        [Fact]
        public void Helps_TheHelpOfAnExamAQuestionAndAnAnswerIsEditedAndDeletedInTheWindow()
        {
            int group = NewGroup(), exam = NewExam(group);
            int question = new clsQuestions(data).CreateQuestion(exam, "Question " + id, 1, "");
            int answer = new clsAnswers(data).CreateAnswer(question, "Answer " + id, 1, 1, "");
            var parents = new[] { Tuple.Create(1, "Exam " + id, V.static_attribute_Help_FK_Exam, exam),
                Tuple.Create(2, "Question " + id, V.static_attribute_Help_FK_Question, question), Tuple.Create(3, "Answer " + id, V.static_attribute_Help_FK_Answer, answer) };
            foreach (var p in parents) Insert("INSERT INTO [_BRADAVEL].[_exam].[Help] (" + p.Item3 + ", [IsTip], [Help]) SELECT " + p.Item4 + ", 0, 'Help " + id + "'");

            using (Form form = Start(new briraRo.exams.clsStart()))
            {
                foreach (var p in parents)
                {
                    Menu(form, group, p.Item1, p.Item2, "ToolStripMenuItem_EditHelp", PickFirst, f =>
                    {
                        ((DataTable)Find<Infragistics.Win.UltraWinGrid.UltraGrid>(f, "ctlGridAttributesOffline_Help").DataSource).Select("Name = 'Help'").Single()["Value"] = "Edited " + id;
                        Find<Button>(f, "ctlButton_Left").PerformClick();
                    });
                    Assert.Equal("Edited " + id, new briraRo.data.help.clsHelps(data).GetHelps(p.Item3, p.Item4).Rows.Cast<DataRow>().Single()["Help"]);
                    Menu(form, group, p.Item1, p.Item2, "ToolStripMenuItem_DeleteHelp", PickFirst, Yes);
                    Assert.Empty(new briraRo.data.help.clsHelps(data).GetHelps(p.Item3, p.Item4).Rows);
                }
            }
        }

        [Fact]
        public void Videos_AVideoOfAnExamAndOfAQuestionGoesByFtpToTheWebSiteWithItsThumbnail()
        {
            int group = NewGroup(), exam = NewExam(group);
            int question = new clsQuestions(data).CreateQuestion(exam, "Question " + id, 1, "");
            string file = Path.Combine(Path.GetTempPath(), "manage-tests.mp4");
            new System.Net.WebClient().DownloadFile("http://127.0.0.1:8080/media/1_Exam.mp4", file);

            using (Form form = Start(new briraRo.exams.clsStart()))
            {
                Menu(form, group, 1, "Exam " + id, "ToolStripMenuItem_AddVideo", OpenFile(file));
                Menu(form, group, 2, "Question " + id, "ToolStripMenuItem_AddVideo", OpenFile(file));
            }
            clsExam shown = new clsExam(data, exam);
            briraRo.data.video.clsVideo[] videos = { shown.Videos.Single(), shown.Questions.Single().Videos.Single() };
            // The exam's video has no question, and the question's video no exam.
            Assert.Equal(new[] { exam, 0, 0, question }, new[] { videos[0].FK_Exam, videos[0].FK_Question, videos[1].FK_Exam, videos[1].FK_Question });
            foreach (briraRo.data.video.clsVideo video in videos)
            {
                Assert.Equal(System.IO.File.ReadAllBytes(file), new System.Net.WebClient().DownloadData(video.VideoURLComplete));
                using (System.Drawing.Image thumbnail = System.Drawing.Image.FromStream(new MemoryStream(new System.Net.WebClient().DownloadData(video.VideoThumbnailURLComplete))))
                    Assert.Equal(320, thumbnail.Width);
            }
        }

        [Fact]
        public void Chapters_AQuestionIsAssignedToAChapterAndRemoved()
        {
            int chapter = Insert("INSERT INTO [_BRADAVEL].[_exam].[Chapters] ([Chapter]) SELECT 'Chapter " + id + "'");
            int question = new clsQuestions(data).CreateQuestion(NewExam(NewGroup()), "Question " + id, 1, "");
            clsChapters chapters = new clsChapters(data);

            chapters.AddQuestionToChapter(question, chapter);
            using (Form form = Start(new briraRo.chapters.clsStart()))
            {
                DataSet shown = Find<ctlGridDataSet>(form, "ctlGridDataSet_Chapters").input_DataSet;
                Assert.Equal("Question " + id, shown.Tables[V.static_table_Questions].Select("FK_Chapter = " + chapter).Single()["Question"]);
            }

            chapters.RemoveQuestionFromChapter(question, chapter);
            Assert.Empty(chapters.GetQuestionsInbound(chapter));
            Assert.Contains(question, chapters.GetQuestionsOutbound(chapter).Select(q => q.Key));
        }

        [Fact]
        public void GroupAssign_AnExamAndAUserAreTickedAndSavedIntoTheGroup()
        {
            int group = NewGroup(), exam = NewExam(NewGroup());
            int user = Insert("INSERT INTO [_BRADAVEL].[_user].[Users] ([User], [IsAdmin], [IsLocked], [IsOnline]) SELECT 'User " + id + "', 0, 0, 0");

            using (Form form = Start(new briraRo.groupassign.clsStart()))
            {
                ctlGridDataTable groups = Find<ctlGridDataTable>(form, "ctlGridDataTable_Groups");
                groups.ActiveRow = groups.Rows.Cast<Infragistics.Win.UltraWinGrid.UltraGridRow>().Single(r => Convert.ToInt32(r.Cells["ID"].Value) == group);
                foreach (string list in new[] { "DataGridView_Exams", "DataGridView_Users" })
                {
                    DataTable items = (DataTable)Find<DataGridView>(form, list).DataSource;
                    Assert.False((bool)items.Select("Key = " + (list == "DataGridView_Exams" ? exam : user)).Single()["Select"]);
                    items.Select("Key = " + (list == "DataGridView_Exams" ? exam : user)).Single()["Select"] = true;
                }
                Find<Button>(form, "ctlButton_Left").PerformClick();
            }

            Assert.Equal(new[] { exam }, new clsExams(data).GetExamsInbound(group).Select(e => e.Key));
            Assert.Equal(new[] { user }, new briraRo.data.user.clsUsers(data).GetUsersInbound(group).Select(u => u.Key));
        }

        string File(string text)
        {
            string file = Path.Combine(Path.GetTempPath(), "import-" + id + ".csv");
            System.IO.File.WriteAllText(file, text);
            return file;
        }

        const string Header = "Exam;CountAnswersToPass;EstimatedTime;EstimatedTimeWarning;CreditCost;IsDemo;Question;Answer;IsCorrect";

        [Fact]
        public void Importer_ATwoRowFileBecomesAnExamWithAQuestionAndTwoAnswers()
        {
            string exam = "Imported " + id;
            using (briraRo.importer.forms.frmStart form = new briraRo.importer.forms.frmStart())
            {
                form.LoadFile(File(Header + "\n" + exam + ";1;00:10:00;00:08:00;0;0;Which is " + id + "?;this;1\n" + exam + ";1;00:10:00;00:08:00;0;0;Which is " + id + "?;that;0\n"));
                Assert.Equal(2, Find<ctlGridDataTable>(form, "ctlGridDataTable_File").input_DataTable.Rows.Count);
                form.Import(Insert("INSERT INTO [_BRADAVEL].[_exam].[Categories] ([Category]) SELECT 'Category " + id + "'"), NewGroup());
            }

            clsExam imported = new clsExam(data, exam);
            Assert.Equal("Which is " + id + "?", imported.Questions.Single().Question);
            Assert.Equal(new[] { "this", "that" }, imported.Questions[0].Answers.Select(a => a.Answer));
            Assert.Equal(new[] { true, false }, imported.Questions[0].Answers.Select(a => a.IsCorrect));
        }

        [Fact]
        public void Importer_AFileWithoutAColumnIsRefused()
        {
            using (briraRo.importer.forms.frmStart form = new briraRo.importer.forms.frmStart())
            {
                Exception refused = Assert.ThrowsAny<Exception>(() => form.LoadFile(File(Header.Replace(";IsCorrect", "") + "\nx;1;00:10:00;00:08:00;0;0;q;a\n")));
                Assert.Equal("The file lacks the columns: IsCorrect", refused.Message);
            }
        }

        [Fact]
        public void MyExams_ThePastSessionIsListedAndOpensInTheAnalysis()
        {
            int exam = NewExam(NewGroup());
            int question = new clsQuestions(data).CreateQuestion(exam, "Question " + id, 1, "");
            new clsAnswers(data).CreateAnswer(question, "Right", 1, 1, "");
            string session = data.GetValue("INSERT INTO [_BRADAVEL].[_log].[Exams] ([FK_Exam], [FK_User], [Start], [End]) SELECT " + exam + ", "
                + bradavel.users.data._Variables.current_clsUser.UserID + ", getdate(), getdate() SELECT [SessionID] FROM [_BRADAVEL].[_log].[Exams] WHERE [ID] = @@IDENTITY", 0, 0).ToString();
            data.ExecuteQuery("INSERT INTO [_BRADAVEL].[_log].[Questions] ([SessionID], [FK_Question], [FK_User], [Start], [End]) SELECT '" + session + "', " + question + ", "
                + bradavel.users.data._Variables.current_clsUser.UserID + ", getdate(), getdate()");

            using (Form form = Start(new briraRo.myexams.clsStart()))
            {
                ctlGridDataSet sessions = Find<ctlGridDataSet>(form, "ctlGridDataSet_MyExams");
                Assert.Equal(exam, Convert.ToInt32(sessions.input_DataSet.Tables["Exams"].Select("SessionID = '" + session + "'").Single()["ExamID"]));

                sessions.ActiveRow = sessions.Rows.Cast<Infragistics.Win.UltraWinGrid.UltraGridRow>().Single(r => r.Cells["SessionID"].Value.ToString() == session);
                Find<Button>(form, "ctlButton_Left").PerformClick();
                using (briraRo.windows.forms.frmExamAnalyse analyse = Application.OpenForms.OfType<briraRo.windows.forms.frmExamAnalyse>().Single())
                {
                    Assert.Equal(session, analyse.input_clsExam.SessionID);
                    Assert.Equal(exam, analyse.input_clsExam.ID);
                }
            }
        }

        [Fact]
        public void Pictures_APictureOfAnExamGoesByFtpToTheWebSite()
        {
            int exam = NewExam(NewGroup());
            new clsPictures(data).Create(V.static_attribute_Pictures_FK_Exam, exam, new System.Drawing.Bitmap(1024, 768), "picture.png");

            briraRo.data.picture.clsPicture picture = new clsExam(data, exam).Pictures.Single();
            string url = picture.PictureURLComplete;
            Assert.Equal(new[] { exam, 0 }, new[] { picture.FK_Exam, picture.FK_Question });
            using (System.Drawing.Image shown = System.Drawing.Image.FromStream(new MemoryStream(new System.Net.WebClient().DownloadData(url))))
                Assert.Equal(800, shown.Width);
        }
    }
}
