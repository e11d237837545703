using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using bradavel.data.enums;
using bradavel.data.exchange;
using bradavel.languages.foundation;
using bradavel.windows.messaging;
using bradavel.windows.forms.foundation;
using briraRo.data.category;
using briraRo.data.group;
using briraRo.data.exam;
using briraRo.data.question;
using briraRo.data.answer;

namespace briraRo.importer.forms
{
    /// <summary>
    /// Reads a file of exams, questions and answers (one answer a row) with clsExchange.FileToDataSet,
    /// shows it, and creates from its rows the exams in the chosen category and group, their
    /// questions and their answers. A .csv file is separated by ';', a .txt file by tabs, and the
    /// first row (also of an .xls sheet) names the columns.
    /// </summary>
    public class frmStart : frmStandard
    {
        /// <summary>
        /// The columns a file must have; ExamDescription, QuestionDescription and AnswerDescription
        /// may be left out.
        /// </summary>
        public static readonly string[] static_Columns = { "Exam", "CountAnswersToPass", "EstimatedTime", "EstimatedTimeWarning", "CreditCost", "IsDemo", "Question", "Answer", "IsCorrect" };

        private clsLanguages private_clsLanguages = new clsLanguages();

        private DataTable private_File;

        private bradavel.windows.controls.editors.ctlComboEditor ctlComboEditor_Categories;
        private bradavel.windows.controls.editors.ctlComboEditor ctlComboEditor_Groups;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_File;
        private bradavel.windows.controls.grids.ctlGridDataTable ctlGridDataTable_File;

        public frmStart()
        {
            InitializeComponent();

            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            ctlButton_File.Click += new EventHandler(ctlButton_File_Click);
        }

        private void InitializeComponent()
        {
            this.ctlComboEditor_Categories = new bradavel.windows.controls.editors.ctlComboEditor();
            this.ctlComboEditor_Groups = new bradavel.windows.controls.editors.ctlComboEditor();
            this.ctlButton_File = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlGridDataTable_File = new bradavel.windows.controls.grids.ctlGridDataTable();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Categories)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Groups)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_File)).BeginInit();
            this.SuspendLayout();
            this.ctlComboEditor_Categories.Location = new System.Drawing.Point(3, 12);
            this.ctlComboEditor_Categories.Name = "ctlComboEditor_Categories";
            this.ctlComboEditor_Categories.Size = new System.Drawing.Size(240, 21);
            this.ctlComboEditor_Categories.TabIndex = 3;
            this.ctlComboEditor_Groups.Location = new System.Drawing.Point(249, 12);
            this.ctlComboEditor_Groups.Name = "ctlComboEditor_Groups";
            this.ctlComboEditor_Groups.Size = new System.Drawing.Size(240, 21);
            this.ctlComboEditor_Groups.TabIndex = 4;
            this.ctlButton_File.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_File.Location = new System.Drawing.Point(534, 10);
            this.ctlButton_File.Name = "ctlButton_File";
            this.ctlButton_File.Size = new System.Drawing.Size(100, 24);
            this.ctlButton_File.TabIndex = 5;
            this.ctlButton_File.Text = "Open file";
            this.ctlGridDataTable_File.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlGridDataTable_File.Location = new System.Drawing.Point(3, 40);
            this.ctlGridDataTable_File.Name = "ctlGridDataTable_File";
            this.ctlGridDataTable_File.Size = new System.Drawing.Size(631, 273);
            this.ctlGridDataTable_File.TabIndex = 6;
            this.ClientSize = new System.Drawing.Size(637, 348);
            this.Controls.Add(this.ctlComboEditor_Categories);
            this.Controls.Add(this.ctlComboEditor_Groups);
            this.Controls.Add(this.ctlButton_File);
            this.Controls.Add(this.ctlGridDataTable_File);
            this.Name = "frmStart";
            this.Text = "Importer";
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Categories)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Groups)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_File)).EndInit();
            this.ResumeLayout(false);
        }

        private void frmStart_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts) { SetTexts(); }
                Cursor.Current = Cursors.WaitCursor;
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                ctlComboEditor_Categories.DataSource = new clsCategories(briraRo.foundation._Variables.static_clsData).GetCategoriesVectors();
                ctlComboEditor_Categories.ValueMember = "ID";
                ctlComboEditor_Categories.DisplayMember = "Vector";
                ctlComboEditor_Groups.DataSource = new clsGroups(briraRo.foundation._Variables.static_clsData).GetGroupsVectors();
                ctlComboEditor_Groups.ValueMember = "ID";
                ctlComboEditor_Groups.DisplayMember = "Vector";
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void frmStart_Shown(object sender, EventArgs e)
        {
            try
            {
                WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ctlButton_File_Click(object sender, EventArgs e)
        {
            try
            {
                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog.Filter = "(*.csv, *.txt, *.xls)|*.csv;*.txt;*.xls";
                if (openFileDialog.ShowDialog(this) == DialogResult.OK)
                {
                    LoadFile(openFileDialog.FileName);
                }
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        // Import
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                if (private_File == null || ctlComboEditor_Categories.SelectedItem == null || ctlComboEditor_Groups.SelectedItem == null) return;
                MessageBox.Show(this, Import(Convert.ToInt32(ctlComboEditor_Categories.SelectedItem.DataValue), Convert.ToInt32(ctlComboEditor_Groups.SelectedItem.DataValue)), bradavel.foundation._Variables.static_Name);
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                Close();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        public void SetTexts()
        {
            try
            {
                Text = private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                ctlButton_File.Text = private_clsLanguages.GetText("frmStart.ctlButton_File.Text", _Variables.static_LanguageNamespace, "Open file");
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Import", bradavel.foundation._Variables.static_LanguageNamespace, "Import");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// Reads the file (its first sheet or table) and shows it; a file without every column of
        /// static_Columns is refused.
        /// </summary>
        public void LoadFile(string _File)
        {
            string extension = Path.GetExtension(_File).ToLowerInvariant();
            DataTable file;
            if (extension == ".xls")
            {
                // The sheet comes without a header: its first row names the columns.
                file = new clsExchange().FileToDataSet(clsEnums.FileTypes.XLS, _File, "", false).Tables[0];
                foreach (DataColumn column in file.Columns) column.ColumnName = file.Rows[0][column].ToString();
                file.Rows.RemoveAt(0);
            }
            else
            {
                file = new clsExchange().FileToDataSet(clsEnums.FileTypes.CSV, _File, extension == ".txt" ? "\t" : ";", true).Tables[0];
            }

            List<string> missing = new List<string>();
            foreach (string column in static_Columns)
            {
                if (!file.Columns.Contains(column)) missing.Add(column);
            }
            if (missing.Count != 0)
            {
                throw new Exception(private_clsLanguages.GetText("frmStart.File.MissingColumns", _Variables.static_LanguageNamespace, "The file lacks the columns") + ": " + string.Join(", ", missing.ToArray()));
            }

            private_File = file;
            ctlGridDataTable_File.DataSource = null;
            ctlGridDataTable_File.input_DataTable = file;
            ctlGridDataTable_File.input_IDColumnHidden = false;
            ctlGridDataTable_File.input_WithDataMerge = false;
            ctlGridDataTable_File.Load();
        }

        /// <summary>
        /// Creates the file's exams in the category and group, their questions and their answers, in
        /// the order of the rows. An exam that exists already is left as it is with its rows; a
        /// question that exists already is assigned to the exam with the answers it has. Returns
        /// what was done.
        /// </summary>
        public string Import(int _CategoryID, int _GroupID)
        {
            clsExams exams = new clsExams(briraRo.foundation._Variables.static_clsData);
            clsQuestions questions = new clsQuestions(briraRo.foundation._Variables.static_clsData);
            clsAnswers answers = new clsAnswers(briraRo.foundation._Variables.static_clsData);

            // 0 stands for an exam or question that existed before.
            Dictionary<string, int> examIDs = new Dictionary<string, int>();
            Dictionary<string, int> questionIDs = new Dictionary<string, int>();
            Dictionary<int, int> questionCount = new Dictionary<int, int>();
            Dictionary<int, int> answerCount = new Dictionary<int, int>();
            List<string> existing = new List<string>();
            int countAnswers = 0;

            foreach (DataRow row in private_File.Rows)
            {
                string exam = row["Exam"].ToString();
                if (!examIDs.ContainsKey(exam))
                {
                    if (exams.Exists(exam))
                    {
                        examIDs.Add(exam, 0);
                        existing.Add(exam);
                    }
                    else
                    {
                        examIDs.Add(exam, exams.CreateExam(_CategoryID, _GroupID, exam, Number(row["CountAnswersToPass"]), row["EstimatedTime"].ToString(), row["EstimatedTimeWarning"].ToString(), Number(row["CreditCost"]), Number(row["IsDemo"]), Value(row, "ExamDescription")));
                        questionCount.Add(examIDs[exam], 0);
                    }
                }
                if (examIDs[exam] == 0) continue;

                string question = row["Question"].ToString();
                if (!questionIDs.ContainsKey(question))
                {
                    if (questions.Exists(question))
                    {
                        questions.AssignToExam(question, examIDs[exam]);
                        questionIDs.Add(question, 0);
                        existing.Add(question);
                    }
                    else
                    {
                        questionIDs.Add(question, questions.CreateQuestion(examIDs[exam], question, ++questionCount[examIDs[exam]], Value(row, "QuestionDescription")));
                        answerCount.Add(questionIDs[question], 0);
                    }
                }
                if (questionIDs[question] == 0) continue;

                answers.CreateAnswer(questionIDs[question], row["Answer"].ToString(), ++answerCount[questionIDs[question]], Number(row["IsCorrect"]), Value(row, "AnswerDescription"));
                countAnswers++;
            }

            string result = private_clsLanguages.GetText("frmStart.Import.Created", _Variables.static_LanguageNamespace, "Created (exams, questions, answers)") + ": " + questionCount.Count + ", " + answerCount.Count + ", " + countAnswers;
            if (existing.Count != 0)
                result += Environment.NewLine + private_clsLanguages.GetText("frmStart.Import.Existing", _Variables.static_LanguageNamespace, "Existing already") + ": " + string.Join(", ", existing.ToArray());
            return result;
        }

        private static int Number(object _Value)
        {
            return Convert.ToInt32(Convert.ToDecimal(_Value.ToString(), CultureInfo.InvariantCulture));
        }

        private static string Value(DataRow _Row, string _Column)
        {
            return _Row.Table.Columns.Contains(_Column) ? _Row[_Column].ToString() : "";
        }
    }
}
