/*
 * Fills a top-down panel with one control per answer of a question: check boxes when the question
 * allows multiple answers, radio buttons otherwise, each carrying its answer object in Tag.
 * Outside analyse mode, toggling a control calls AnswerSeleted or AnswerDeleted on that answer and
 * recolors the current question button to the answered colors, unless the button has the marked
 * color. In analyse mode the answers are left unchanged and only colored: green for correct, red
 * for a wrong selection. Load must be given a clsQuestion; any other parent type leaves the panel
 * empty.
 */
using briraRo.data.answer;
using briraRo.data.question;
using bradavel.foundation;
using bradavel.languages.foundation;
using bradavel.windows.controls.buttons;
using System;
using System.Windows.Forms;
using System.Drawing;

namespace briraRo.windows.controls
{
    public class ctlFlowLayoutPanel_Answers : FlowLayoutPanel
    {
        private Form                private_ParentForm = null;
        private ctlButton           private_CurrentQuestionButton = null;
        private clsLanguages        private_clsLanguages = new clsLanguages();
        private string              private_ParentClassType = "";
        /// <summary>
        /// Fixed by the constructor; it decides whether the handlers record selections or the
        /// controls are only colored for review.
        /// </summary>
        private bool                private_IsAnalyse = false;

        public ctlFlowLayoutPanel_Answers(bool _IsAnalyse)
        {
            private_IsAnalyse = _IsAnalyse;
        }

        //########################################################################################


        public void Load(object _ParentClass, Form _ParentForm, ctlButton _CurrentQuestionButton)
        {
            private_ParentForm = _ParentForm;
            private_ParentClassType = _ParentClass.GetType().FullName;
            private_CurrentQuestionButton = _CurrentQuestionButton;

            // Removing the previous controls first keeps repeated Load calls from stacking answer
            // lists.
            Controls.Clear();

            FlowDirection = FlowDirection.TopDown;

            // The check compares the exact full type name, so only an object whose runtime type is
            // clsQuestion itself produces controls.
            if (private_ParentClassType == "briraRo.data.question.clsQuestion")
            {
                clsAnswer   _clsAnswer  = null;

                if (((clsQuestion)_ParentClass).HasMultipleAnswers)
                {
                    foreach (clsAnswer _Answer in ((clsQuestion)_ParentClass).Answers)
                    {
                        _clsAnswer = _Answer;

                        CheckBox    _CheckBox = new CheckBox();
                        // A correct answer is green whether or not it was selected; a wrong answer
                        // turns red only if it was selected and otherwise keeps the default color.
                        if (private_IsAnalyse)
                        {
                            if (_clsAnswer.IsCorrect)
                            {
                                _CheckBox.ForeColor = Color.Green;
                            }
                            else
                            {
                                if (_clsAnswer.IsSelected)
                                {
                                    _CheckBox.ForeColor = Color.Red;
                                }
                            }
                        }
                        _CheckBox.Name = _clsAnswer.ID.ToString();
                        _CheckBox.Text = _clsAnswer.Answer.ToString();
                        _CheckBox.Tag  = _clsAnswer;
                        // Integer division runs first, so a panel width of 250 gives 2 * 80 = 160
                        // rather than 200, and any width under 100 gives 0.
                        _CheckBox.Width = Width / 100 * 80;
                        _CheckBox.Height = 50;
                        _CheckBox.Margin = new Padding(_CheckBox.Margin.Left, _CheckBox.Margin.Top + 10, _CheckBox.Margin.Right, _CheckBox.Margin.Bottom);
                        _CheckBox.CheckedChanged += _CheckBox_CheckedChanged;
                        // The handler is attached before Checked is set, so a preselected answer
                        // raises CheckedChanged here; outside analyse mode that calls
                        // AnswerSeleted again and paints the button as answered.
                        _CheckBox.Checked = _clsAnswer.IsSelected;
                        Controls.Add(_CheckBox);
                    }
                }
                else
                {
                    foreach (clsAnswer _Answer in ((clsQuestion)_ParentClass).Answers)
                    {
                        _clsAnswer = _Answer;

                        RadioButton _RadioButton = new RadioButton();
                        if (private_IsAnalyse)
                        {
                            if (_clsAnswer.IsCorrect)
                            {
                                _RadioButton.ForeColor = Color.Green;
                            }
                            else
                            {
                                if (_clsAnswer.IsSelected)
                                {
                                    _RadioButton.ForeColor = Color.Red;
                                }
                            }
                        }
                        _RadioButton.Name = _clsAnswer.ID.ToString();
                        _RadioButton.Text = _clsAnswer.Answer.ToString();
                        _RadioButton.Tag  = _clsAnswer;
                        _RadioButton.Width = Width / 100 * 80;
                        _RadioButton.Height = 50;
                        _RadioButton.Margin = new Padding(_RadioButton.Margin.Left, _RadioButton.Margin.Top + 10, _RadioButton.Margin.Right, _RadioButton.Margin.Bottom);
                        // When the user picks another radio button in this panel, the previous one
                        // is unchecked and raises this handler too, with Checked false.
                        _RadioButton.CheckedChanged += _RadioButton_CheckedChanged;
                        _RadioButton.Checked = _clsAnswer.IsSelected;
                        Controls.Add(_RadioButton);
                    }
                }
            }
        }

        //########################################################################################
        private void _CheckBox_CheckedChanged(object sender, EventArgs e)
        {
            clsAnswer _clsAnswer = (clsAnswer)((CheckBox)sender).Tag;

            if (!private_IsAnalyse)
            {
                if (((CheckBox)sender).Checked)
                {
                    _clsAnswer.AnswerSeleted();
                }
                else
                {
                    _clsAnswer.AnswerDeleted();
                }
            }

            int tempAnzAnswered = 0;
            // Each child is cast to CheckBox, which holds because this handler is attached only in
            // the multiple-answer branch, where the panel holds only check boxes.
            foreach (CheckBox _CheckBox in Controls)
            {
                if (_CheckBox.Checked)
                {
                    tempAnzAnswered += 1;
                }
            }

            if (!private_IsAnalyse)
            {
                // With nothing checked the button's SetLayout is called instead of the answered
                // colors; a button in the marked color is left as it is in both cases.
                if (tempAnzAnswered == 0)
                {
                    if (private_CurrentQuestionButton.BackColor != _Variables.static_ExamRun_QuestionMarkedBackColor)
                    {
                        private_CurrentQuestionButton.SetLayout();
                    }
                }
                else
                {
                    if (private_CurrentQuestionButton.BackColor != _Variables.static_ExamRun_QuestionMarkedBackColor)
                    {
                        private_CurrentQuestionButton.BackColor = _Variables.static_ExamRun_QuestionAnsweredBackColor;
                        private_CurrentQuestionButton.ForeColor = _Variables.static_ExamRun_QuestionAnsweredForeColor;
                    }
                }
            }
        }

        //########################################################################################
        private void _RadioButton_CheckedChanged(object sender, EventArgs e)
        {
            clsAnswer _clsAnswer = (clsAnswer)((RadioButton)sender).Tag;

            if (!private_IsAnalyse)
            {
                if (((RadioButton)sender).Checked)
                {
                    _clsAnswer.AnswerSeleted();
                }
                else
                {
                    _clsAnswer.AnswerDeleted();
                }
            }

            // There is no zero count here, because a user cannot clear a radio group by clicking;
            // each change leaves one radio checked, so the button always gets the answered colors.
            if (!private_IsAnalyse)
            {
                if (private_CurrentQuestionButton.BackColor != _Variables.static_ExamRun_QuestionMarkedBackColor)
                {
                    private_CurrentQuestionButton.BackColor = _Variables.static_ExamRun_QuestionAnsweredBackColor;
                    private_CurrentQuestionButton.ForeColor = _Variables.static_ExamRun_QuestionAnsweredForeColor;
                }
            }
        }


    }
}
