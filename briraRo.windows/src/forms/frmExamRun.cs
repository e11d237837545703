/*
 * Runs a single exam in a form. When the form is shown, the supplied exam is passed to
 * clsThreading as StartExam. StartExam starts the exam and builds one numbered button per
 * question, routing every control change through Invoke. Clicking a question button shows that
 * question's text, chapters, answers and pictures, and moves the red border and the Previous/Next
 * state to it. The exam's timer ticks update the status label, and its Finished event runs the
 * Finish path. private_LeftOrRightButtonPressed is shared between the Finish, Cancel and closing
 * handlers, so that the exam is finished once when the form closes.
 */
using System;
using System.Windows.Forms;
using briraRo.data.exam;
using briraRo.data.question;
using briraRo.foundation;
using briraRo.windows.controls;
using bradavel.foundation.threading;
using bradavel.windows.forms.foundation;
using System.Drawing;
using System.ComponentModel;
using bradavel.languages.foundation;
using bradavel.layout.windows;

namespace briraRo.windows.forms
{
    /// <summary>
    /// Takes an exam through input_clsExam and shows its questions one at a time. Navigation
    /// between questions is by the question buttons or by Next and Previous.
    /// </summary>
    public class frmExamRun : frmStandard
    {
        #region - private_ - Declarations -
        /// <summary>
        /// Supplies every displayed text through GetText, using a key, a language namespace and a
        /// default string.
        /// </summary>
        private clsLanguages private_clsLanguages = new clsLanguages();
        private clsLayout private_clsLayout = new clsLayout();
        private string private_OriginalFormText = "";
        /// <summary>
        /// Set by the Finish and Cancel handlers before they call Close. FormClosing then skips its
        /// own ExamFinish call, so ExamFinish runs only once.
        /// </summary>
        private bool private_LeftOrRightButtonPressed = false;
        /// <summary>
        /// Holds the question button whose question is on screen. It is null until the first
        /// question button is clicked, which StartExam does for the first question. Next, Previous,
        /// Help and the Mark menu all read it.
        /// </summary>
        private bradavel.windows.controls.buttons.ctlButton private_CurrentQuestionButton;
        #endregion

        #region Public Declarations
        /// <summary>
        /// Must be set before the form is shown; if it is null, the Shown handler closes the form.
        /// </summary>
        public clsExam input_clsExam;
        #endregion

        #region [ME] Constructor
        /// <summary>
        /// Wires the Finish (Left) and Cancel (Right) buttons here. Next, Previous, Help and the
        /// Mark menu item are wired in InitializeComponent.
        /// </summary>
        public frmExamRun()
        {
            InitializeComponent();

            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }
        #endregion

        #region [ME] frmExamRun_Load
        /// <summary>
        /// Prepares the form before the exam is loaded: texts, hidden question area, a wait display
        /// and the layout.
        /// </summary>
        private void frmExamRun_Load(object sender, System.EventArgs e)
        {
            try
            {
                #region - Control setup -
                if (input_WithSetTexts)
                {
                    SetTexts();
                }

                // Kept hidden until StartExam has built the question buttons; StartExam's last
                // Invoke makes these five controls visible again.
                ctlPanel_Info.Visible = false;
                ctlLabel_InfoLeft.Visible = false;
                ctlLabel_InfoRight.Visible = false;

                ctlLabel_Question.Visible = false;
                ctlLabel_Chapter.Visible = false;

                private_OriginalFormText = Text;           
                #endregion

                Cursor.Current = Cursors.WaitCursor;
                // The wait display started here is stopped by WaitStop at the end of StartExam.
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                #region - Control Layout -
                SetLayout();
                #endregion
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] frmExamRun_Shown
        /// <summary>
        /// Subscribes to runtime-only notifications, then either starts the exam or closes the
        /// form.
        /// </summary>
        private void frmExamRun_Shown(object sender, EventArgs e)
        {
            try
            {
                #region - check, if an other lang was set in the RuntimeTool or an other user logged in  -
                // Dispose removes both static subscriptions without checking static_IsRuntime.
                // Removing a handler that was never added has no effect on a C# event, so this is
                // harmless.
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                }
                #endregion

                #region - other user logged in -
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
                #endregion

                if (input_clsExam != null)
                {
                    // The clsThreading object is not kept. StartExam reaches the controls only
                    // through Invoke, except for the Clear call on the question panel.
                    clsThreading clsThreading_ExamStart = new clsThreading(false, 0, "StartExam", new clsThreading.input_DelegateVoid(StartExam));
                }
                else
                {
                    Close();
                }

                // Moves the question label from its designer position (3) to the info panel's left
                // edge (6).
                ctlLabel_Question.Left = ctlPanel_Info.Left;
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] frmExamRun_FormClosing
        /// <summary>
        /// Covers closing the form by any route other than Finish or Cancel, such as the window's
        /// close box. In that case the exam is finished with the same argument, true, that Cancel
        /// uses.
        /// </summary>
        private void frmExamRun_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (!private_LeftOrRightButtonPressed)
                {
                    input_clsExam.ExamFinish(true);
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] ctlButton_Left_Click
        /// <summary>
        /// Finish: ends the exam with ExamFinish(false) and hands it to the analysis form. The
        /// exam's own Finished event also ends up here.
        /// </summary>
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                // Must be set before Close below, otherwise FormClosing would call
                // ExamFinish(true) after ExamFinish(false).
                private_LeftOrRightButtonPressed = true;

                input_clsExam.ExamFinish(false);

                // The analysis form is opened under the same MDI parent as this form, so it stays
                // open after this form closes.
                frmExamAnalyse frmExamAnalyse = new frmExamAnalyse();
                frmExamAnalyse.ShowInTaskbar = false;
                frmExamAnalyse.input_Parent = MdiParent;
                frmExamAnalyse.MdiParent = MdiParent;
                frmExamAnalyse.input_clsExam = input_clsExam;
                frmExamAnalyse.Text = input_clsExam.Exam;
                frmExamAnalyse.Show();

                Close();
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] ctlButton_Right_Click
        /// <summary>
        /// Cancel: ends the exam with ExamFinish(true), reports DialogResult.Cancel to the caller
        /// and closes. The flag stops FormClosing from finishing the exam a second time.
        /// </summary>
        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                private_LeftOrRightButtonPressed = true;

                input_clsExam.ExamFinish(true);

                DialogResult = DialogResult.Cancel;
                Close();
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] clsLanguages_LanguageChanged
        /// <summary>
        /// Reapplies the static button texts after a language change. The Help button loses its
        /// "(count)" suffix until the next question is clicked.
        /// </summary>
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
        /// Shows the question whose button was clicked. This is shared by direct clicks,
        /// PerformClick from Next and Previous, and the direct call for the first question in
        /// StartExam.
        /// </summary>
        private void _ctlButton_Click(object sender, EventArgs e)
        {
            try
            {
                private_CurrentQuestionButton = (bradavel.windows.controls.buttons.ctlButton)sender;

                clsQuestion entity = (clsQuestion)((bradavel.windows.controls.buttons.ctlButton)sender).Tag;
                // Runs each time the question is shown, including when it is revisited, passing
                // the exam's session and user.
                entity.QuestionStart(input_clsExam.SessionID, input_clsExam.User);

                ctlLabel_Question.Text = entity.Question + System.Environment.NewLine + entity.Description;
                ctlLabel_Chapter.Text = entity.Chapters;

                // Help is shown only when the question has at least one help entry.
                if (entity.Helps.Count == 0)
                {
                    ctlButton_Help.Visible = false;
                }
                else
                {
                    ctlButton_Help.Visible = true;
                }

                // For example, two help entries give "Help (2)" using the translated word.
                ctlButton_Help.Text = private_clsLanguages.GetText("global.Help", bradavel.foundation._Variables.static_LanguageNamespace, "Help") + " (" + entity.Helps.Count.ToString() + ")";

                FlowLayoutPanel_Answers.Load(entity, this, private_CurrentQuestionButton);
                FlowLayoutPanel_Pictures.Load(entity, this);

                // TabIndex is the zero-based position set in StartExam. With five questions,
                // indexes 0 to 4: index 0 disables Previous and index 4 (Count - 1) disables Next.
                // With one question, Next stays enabled, but ctlButton_Next_Click finds no index 1
                // and does nothing.
                if (private_CurrentQuestionButton.TabIndex == 0)
                {
                    ctlButton_Next.Enabled = true;
                    ctlButton_Previous.Enabled = false;
                }
                else
                {
                    ctlButton_Previous.Enabled = true;
                    if (private_CurrentQuestionButton.TabIndex == FlowLayoutPanel_Questions.Controls.Count - 1)
                    {
                        ctlButton_Next.Enabled = false;
                    }
                    else
                    {
                        ctlButton_Next.Enabled = true;
                    }
                }

                // The cast assumes the panel holds only the ctlButtons added by StartExam. Each
                // border is first blended into its own back color, then only the current button
                // gets a red one.
                foreach (bradavel.windows.controls.buttons.ctlButton _Controls in FlowLayoutPanel_Questions.Controls)
                {
                    _Controls.FlatAppearance.BorderColor = _Controls.BackColor;
                    _Controls.FlatAppearance.BorderSize = 1;
                }
                private_CurrentQuestionButton.FlatAppearance.BorderColor = Color.Red;
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] _ctlButton_MouseDown
        /// <summary>
        /// Runs before the shared context menu opens on a question button. It sets the menu item to
        /// Mark or Unmark according to that question's IsMarked. The Tag set here is what
        /// ToolStripMenuItem_MarkQuestion_Click compares against "Mark".
        /// </summary>
        private void _ctlButton_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                clsQuestion entity = (clsQuestion)((bradavel.windows.controls.buttons.ctlButton)sender).Tag;

                if (entity.IsMarked)
                {
                    ToolStripMenuItem_MarkQuestion.Text = private_clsLanguages.GetText("frmExamRun.Question.UnMark", briraRo.foundation._Variables.static_LanguageNamespace, "Unmark");
                    ToolStripMenuItem_MarkQuestion.Image = briraRo.resources.images.common.UnMark;
                    ToolStripMenuItem_MarkQuestion.Tag = "UnMark";
                }
                else
                {
                    ToolStripMenuItem_MarkQuestion.Text = private_clsLanguages.GetText("frmExamRun.Question.Mark", briraRo.foundation._Variables.static_LanguageNamespace, "Mark");
                    ToolStripMenuItem_MarkQuestion.Image = briraRo.resources.images.common.Mark;
                    ToolStripMenuItem_MarkQuestion.Tag = "Mark";
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [M] ToolStripMenuItem_MarkQuestion_Click
        /// <summary>
        /// Applies Mark or Unmark to private_CurrentQuestionButton, the last question button
        /// clicked, and recolors it. Nothing happens until a question has been shown.
        /// </summary>
        private void ToolStripMenuItem_MarkQuestion_Click(object sender, EventArgs e)
        {
            try
            {
                if (private_CurrentQuestionButton != null)
                {
                    if (((ToolStripMenuItem)sender).Tag.ToString() == "Mark")
                    {
                        ((clsQuestion)private_CurrentQuestionButton.Tag).IsMarked = true;
                        private_CurrentQuestionButton.BackColor = _Variables.static_ExamRun_QuestionMarkedBackColor;
                        private_CurrentQuestionButton.ForeColor = _Variables.static_ExamRun_QuestionMarkedForeColor;
                    }
                    else
                    {
                        ((clsQuestion)private_CurrentQuestionButton.Tag).IsMarked = false;

                        // When unmarking, the answer state decides the new color. Counting checked
                        // answers tells whether the question has been answered.
                        int count;

                        // The answer panel holds CheckBoxes for multiple-answer questions and
                        // RadioButtons otherwise. The cast in each loop relies on that.
                        if (((clsQuestion)private_CurrentQuestionButton.Tag).HasMultipleAnswers)
                        {
                            count = 0;
                            foreach (CheckBox cb in FlowLayoutPanel_Answers.Controls)
                            {
                                if (cb.Checked)
                                {
                                    count += 1;
                                }
                            }

                            // With no answer checked, the button's own SetLayout restores its
                            // default colors. This happens only while it still shows the marked
                            // color.
                            if (count == 0)
                            {
                                if (private_CurrentQuestionButton.BackColor == _Variables.static_ExamRun_QuestionMarkedBackColor)
                                {
                                    private_CurrentQuestionButton.SetLayout();
                                }
                            }
                            else
                            {
                                // For example, two of four boxes checked gives count 2, so a
                                // button still in the marked color switches to the answered
                                // colors.
                                if (private_CurrentQuestionButton.BackColor == _Variables.static_ExamRun_QuestionMarkedBackColor)
                                {
                                    private_CurrentQuestionButton.BackColor = _Variables.static_ExamRun_QuestionAnsweredBackColor;
                                    private_CurrentQuestionButton.ForeColor = _Variables.static_ExamRun_QuestionAnsweredForeColor;
                                }
                            }
                        }
                        else
                        {
                            count = 0;
                            foreach (RadioButton rb in FlowLayoutPanel_Answers.Controls)
                            {
                                if (rb.Checked)
                                {
                                    count += 1;
                                }
                            }

                            // Same rule as the multiple-answer branch, counted over radio buttons.
                            // At most one of them is normally checked.
                            if (count == 0)
                            {
                                if (private_CurrentQuestionButton.BackColor == _Variables.static_ExamRun_QuestionMarkedBackColor)
                                {
                                    private_CurrentQuestionButton.SetLayout();
                                }
                            }
                            else
                            {
                                if (private_CurrentQuestionButton.BackColor == _Variables.static_ExamRun_QuestionMarkedBackColor)
                                {
                                    private_CurrentQuestionButton.BackColor = _Variables.static_ExamRun_QuestionAnsweredBackColor;
                                    private_CurrentQuestionButton.ForeColor = _Variables.static_ExamRun_QuestionAnsweredForeColor;
                                }
                            }
                        }
                    }
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] ctlButton_Next_Click
        /// <summary>
        /// Finds the button whose TabIndex is one higher and clicks it, which runs _ctlButton_Click
        /// and moves private_CurrentQuestionButton. If no such button exists, nothing happens.
        /// </summary>
        private void ctlButton_Next_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (bradavel.windows.controls.buttons.ctlButton _Controls in FlowLayoutPanel_Questions.Controls)
                {
                    if (_Controls.TabIndex == private_CurrentQuestionButton.TabIndex + 1)
                    {
                        _Controls.PerformClick();
                        break;
                    }
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] ctlButton_Previous_Click
        /// <summary>
        /// Mirror of Next: looks for TabIndex minus one. From index 0 no button matches, so nothing
        /// happens.
        /// </summary>
        private void ctlButton_Previous_Click(object sender, EventArgs e)
        {
            try
            {
                foreach (bradavel.windows.controls.buttons.ctlButton _Controls in FlowLayoutPanel_Questions.Controls)
                {
                    if (_Controls.TabIndex == private_CurrentQuestionButton.TabIndex - 1)
                    {
                        _Controls.PerformClick();
                        break;
                    }
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region [ME] ctlButton_Help_Click
        /// <summary>
        /// Opens the current question's help list in a modal window centered on this form. The
        /// title reads "Help - " followed by the question text.
        /// </summary>
        private void ctlButton_Help_Click(object sender, EventArgs e)
        {
            try
            {
                // Both guards return silently because the Help button can be clicked before any
                // question has been shown.
                if (private_CurrentQuestionButton == null)
                {
                    return;
                }

                if (private_CurrentQuestionButton.Tag == null)
                {
                    return;
                }

                if (((clsQuestion)private_CurrentQuestionButton.Tag).Helps.Count != 0)
                {
                    frmHelpShow frmHelpShow = new frmHelpShow();

                    frmHelpShow.input_clsHelps = ((clsQuestion)private_CurrentQuestionButton.Tag).Helps;
                    frmHelpShow.FormBorderStyle = FormBorderStyle.SizableToolWindow;
                    frmHelpShow.ShowInTaskbar = false;
                    frmHelpShow.input_Parent = this;
                    frmHelpShow.input_DoCenterForm = true;
                    frmHelpShow.Text = private_clsLanguages.GetText("global.Help", bradavel.foundation._Variables.static_LanguageNamespace, "Help") + " - " + ((clsQuestion)private_CurrentQuestionButton.Tag).Question;

                    frmHelpShow.ShowDialog();
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region - Layout -
        /// <summary>
        /// Applies the library's standard look, then overrides it for the exam. The question and
        /// chapter labels get a dashed red border and 12-point bold text. The info labels are
        /// centered vertically.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                // The Finish and Cancel buttons are not created in InitializeComponent, so only
                // their visibility is set here.
                ctlButton_Left.Visible = true;
                ctlButton_Right.Visible = true;
                ctlButton_Next.SetLayout();
                ctlButton_Previous.SetLayout();
                ctlButton_Help.SetLayout();

                ctlPanel_Info.SetLayout();
                ctlLabel_InfoLeft.SetLayout();
                ctlLabel_InfoLeft.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
                ctlLabel_InfoRight.SetLayout();
                ctlLabel_InfoRight.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;

                ctlLabel_Question.SetLayout();
                ctlLabel_Question.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
                ctlLabel_Question.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Dashed;
                ctlLabel_Question.Appearance.BorderColor = Color.Red;
                ctlLabel_Question.Appearance.FontData.SizeInPoints = 12;
                ctlLabel_Question.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;

                ctlLabel_Chapter.SetLayout();
                ctlLabel_Chapter.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
                ctlLabel_Chapter.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Dashed;
                ctlLabel_Chapter.Appearance.BorderColor = Color.Red;
                ctlLabel_Chapter.Appearance.FontData.SizeInPoints = 12;
                ctlLabel_Chapter.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region - Texts -
        /// <summary>
        /// Sets the translatable button texts. It runs on Load and on each language change when
        /// input_WithSetTexts is true.
        /// </summary>
        public void SetTexts()
        {
            try
            {
                // The Left button is Finish and the Right button is Cancel, matching their click
                // handlers.
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Finish", bradavel.foundation._Variables.static_LanguageNamespace, "Finish");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");

                ctlButton_Next.Text = private_clsLanguages.GetText("global.Next", bradavel.foundation._Variables.static_LanguageNamespace, "Next");
                ctlButton_Previous.Text = private_clsLanguages.GetText("global.Previous", bradavel.foundation._Variables.static_LanguageNamespace, "Previous");
                ctlButton_Help.Text = private_clsLanguages.GetText("global.Help", bradavel.foundation._Variables.static_LanguageNamespace, "Help");
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion

        #region - Exam -
        /// <summary>
        /// Starts the exam and builds the question strip. It calls ExamStart first, then adds one
        /// button per question, then subscribes to the exam's events, and finally reveals the
        /// question area.
        /// </summary>
        private void StartExam()
        {
            try
            {
                // The exam name is appended directly after the translated wait message.
                SetWaitText(private_clsLanguages.GetText("global.ExamStarting", briraRo.foundation._Variables.static_LanguageNamespace, "Exam is starting, please wait ...") + input_clsExam.Exam);

                Cursor.Current = Cursors.WaitCursor;

                // Starts the exam for the logged-in user before the question list is read below.
                input_clsExam.ExamStart(bradavel.users.data._Variables.current_clsUser, false);

                Invoke(new MethodInvoker(delegate {
                    ctlLabel_InfoLeft.Text = input_clsExam.Exam;
                }));

                FlowLayoutPanel_Questions.Controls.Clear();

                // Counts from 1 for the button caption, while TabIndex below is zero-based. The
                // third question gets the caption "3" and TabIndex 2, which Next, Previous and the
                // Previous/Next enabling rely on.
                int QuestionCount = 1;
                foreach (clsQuestion clsQuestion in input_clsExam.Questions)
                {
                    bradavel.windows.controls.buttons.ctlButton _ctlButton = new bradavel.windows.controls.buttons.ctlButton();

                    // Name carries the question ID and Tag carries the question object itself.
                    // Every handler reads the question back from Tag.
                    _ctlButton.Name = clsQuestion.ID.ToString();
                    _ctlButton.Text = QuestionCount.ToString();
                    _ctlButton.Tag = clsQuestion;
                    _ctlButton.Width = 20;

                    _ctlButton.Click += new EventHandler(_ctlButton_Click);
                    _ctlButton.MouseDown += new MouseEventHandler(_ctlButton_MouseDown);

                    // All question buttons share one context menu. Its single item is prepared by
                    // _ctlButton_MouseDown.
                    _ctlButton.ContextMenuStrip = contextMenuStrip_Question;

                    _ctlButton.TabIndex = QuestionCount - 1;

                    _ctlButton.SetLayout();

                    // Invoke waits until the delegate has run, so QuestionCount is still 1 for the
                    // first button when the check runs. The first question is therefore shown
                    // right away. _ctlButton is declared inside the loop, so each delegate adds
                    // its own button.
                    Invoke(new MethodInvoker(delegate {
                        FlowLayoutPanel_Questions.Controls.Add(_ctlButton);

                        if (QuestionCount == 1)
                        {
                            _ctlButton_Click(_ctlButton, null);
                        }
                    }));

                    QuestionCount += 1;
                }

                // Subscribed only after all buttons exist, so timer ticks and Finished cannot
                // arrive for a half-built form.
                input_clsExam.TimerElapsed += new clsExam.clsExam_TimerElapsed_EventHandler(input_clsExam_TimerElapsed);
                input_clsExam.Finished += new clsExam.clsExam_Finished_EventHandler(input_clsExam_Finished);

                // Reveals the controls hidden in Load and stops the wait display started there.
                Invoke(new MethodInvoker(delegate {
                    ctlPanel_Info.Visible = true;
                    ctlLabel_InfoLeft.Visible = true;
                    ctlLabel_InfoRight.Visible = true;

                    ctlLabel_Question.Visible = true;
                    ctlLabel_Chapter.Visible = true;

                    WaitStop();

                    Cursor.Current = Cursors.Default;
                }));
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }

        /// <summary>
        /// Runs when the exam itself reports it is finished. Both exam handlers are removed first
        /// so that no further ticks reach this form. The removal works with new delegate instances
        /// because delegates compare equal by target and method.
        /// </summary>
        private void input_clsExam_Finished()
        {
            input_clsExam.TimerElapsed -= new clsExam.clsExam_TimerElapsed_EventHandler(input_clsExam_TimerElapsed);
            input_clsExam.Finished -= new clsExam.clsExam_Finished_EventHandler(input_clsExam_Finished);

            // BeginInvoke queues the Finish handler without waiting for it. That handler calls
            // ExamFinish(false), opens the analysis form and closes this one.
            BeginInvoke(new MethodInvoker(delegate {
                ctlButton_Left_Click(null, null);
            }));
        }
        #endregion

        #region - input_clsExam_TimerElapsed -
        /// <summary>
        /// Shows the exam's elapsed and remaining times, for example "Elapsed time: 00:10 |
        /// Remaining time: 00:50". BeginInvoke lets the exam continue without waiting for the label
        /// to update.
        /// </summary>
        private void input_clsExam_TimerElapsed(string _ElapsedTime, string _RemainingTime, bool _WithWarning)
        {
            BeginInvoke(new MethodInvoker(delegate {
                ctlLabel_InfoRight.Text =
                    private_clsLanguages.GetText("frmExamRun.ElapsedTime", briraRo.foundation._Variables.static_LanguageNamespace, "Elapsed time") + ": " + _ElapsedTime
                    + " | "
                    + private_clsLanguages.GetText("frmExamRun.RemainingTime", briraRo.foundation._Variables.static_LanguageNamespace, "Remaining time") + ": " + _RemainingTime;

                // Each tick with a warning toggles the text between red and white, so the label
                // blinks. A tick without a warning leaves the last color in place.
                if (_WithWarning)
                {
                    if (ctlLabel_InfoRight.Appearance.ForeColor != Color.Red)
                    {
                        ctlLabel_InfoRight.Appearance.ForeColor = Color.Red;
                    }
                    else
                    {
                        ctlLabel_InfoRight.Appearance.ForeColor = Color.White;
                    }
                }
            }));
        }
        #endregion

        #region - Dispose -
        /// <summary>
        /// Removes the static language and login subscriptions so those events no longer reference
        /// the disposed form. Then it disposes the designer components.
        /// </summary>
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
        private System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel_Questions;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_Question;
        private briraRo.windows.controls.ctlFlowLayoutPanel_Answers FlowLayoutPanel_Answers;
        private briraRo.windows.controls.ctlFlowLayoutPanel_Pictures FlowLayoutPanel_Pictures;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_InfoRight;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip_Question;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_MarkQuestion;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_Next;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_Previous;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_Help;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_Chapter;

        /// <summary>
        /// Builds the layout: an info bar with the exam name on the left and the timer text on the
        /// right; the question-button strip; the question and chapter labels; pictures on the left
        /// and answers on the right; and Help, Previous and Next anchored to the bottom right.
        /// </summary>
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
            this.contextMenuStrip_Question = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ToolStripMenuItem_MarkQuestion = new System.Windows.Forms.ToolStripMenuItem();
            this.ctlButton_Next = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_Previous = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_Help = new bradavel.windows.controls.buttons.ctlButton();
            this.FlowLayoutPanel_Pictures = new briraRo.windows.controls.ctlFlowLayoutPanel_Pictures();
            this.FlowLayoutPanel_Answers = new briraRo.windows.controls.ctlFlowLayoutPanel_Answers(false);
            this.ctlLabel_Chapter = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlPanel_Info.SuspendLayout();
            this.contextMenuStrip_Question.SuspendLayout();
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
            this.ctlLabel_Question.Location = new System.Drawing.Point(3, 112);
            this.ctlLabel_Question.Name = "ctlLabel_Question";
            this.ctlLabel_Question.Size = new System.Drawing.Size(640, 41);
            this.ctlLabel_Question.TabIndex = 5;
            // 
            // contextMenuStrip_Question
            // 
            this.contextMenuStrip_Question.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem_MarkQuestion});
            this.contextMenuStrip_Question.Name = "contextMenuStrip_Question";
            this.contextMenuStrip_Question.Size = new System.Drawing.Size(102, 26);
            // 
            // ToolStripMenuItem_MarkQuestion
            // 
            this.ToolStripMenuItem_MarkQuestion.Name = "ToolStripMenuItem_MarkQuestion";
            this.ToolStripMenuItem_MarkQuestion.Size = new System.Drawing.Size(101, 22);
            this.ToolStripMenuItem_MarkQuestion.Text = "Mark";
            this.ToolStripMenuItem_MarkQuestion.Click += new System.EventHandler(this.ToolStripMenuItem_MarkQuestion_Click);
            // 
            // ctlButton_Next
            // 
            this.ctlButton_Next.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Next.Location = new System.Drawing.Point(755, 350);
            this.ctlButton_Next.Name = "ctlButton_Next";
            this.ctlButton_Next.Size = new System.Drawing.Size(100, 23);
            this.ctlButton_Next.TabIndex = 8;
            this.ctlButton_Next.Text = "Next";
            this.ctlButton_Next.UseVisualStyleBackColor = true;
            this.ctlButton_Next.Click += new System.EventHandler(this.ctlButton_Next_Click);
            // 
            // ctlButton_Previous
            // 
            this.ctlButton_Previous.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Previous.Location = new System.Drawing.Point(649, 350);
            this.ctlButton_Previous.Name = "ctlButton_Previous";
            this.ctlButton_Previous.Size = new System.Drawing.Size(100, 23);
            this.ctlButton_Previous.TabIndex = 9;
            this.ctlButton_Previous.Text = "Previous";
            this.ctlButton_Previous.UseVisualStyleBackColor = true;
            this.ctlButton_Previous.Click += new System.EventHandler(this.ctlButton_Previous_Click);
            // 
            // ctlButton_Help
            // 
            this.ctlButton_Help.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Help.Location = new System.Drawing.Point(543, 350);
            this.ctlButton_Help.Name = "ctlButton_Help";
            this.ctlButton_Help.Size = new System.Drawing.Size(100, 23);
            this.ctlButton_Help.TabIndex = 10;
            this.ctlButton_Help.Text = "Help";
            this.ctlButton_Help.UseVisualStyleBackColor = true;
            this.ctlButton_Help.Click += new System.EventHandler(this.ctlButton_Help_Click);
            // 
            // FlowLayoutPanel_Pictures
            // 
            this.FlowLayoutPanel_Pictures.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Pictures.Location = new System.Drawing.Point(6, 165);
            this.FlowLayoutPanel_Pictures.Name = "FlowLayoutPanel_Pictures";
            this.FlowLayoutPanel_Pictures.Size = new System.Drawing.Size(341, 179);
            this.FlowLayoutPanel_Pictures.TabIndex = 7;
            // 
            // FlowLayoutPanel_Answers
            // 
            this.FlowLayoutPanel_Answers.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Answers.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.FlowLayoutPanel_Answers.Location = new System.Drawing.Point(353, 165);
            this.FlowLayoutPanel_Answers.Name = "FlowLayoutPanel_Answers";
            this.FlowLayoutPanel_Answers.Size = new System.Drawing.Size(502, 179);
            this.FlowLayoutPanel_Answers.TabIndex = 6;
            // 
            // ctlLabel_Chapter
            // 
            this.ctlLabel_Chapter.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlLabel_Chapter.Location = new System.Drawing.Point(652, 112);
            this.ctlLabel_Chapter.Name = "ctlLabel_Chapter";
            this.ctlLabel_Chapter.Size = new System.Drawing.Size(203, 41);
            this.ctlLabel_Chapter.TabIndex = 11;
            // 
            // frmExamRun
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(858, 410);
            this.Controls.Add(this.ctlLabel_Chapter);
            this.Controls.Add(this.ctlButton_Help);
            this.Controls.Add(this.ctlButton_Previous);
            this.Controls.Add(this.ctlButton_Next);
            this.Controls.Add(this.FlowLayoutPanel_Pictures);
            this.Controls.Add(this.FlowLayoutPanel_Answers);
            this.Controls.Add(this.ctlLabel_Question);
            this.Controls.Add(this.FlowLayoutPanel_Questions);
            this.Controls.Add(this.ctlPanel_Info);
            this.Name = "frmExamRun";
            this.Text = "frmExamRun";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmExamRun_FormClosing);
            this.Load += new System.EventHandler(this.frmExamRun_Load);
            this.Shown += new System.EventHandler(this.frmExamRun_Shown);
            this.Controls.SetChildIndex(this.ctlPanel_Info, 0);
            this.Controls.SetChildIndex(this.FlowLayoutPanel_Questions, 0);
            this.Controls.SetChildIndex(this.ctlLabel_Question, 0);
            this.Controls.SetChildIndex(this.FlowLayoutPanel_Answers, 0);
            this.Controls.SetChildIndex(this.FlowLayoutPanel_Pictures, 0);
            this.Controls.SetChildIndex(this.ctlButton_Next, 0);
            this.Controls.SetChildIndex(this.ctlButton_Previous, 0);
            this.Controls.SetChildIndex(this.ctlButton_Help, 0);
            this.Controls.SetChildIndex(this.ctlLabel_Chapter, 0);
            this.ctlPanel_Info.ResumeLayout(false);
            this.contextMenuStrip_Question.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
