using System;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using bradavel.data;
using bradavel.data.enums;
using bradavel.users.data;
using briraRo.data.category;
using briraRo.data.exam;
using briraRo.data.question;
using briraRo.windows.controls;
using briraRo.windows.forms;
using Xunit;

namespace Exam.Tests
{
    /// <summary>
    /// The exam jobs as the user 'admin' meets them, against the database of stubs/SqlServer with the demo exam of
    /// sql/ and the media served by stubs/WebSite.
    /// </summary>
    public class ExamTests
    {
        /// <summary>The briraRo connection that the program opens after the login (briraRo clsBase).</summary>
        static clsData Connect()
        {
            clsData data = new clsData(clsEnums.ConnectionTypes.SQLServer, Environment.GetEnvironmentVariable("EXAM_TESTS_SQLSERVER") ?? "127.0.0.1,1433", "online-dorterex", "sa", "briraRo");
            data.ConnectionCreate();
            briraRo.foundation._Variables.static_clsData = data;
            // The host hands the exam plug-in its database, where the exam data is read.
            new briraRo.exam.clsStart().input_PlugInDatabase = bradavel.users.data._Variables.static_Database;
            return data;
        }

        /// <summary>The demo exam as frmExamSelect builds it from the chosen list entry.</summary>
        static clsExam DemoExam(clsData data, clsUser user)
        {
            DataRow row = new clsCategories(data).GetCategoriesExamsList(user).Select("CategoryExamVector = 'Demo - First steps - Demo exam'").Single();
            return new clsExam(data, Convert.ToInt32(row["ExamID"]));
        }

        [Fact]
        public void TakeExam_TheChosenExamComesWithItsQuestionsAndMediaAndStartIsRefusedAfterTheValidUntilDate()
        {
            clsData data = Connect();
            clsUser user = new clsUser(ref data, "admin");
            clsExam exam = DemoExam(data, user);

            Assert.Equal("Demo - First steps", exam.Category.Vector);
            Assert.Equal(new[] { "Which of these is a prime number?", "Which of these are even numbers?" }, exam.Questions.Select(q => q.Question));
            Assert.Equal("Numbers", exam.Questions[0].Chapters);
            Assert.Equal("http://127.0.0.1:8080/media/1_Exam.png", exam.Pictures.Single().PictureURLComplete);
            Assert.Single(exam.Videos);
            Assert.Single(exam.Helps);
            Assert.Single(exam.Questions[0].Pictures);
            Assert.True(exam.Questions[0].Helps.Single().IsTip);

            string sessions = "SELECT COUNT(*) FROM [_BRADAVEL].[_log].[Exams]";
            string before = data.GetValue(sessions, 0, 0).ToString();
            exam.ExamStart(user, false);

            Assert.True(DateTime.Now > Convert.ToDateTime(briraRo.foundation._Variables.static_ValidUntil));
            Assert.Equal("", exam.SessionID);
            Assert.Equal(before, data.GetValue(sessions, 0, 0).ToString());
        }

        /// <summary>
        /// Double-clicks the control as the user does and gives the dialog it opens to check once it has loaded; the
        /// dialog is then closed (after 20 s at the latest). An error dialog on the way fails the test.
        /// </summary>
        static void DoubleClick(Control control, Func<Form, bool> loaded)
        {
            Form dialog = null;
            string error = null;
            int ticks = 0;
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
                if (top is bradavel.windows.forms.frmError) { error = ((bradavel.windows.forms.frmError)top).input_Message; top.Close(); }
                else if (top != null && (loaded(top) || ++ticks > 200)) { dialog = top; top.Close(); }
            };
            timer.Start();
            typeof(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { EventArgs.Empty });
            timer.Dispose();
            Assert.Null(error);
            Assert.True(dialog != null && loaded(dialog));
        }

        static PictureBox Picture(Form form)
        {
            return form.Controls.OfType<PictureBox>().FirstOrDefault(p => p.Image != null);
        }

        [Fact]
        public void ViewMediaAndHelp_ThePanelsOfTheExamSelectionShowTheThumbnailsAndADoubleClickOpensTheItem()
        {
            clsData data = Connect();
            clsExam exam = DemoExam(data, new clsUser(ref data, "admin"));
            using (Form form = new Form())
            {
                ctlFlowLayoutPanel_Pictures pictures = new ctlFlowLayoutPanel_Pictures();
                ctlFlowLayoutPanel_Videos videos = new ctlFlowLayoutPanel_Videos();
                ctlFlowLayoutPanel_Helps helps = new ctlFlowLayoutPanel_Helps();
                form.Controls.AddRange(new Control[] { pictures, videos, helps });
                form.Show();
                pictures.Load(exam, form);
                videos.Load(exam, form);
                helps.Load(exam, form);

                Assert.Equal(160, ((PictureBox)pictures.Controls[0]).Image.Width);
                Assert.Equal(160, ((PictureBox)videos.Controls[0]).Image.Width);
                Assert.Equal(exam.Helps[0].Help, helps.Controls[0].Text);

                DoubleClick(pictures.Controls[0], f => f is frmPicture && Picture(f) != null && Picture(f).Image.Width == 800);
                DoubleClick(videos.Controls[0], f => f is frmVideo && Picture(f) != null && Picture(f).Image.Width == 320);
                DoubleClick(helps.Controls[0], f => f is frmHelp && ((frmHelp)f).input_Help == exam.Helps[0].Help);
            }
        }

        [Fact]
        public void AQuestionIsAnsweredCorrectlyWhenEveryCorrectAnswerIsChosen()
        {
            clsData data = Connect();
            clsExam exam = DemoExam(data, new clsUser(ref data, "admin"));
            clsQuestion single = exam.Questions[0], multiple = exam.Questions[1];
            Assert.False(single.HasMultipleAnswers);
            Assert.True(multiple.HasMultipleAnswers);
            Assert.False(single.IsAnsweredCorrect);

            single.SessionID = multiple.SessionID = "session";
            Assert.False(single.IsAnsweredCorrect);
            single.Answers.First(a => !a.IsCorrect).IsSelected = true;
            Assert.False(single.IsAnsweredCorrect);
            single.Answers.First(a => a.IsCorrect).IsSelected = true;
            Assert.False(single.IsAnsweredCorrect);
            single.Answers.First(a => !a.IsCorrect).IsSelected = false;
            Assert.True(single.IsAnsweredCorrect);

            multiple.Answers.First(a => a.IsCorrect).IsSelected = true;
            Assert.False(multiple.IsAnsweredCorrect);
            multiple.Answers.Last(a => a.IsCorrect).IsSelected = true;
            Assert.True(multiple.IsAnsweredCorrect);
            multiple.Answers.First(a => !a.IsCorrect).IsSelected = true;
            Assert.False(multiple.IsAnsweredCorrect);
        }

        [Fact]
        public void AnExamIsPassedWithAtLeastCountAnswersToPassCorrectQuestions()
        {
            clsData data = Connect();
            clsExam exam = DemoExam(data, new clsUser(ref data, "admin"));
            Func<int[], string> session = answers =>
            {
                string id = data.GetValue("INSERT INTO [_BRADAVEL].[_log].[Exams] ([FK_Exam], [FK_User], [Start], [End]) SELECT " + exam.ID + ", 1, getdate(), getdate() "
                    + "SELECT [SessionID] FROM [_BRADAVEL].[_log].[Exams] WHERE [ID] = @@IDENTITY", 0, 0).ToString();
                foreach (clsQuestion q in exam.Questions)
                    data.ExecuteQuery("INSERT INTO [_BRADAVEL].[_log].[Questions] ([SessionID], [FK_Question], [FK_User], [Start], [End]) SELECT '" + id + "', " + q.ID + ", 1, getdate(), getdate()");
                foreach (int answer in answers)
                    data.ExecuteQuery("INSERT INTO [_BRADAVEL].[_log].[Answers] ([SessionID], [FK_Answer], [FK_User]) SELECT '" + id + "', " + answer + ", 1");
                return id;
            };

            Assert.False(exam.Success);
            exam.SessionID = session(new[] { exam.Questions[0].Answers.First(a => a.IsCorrect).ID });
            Assert.True(exam.Success);
            exam.SessionID = session(new[] { exam.Questions[0].Answers.First(a => !a.IsCorrect).ID });
            Assert.False(exam.Success);
            exam.SessionID = session(new[] { exam.Questions[0].Answers.First(a => a.IsCorrect).ID, exam.Questions[0].Answers.First(a => !a.IsCorrect).ID });
            Assert.False(exam.Success);
        }
    }
}
