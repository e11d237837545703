/*
 * Lists the help texts of an exam, question or answer as fixed-height labels, each carrying its
 * help object in Tag. Double-clicking a label opens frmHelp modally in SHOW mode with that help's
 * ID and text, the foreign-key attribute that fits the parent type, and the parent form. The
 * parent type name saved by Load is reused by the handler, so Load must run before any label can
 * be double-clicked; other parent types leave the panel empty.
 */
using briraRo.data.answer;
using briraRo.data.exam;
using briraRo.data.help;
using briraRo.data.question;
using briraRo.windows.forms;
using bradavel.foundation;
using bradavel.languages.foundation;
using System;
using System.Windows.Forms;

namespace briraRo.windows.controls
{
    public class ctlFlowLayoutPanel_Helps : FlowLayoutPanel
    {
        private Form private_ParentForm = null;
        private clsLanguages private_clsLanguages = new clsLanguages();
        private string private_ParentClassType = "";


        //########################################################################################


        public void Load(object _ParentClass, Form _ParentForm)
        {
            private_ParentForm = _ParentForm;
            // The full type name is kept because the double-click handler chooses the help foreign
            // key from it later.
            private_ParentClassType = _ParentClass.GetType().FullName;

            // The old labels are removed so a new parent's helps replace the previous list.
            Controls.Clear();

            clsHelp _clsHelp = null;
            Label _Label = null;

            if (private_ParentClassType == "briraRo.data.exam.clsExam")
            {
                foreach (clsHelp _Help in ((clsExam)_ParentClass).Helps)
                {
                    _clsHelp = _Help;

                    _Label = new Label();
                    _Label.Text = _clsHelp.Help;
                    _Label.Tag = _clsHelp;
                    // With AutoSize off each label stays 50 pixels high, so text that needs more
                    // room is cut off.
                    _Label.AutoSize = false;
                    _Label.Height = 50;
                    _Label.DoubleClick += _Label_DoubleClick;
                    Controls.Add(_Label);
                }
            }

            if (private_ParentClassType == "briraRo.data.question.clsQuestion")
            {
                foreach (clsHelp _Help in ((clsQuestion)_ParentClass).Helps)
                {
                    _clsHelp = _Help;

                    _Label = new Label();
                    _Label.Text = _clsHelp.Help;
                    _Label.Tag = _clsHelp;
                    _Label.AutoSize = false;
                    _Label.Height = 50;
                    _Label.DoubleClick += _Label_DoubleClick;
                    Controls.Add(_Label);
                }
            }

            if (private_ParentClassType == "briraRo.data.answer.clsAnswer")
            {
                foreach (clsHelp _Help in ((clsAnswer)_ParentClass).Helps)
                {
                    _clsHelp = _Help;

                    _Label = new Label();
                    _Label.Text = _clsHelp.Help;
                    _Label.Tag = _clsHelp;
                    _Label.AutoSize = false;
                    _Label.Height = 50;
                    _Label.DoubleClick += _Label_DoubleClick;
                    Controls.Add(_Label);
                }
            }
        }

        //########################################################################################
        private void _Label_DoubleClick(object sender, EventArgs e)
        {
            frmHelp _frmHelp = new frmHelp();
            _frmHelp.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            _frmHelp.ShowInTaskbar = false;
            _frmHelp.input_Parent = private_ParentForm;
            _frmHelp.input_DoCenterForm = true;
            _frmHelp.input_ActionType = "SHOW";


            // Exactly one of these branches matches each of the three parent types Load accepts;
            // each sets the help table's foreign-key column for that parent.
            if (private_ParentClassType == "briraRo.data.exam.clsExam")
            {
                _frmHelp.input_HelpFKAttribute = data._Variables.static_attribute_Help_FK_Exam;
            }
            if (private_ParentClassType == "briraRo.data.question.clsQuestion")
            {
                _frmHelp.input_HelpFKAttribute = data._Variables.static_attribute_Help_FK_Question;
            }
            if (private_ParentClassType == "briraRo.data.answer.clsAnswer")
            {
                _frmHelp.input_HelpFKAttribute = data._Variables.static_attribute_Help_FK_Answer;
            }

            // The ID and text are read back from the help object stored in the clicked label's
            // Tag.
            _frmHelp.input_HelpID = ((clsHelp)((Label)sender).Tag).ID;

            _frmHelp.input_Help = ((clsHelp)((Label)sender).Tag).Help;

            _frmHelp.Text = private_clsLanguages.GetText("global.Show", bradavel.foundation._Variables.static_LanguageNamespace, "Show");

            // ShowDialog blocks until the help window is closed.
            _frmHelp.ShowDialog();
        }
    }

}
