using System;
using System.Collections.Generic;
using System.Windows.Forms;
using briraRo.data.exam;
using briraRo.data.question;
using bradavel.foundation.threading;
using bradavel.windows.forms.foundation;
using System.Drawing;
using System.ComponentModel;
using bradavel.languages.foundation;
using bradavel.layout.windows;

namespace briraRo.windows.forms
{
    /// <summary>
    /// The result of one exam session: passed or not and the time taken, one button per question
    /// coloured by whether it was answered correctly (border yellow when it was marked), and for
    /// the chosen question its answers with the correct ones green and wrongly chosen ones red.
    /// The caller hands over the exam with the session in SessionID; the form loads the session's
    /// log itself through ExamAnalyse.
    /// </summary>
    public class frmExamAnalyse : frmStandard
    {
        #region - private_ - Declarations -
        private clsLanguages private_clsLanguages = new clsLanguages();
        private clsLayout private_clsLayout = new clsLayout();
        private string private_OriginalFormText = "";
        private bradavel.windows.controls.buttons.ctlButton private_CurrentQuestionButton;
        #endregion

        #region Public Declarations
        public clsExam input_clsExam;
        #endregion

        #region [ME] Constructor
        public frmExamAnalyse()
        {
            InitializeComponent();

            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }
        #endregion

        #region [ME] frmExamAnalyse_Load
        private void frmExamAnalyse_Load(object sender, System.EventArgs e)
        {
            try
            {
                if (input_WithSetTexts)
                {
                    SetTexts();
                }

                // Nothing is shown until AnalyseExam has read the session.
                ctlPanel_Info.Visible = false;
                ctlLabel_Question.Visible = false;
                ctlLabel_Chapter.Visible = false;

                private_OriginalFormText = Text;

                Cursor.Current = Cursors.WaitCursor;
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                SetLayout();
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] frmExamAnalyse_Shown
        private void frmExamAnalyse_Shown(object sender, EventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                if (input_clsExam != null)
                {
                    // The session log is read on a separate thread, as frmExamRun starts its exam;
                    // control changes go through Invoke.
                    clsThreading clsThreading_AnalyseExam = new clsThreading(false, 0, "AnalyseExam", new clsThreading.input_DelegateVoid(AnalyseExam));
                }
                else
                {
                    Close();
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] ctlButton_Right_Click
        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] clsLanguages_LanguageChanged
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (input_WithSetTexts)
                {
                    SetTexts();
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] clsLogin_ContextSwitched
        private void clsLogin_ContextSwitched()
        {
            try
            {
            }
            catch (Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] _ctlButton_Click
        /// <summary>
        /// Shows the question in the button's Tag with its answers in review mode.
        /// </summary>
        private void _ctlButton_Click(object sender, EventArgs e)
        {
            try
            {
                // Only the shown question gets the wider border; its colour keeps telling marked
                // from not marked.
                if (private_CurrentQuestionButton != null)
                {
                    private_CurrentQuestionButton.FlatAppearance.BorderSize = 2;
                }
                private_CurrentQuestionButton = (bradavel.windows.controls.buttons.ctlButton)sender;
                private_CurrentQuestionButton.FlatAppearance.BorderSize = 4;

                clsQuestion entity = (clsQuestion)private_CurrentQuestionButton.Tag;

                ctlLabel_Question.Text = entity.Question + System.Environment.NewLine + entity.Description;
                ctlLabel_Chapter.Text = entity.Chapters + System.Environment.NewLine + private_clsLanguages.GetText("frmExamAnalyse.QuestionTime", briraRo.foundation._Variables.static_LanguageNamespace, "Time") + ": " + entity.QuestionTime;

                FlowLayoutPanel_Answers.Load(entity, this, private_CurrentQuestionButton);
                FlowLayoutPanel_Pictures.Load(entity, this);
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region - Layout -
        protected void SetLayout()
        {
            try
            {
                // The form only shows a result, so the right button closes it and the left one is
                // not offered.
                ctlButton_Left.Visible = false;
                ctlButton_Right.Visible = true;

                ctlPanel_Info.SetLayout();
                ctlLabel_InfoLeft.SetLayout();
                ctlLabel_InfoLeft.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
                ctlLabel_InfoRight.SetLayout();
                ctlLabel_InfoRight.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;

                ctlLabel_Question.SetLayout();
                ctlLabel_Question.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
                ctlLabel_Question.Appearance.FontData.SizeInPoints = 12;
                ctlLabel_Question.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;

                ctlLabel_Chapter.SetLayout();
                ctlLabel_Chapter.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region - Texts -
        public void SetTexts()
        {
            try
            {
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region - Exam -
        /// <summary>
        /// Reads the session's log, then builds one button per question. Correctness, the mark
        /// and the result are read here, off the form's thread, because each of them asks the
        /// database.
        /// </summary>
        private void AnalyseExam()
        {
            try
            {
                input_clsExam.ExamAnalyse(input_clsExam.SessionID);

                bool _Success = input_clsExam.Success;
                string _Result;
                if (_Success)
                {
                    _Result = private_clsLanguages.GetText("frmExamAnalyse.Passed", briraRo.foundation._Variables.static_LanguageNamespace, "Passed");
                }
                else
                {
                    _Result = private_clsLanguages.GetText("frmExamAnalyse.NotPassed", briraRo.foundation._Variables.static_LanguageNamespace, "Not passed");
                }
                string _Exam = input_clsExam.Exam;
                string _ExamTime = input_clsExam.ExamTime;

                List<bradavel.windows.controls.buttons.ctlButton> _Buttons = new List<bradavel.windows.controls.buttons.ctlButton>();
                int QuestionCount = 1;
                foreach (clsQuestion clsQuestion in input_clsExam.Questions)
                {
                    bradavel.windows.controls.buttons.ctlButton _ctlButton = new bradavel.windows.controls.buttons.ctlButton();
                    _ctlButton.Name = clsQuestion.ID.ToString();
                    _ctlButton.Text = QuestionCount.ToString();
                    _ctlButton.Tag = clsQuestion;
                    _ctlButton.Width = 20;
                    _ctlButton.TabIndex = QuestionCount - 1;
                    _ctlButton.Click += new EventHandler(_ctlButton_Click);

                    _ctlButton.SetLayout();

                    // The colours of the review come from briraRo.windows._Variables: back colour
                    // for correct or not, border for marked or not.
                    _ctlButton.FlatStyle = FlatStyle.Flat;
                    _ctlButton.FlatAppearance.BorderSize = 2;
                    if (clsQuestion.IsAnsweredCorrect)
                    {
                        if (clsQuestion.IsMarked)
                        {
                            _ctlButton.BackColor = _Variables.static_ExamAnalyse_QuestionCorrect_MarkedBackColor;
                            _ctlButton.ForeColor = _Variables.static_ExamAnalyse_QuestionCorrect_MarkedForeColor;
                            _ctlButton.FlatAppearance.BorderColor = _Variables.static_ExamAnalyse_QuestionCorrect_MarkedBorderColor;
                        }
                        else
                        {
                            _ctlButton.BackColor = _Variables.static_ExamAnalyse_QuestionCorrect_NotMarkedBackColor;
                            _ctlButton.ForeColor = _Variables.static_ExamAnalyse_QuestionCorrect_NotMarkedForeColor;
                            _ctlButton.FlatAppearance.BorderColor = _Variables.static_ExamAnalyse_QuestionCorrect_NotMarkedBorderColor;
                        }
                    }
                    else
                    {
                        if (clsQuestion.IsMarked)
                        {
                            _ctlButton.BackColor = _Variables.static_ExamAnalyse_QuestionNotCorrect_MarkedBackColor;
                            _ctlButton.ForeColor = _Variables.static_ExamAnalyse_QuestionNotCorrect_MarkedForeColor;
                            _ctlButton.FlatAppearance.BorderColor = _Variables.static_ExamAnalyse_QuestionNotCorrect_MarkedBorderColor;
                        }
                        else
                        {
                            _ctlButton.BackColor = _Variables.static_ExamAnalyse_QuestionNotCorrect_NotMarkedBackColor;
                            _ctlButton.ForeColor = _Variables.static_ExamAnalyse_QuestionNotCorrect_NotMarkedForeColor;
                            _ctlButton.FlatAppearance.BorderColor = _Variables.static_ExamAnalyse_QuestionNotCorrect_NotMarkedBorderColor;
                        }
                    }

                    _Buttons.Add(_ctlButton);
                    QuestionCount += 1;
                }

                Invoke(new MethodInvoker(delegate {
                    ctlLabel_InfoLeft.Text = _Exam;
                    ctlLabel_InfoRight.Text = _Result + " | " + private_clsLanguages.GetText("frmExamAnalyse.ExamTime", briraRo.foundation._Variables.static_LanguageNamespace, "Time") + ": " + _ExamTime;
                    ctlLabel_InfoRight.Appearance.ForeColor = _Success ? Color.Green : Color.Red;

                    FlowLayoutPanel_Questions.Controls.Clear();
                    foreach (bradavel.windows.controls.buttons.ctlButton _ctlButton in _Buttons)
                    {
                        FlowLayoutPanel_Questions.Controls.Add(_ctlButton);
                    }

                    ctlPanel_Info.Visible = true;
                    ctlLabel_Question.Visible = true;
                    ctlLabel_Chapter.Visible = true;

                    // The first question is shown at once, as in frmExamRun.
                    if (_Buttons.Count != 0)
                    {
                        _ctlButton_Click(_Buttons[0], null);
                    }

                    WaitStop();
                    Cursor.Current = Cursors.Default;
                }));
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region - Dispose -
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
            }
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region - Windows Form Designer generated code -
        private IContainer components = null;
        private bradavel.windows.controls.panels.ctlPanel ctlPanel_Info;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_InfoLeft;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_InfoRight;
        private System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel_Questions;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_Question;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_Chapter;
        private briraRo.windows.controls.ctlFlowLayoutPanel_Answers FlowLayoutPanel_Answers;
        private briraRo.windows.controls.ctlFlowLayoutPanel_Pictures FlowLayoutPanel_Pictures;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.ctlPanel_Info = new bradavel.windows.controls.panels.ctlPanel();
            this.ctlLabel_InfoRight = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_InfoLeft = new bradavel.windows.controls.labels.ctlLabel();
            this.FlowLayoutPanel_Questions = new System.Windows.Forms.FlowLayoutPanel();
            this.ctlLabel_Question = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_Chapter = new bradavel.windows.controls.labels.ctlLabel();
            this.FlowLayoutPanel_Pictures = new briraRo.windows.controls.ctlFlowLayoutPanel_Pictures();
            this.FlowLayoutPanel_Answers = new briraRo.windows.controls.ctlFlowLayoutPanel_Answers(true);
            this.ctlPanel_Info.SuspendLayout();
            this.SuspendLayout();
            // 
            // ctlPanel_Info
            // 
            this.ctlPanel_Info.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlPanel_Info.BorderColor = System.Drawing.Color.Transparent;
            this.ctlPanel_Info.BorderWidth = 2;
            this.ctlPanel_Info.Controls.Add(this.ctlLabel_InfoRight);
            this.ctlPanel_Info.Controls.Add(this.ctlLabel_InfoLeft);
            this.ctlPanel_Info.Location = new System.Drawing.Point(6, 12);
            this.ctlPanel_Info.Name = "ctlPanel_Info";
            this.ctlPanel_Info.Size = new System.Drawing.Size(849, 36);
            this.ctlPanel_Info.TabIndex = 3;
            // 
            // ctlLabel_InfoRight
            // 
            this.ctlLabel_InfoRight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.TextHAlignAsString = "Right";
            appearance1.TextVAlignAsString = "Middle";
            this.ctlLabel_InfoRight.Appearance = appearance1;
            this.ctlLabel_InfoRight.Location = new System.Drawing.Point(560, 3);
            this.ctlLabel_InfoRight.Name = "ctlLabel_InfoRight";
            this.ctlLabel_InfoRight.Size = new System.Drawing.Size(286, 30);
            this.ctlLabel_InfoRight.TabIndex = 1;
            // 
            // ctlLabel_InfoLeft
            // 
            this.ctlLabel_InfoLeft.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance2.TextHAlignAsString = "Left";
            appearance2.TextVAlignAsString = "Middle";
            this.ctlLabel_InfoLeft.Appearance = appearance2;
            this.ctlLabel_InfoLeft.Location = new System.Drawing.Point(3, 3);
            this.ctlLabel_InfoLeft.Name = "ctlLabel_InfoLeft";
            this.ctlLabel_InfoLeft.Size = new System.Drawing.Size(554, 30);
            this.ctlLabel_InfoLeft.TabIndex = 0;
            // 
            // FlowLayoutPanel_Questions
            // 
            this.FlowLayoutPanel_Questions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Questions.Location = new System.Drawing.Point(6, 51);
            this.FlowLayoutPanel_Questions.Name = "FlowLayoutPanel_Questions";
            this.FlowLayoutPanel_Questions.Size = new System.Drawing.Size(849, 47);
            this.FlowLayoutPanel_Questions.TabIndex = 4;
            // 
            // ctlLabel_Question
            // 
            this.ctlLabel_Question.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlLabel_Question.Location = new System.Drawing.Point(6, 112);
            this.ctlLabel_Question.Name = "ctlLabel_Question";
            this.ctlLabel_Question.Size = new System.Drawing.Size(637, 41);
            this.ctlLabel_Question.TabIndex = 5;
            // 
            // ctlLabel_Chapter
            // 
            this.ctlLabel_Chapter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlLabel_Chapter.Location = new System.Drawing.Point(652, 112);
            this.ctlLabel_Chapter.Name = "ctlLabel_Chapter";
            this.ctlLabel_Chapter.Size = new System.Drawing.Size(203, 41);
            this.ctlLabel_Chapter.TabIndex = 6;
            // 
            // FlowLayoutPanel_Pictures
            // 
            this.FlowLayoutPanel_Pictures.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.FlowLayoutPanel_Pictures.Location = new System.Drawing.Point(6, 165);
            this.FlowLayoutPanel_Pictures.Name = "FlowLayoutPanel_Pictures";
            this.FlowLayoutPanel_Pictures.Size = new System.Drawing.Size(341, 179);
            this.FlowLayoutPanel_Pictures.TabIndex = 8;
            // 
            // FlowLayoutPanel_Answers
            // 
            this.FlowLayoutPanel_Answers.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Answers.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.FlowLayoutPanel_Answers.Location = new System.Drawing.Point(353, 165);
            this.FlowLayoutPanel_Answers.Name = "FlowLayoutPanel_Answers";
            this.FlowLayoutPanel_Answers.Size = new System.Drawing.Size(502, 179);
            this.FlowLayoutPanel_Answers.TabIndex = 7;
            // 
            // frmExamAnalyse
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(858, 410);
            this.Controls.Add(this.FlowLayoutPanel_Pictures);
            this.Controls.Add(this.FlowLayoutPanel_Answers);
            this.Controls.Add(this.ctlLabel_Chapter);
            this.Controls.Add(this.ctlLabel_Question);
            this.Controls.Add(this.FlowLayoutPanel_Questions);
            this.Controls.Add(this.ctlPanel_Info);
            this.Name = "frmExamAnalyse";
            this.Text = "frmExamAnalyse";
            this.Load += new System.EventHandler(this.frmExamAnalyse_Load);
            this.Shown += new System.EventHandler(this.frmExamAnalyse_Shown);
            this.Controls.SetChildIndex(this.ctlPanel_Info, 0);
            this.Controls.SetChildIndex(this.FlowLayoutPanel_Questions, 0);
            this.Controls.SetChildIndex(this.ctlLabel_Question, 0);
            this.Controls.SetChildIndex(this.ctlLabel_Chapter, 0);
            this.Controls.SetChildIndex(this.FlowLayoutPanel_Answers, 0);
            this.Controls.SetChildIndex(this.FlowLayoutPanel_Pictures, 0);
            this.ctlPanel_Info.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
