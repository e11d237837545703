/*
 * Lets the user pick an exam from a combo box, shows its name, description, figures, pictures,
 * videos and helps, and opens the chosen exam in a run window. Load applies texts and layout and
 * starts the wait indicator, which Shown stops after hooking the static language and login events
 * and filling the combo box. A change of selection starts the wait indicator again and hands
 * LoadExam to clsThreading. LoadExam touches controls only through Invoke, stores the exam in
 * private_clsExam and stops the indicator. The left button reads that field, and the three group
 * box handlers restack the boxes when one opens or closes.
 */
using bradavel.layout.windows;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using bradavel.foundation;

namespace briraRo.windows.forms
{
    public partial class frmExamSelect : bradavel.windows.forms.foundation.frmStandard
    {
        /// <summary>
        /// Handlers are attached after InitializeComponent so that every control they touch already
        /// exists; the expanded-state handlers of the three boxes are wired here rather than in the
        /// designer code.
        /// </summary>
        public frmExamSelect()
        {
            InitializeComponent();
            this.ctlButton_Left.Click += ctlButton_Left_Click;
            this.ctlButton_Right.Click += ctlButton_Right_Click;
            this.UltraExpandableGroupBox_Pictures.ExpandedStateChanged += UltraExpandableGroupBox_Pictures_ExpandedStateChanged;
            this.UltraExpandableGroupBox_Videos.ExpandedStateChanged += UltraExpandableGroupBox_Videos_ExpandedStateChanged;
            this.UltraExpandableGroupBox_Helps.ExpandedStateChanged += UltraExpandableGroupBox_Helps_ExpandedStateChanged;
        }
        #region Variables
        /// <summary>
        /// Shared by SetTexts and LoadExam to look up texts by key and namespace.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        /// <summary>
        /// Holds the form title as it stands right after SetTexts has run in Load.
        /// </summary>
        private string private_OriginalFormText = "";
        #endregion

        #region Events

        private void frmExamSelect_Load(object sender, EventArgs e)
        {
            try{
                // SetTexts runs before the title is captured, so private_OriginalFormText gets the
                // translated title when input_WithSetTexts is true and the designer title
                // otherwise.
                if (this.input_WithSetTexts == true){SetTexts();}
                private_OriginalFormText = this.Text;
                // The wait indicator started here stays up until frmExamSelect_Shown calls
                // WaitStop, after the combo box has been filled.
                Cursor.Current = Cursors.WaitCursor; base.WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));
                // SetLayout disables the left button, so no exam can be started before one has
                // been loaded.
                SetLayout();
            }
            catch (Exception error){   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        private void frmExamSelect_Shown(object sender, EventArgs e)
        {
            try
            {//subscribe events after form is shown
                // The static language and login events are only hooked up at runtime, which keeps
                // the designer from subscribing. They are unsubscribed again when the form is
                // closing.
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {   //Language changed
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    //Context switched
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                // The combo box is filled only here, once the form is visible; the WaitStop below
                // closes the indicator opened in frmExamSelect_Load.
                Load_ctlComboEditor_Exams();


                base.WaitStop();Cursor.Current = Cursors.Default;
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }

        private void frmExamSelect_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    // A static event keeps a reference to the form through its handler, so
                    // removing both handlers here stops a closed form from being called or kept
                    // alive. Removing a new delegate works because delegates with the same target
                    // and method compare equal.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {//load exam
            try
            {
                // private_clsExam is set only inside LoadExam, so a click does nothing until an
                // exam has been loaded.
                if (this.private_clsExam != null)
                {
                    frmExamRun f = new frmExamRun();
                    f.ShowInTaskbar = false;
                    // The run window becomes a child of the same MDI parent and also gets that
                    // parent as input_Parent.
                    f.input_Parent = this.MdiParent;
                    f.MdiParent = this.MdiParent;
                    f.input_clsExam = this.private_clsExam;
                    // The title is the exam name followed by its category Vector in parentheses;
                    // an exam A in vector B gives "A (B)".
                    f.Text = this.private_clsExam.Exam +" ("+ this.private_clsExam.Category.Vector+ ")";
                    f.Show();
                    this.Close();
                }
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                // Cancel is set before Close so that a caller showing this form as a dialog reads
                // the close as a cancel.
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        #endregion

        #region Event handler
        /// <summary>
        /// Runs through the static LanguageChanged event subscribed in Shown; texts are reapplied
        /// only when the form was opened with input_WithSetTexts.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (this.input_WithSetTexts == true){SetTexts();   }
            }
            catch (Exception error)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        private void clsLogin_ContextSwitched()
        {
            try
            {

            }
            catch (Exception error)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        /// <summary>
        /// The boxes stack top to bottom as Pictures, Videos, Helps, and each 20-pixel step leaves
        /// room for a collapsed header, whose designer height is 19.
        /// </summary>
        private void UltraExpandableGroupBox_Pictures_ExpandedStateChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.UltraExpandableGroupBox_Pictures.Expanded == true)
                {
                    // The box takes 80 percent of the panel height.
                    this.UltraExpandableGroupBox_Pictures.Height = this.ctlPanel_Exam.Height * 80 / 100;
                    // With the designer panel height of 292 the box gets 292 * 80 / 100 = 233.
                    // With Pictures at top 3, Videos moves to 3 + 233 + 20 = 256 and Helps to 276.
                    // Multiplying before dividing keeps integer division from turning 80 / 100
                    // into 0.
                    this.UltraExpandableGroupBox_Videos.Top = this.UltraExpandableGroupBox_Pictures.Top + this.UltraExpandableGroupBox_Pictures.Height + 20;
                    this.UltraExpandableGroupBox_Helps.Top = this.UltraExpandableGroupBox_Pictures.Top + this.UltraExpandableGroupBox_Pictures.Height + 20 + 20;
                }
                else
                {
                    // When Pictures is collapsed only its header lies above, so Videos goes 20 and
                    // Helps 40 below its top, for example 23 and 43 with Pictures at top 3.
                    this.UltraExpandableGroupBox_Videos.Top = this.UltraExpandableGroupBox_Pictures.Top + 20;
                    this.UltraExpandableGroupBox_Helps.Top = this.UltraExpandableGroupBox_Pictures.Top + 20 + 20;
                }
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        /// <summary>
        /// Only Helps is moved here; the current top of Videos is taken as it stands.
        /// </summary>
        private void UltraExpandableGroupBox_Videos_ExpandedStateChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.UltraExpandableGroupBox_Videos.Expanded == true)
                {
                    this.UltraExpandableGroupBox_Videos.Height = this.ctlPanel_Exam.Height * 80 / 100;
                    // With Videos at top 28 and the 292 panel, Helps moves to 28 + 233 + 20 = 281.
                    this.UltraExpandableGroupBox_Helps.Top = this.UltraExpandableGroupBox_Videos.Top + this.UltraExpandableGroupBox_Videos.Height + 20;
                }
                else
                {
                    this.UltraExpandableGroupBox_Helps.Top = this.UltraExpandableGroupBox_Videos.Top + 20;
                }
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        /// <summary>
        /// Helps is the last box in the stack, so only its own height changes, and collapsing it
        /// moves nothing.
        /// </summary>
        private void UltraExpandableGroupBox_Helps_ExpandedStateChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.UltraExpandableGroupBox_Helps.Expanded == true)
                {
                    this.UltraExpandableGroupBox_Helps.Height = this.ctlPanel_Exam.Height * 80 / 100;
                }
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
    #endregion

        #region ComboEditor
        /// <summary>
        /// Written only inside LoadExam from the combo selection and read by the left button and by
        /// LoadExam; it stays null until the first exam has been created.
        /// </summary>
        briraRo.data.exam.clsExam private_clsExam;
        private void ctlComboEditor_Exams_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                // The WaitStop for this indicator is called at the end of LoadExam, not here.
                Cursor.Current = Cursors.WaitCursor; base.WaitStart("loading Exam");
                // LoadExam is handed to clsThreading rather than called directly, which is why it
                // reaches the controls only through Invoke.
                new bradavel.foundation.threading.clsThreading(false, 0, "LoadExam", LoadExam);
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        #endregion
        #region Methods

        /// <summary>
        /// Runs in Load before the combo box is filled. The left button starts disabled until
        /// LoadExam enables it, and all three boxes start collapsed.
        /// </summary>
        protected void SetLayout()
        {
            try 
            {
                this.ctlButton_Left.Visible = true;
                this.ctlButton_Left.Enabled = false;
                this.ctlButton_Right.Visible = true;
                this.ctlComboEditor_Exams.SetLayout();
                this.ctlPanel_Exam.SetLayout();
                this.ctlLabel_Infos.SetLayout();
                this.ctlLabel_Description.SetLayout();
                this.ctlLabel_Exam.SetLayout();
                this.UltraExpandableGroupBox_Pictures.HeaderAppearance.ForeColor = Color.White;
                this.UltraExpandableGroupBox_Pictures.Expanded = false;
                this.UltraExpandableGroupBox_Videos.HeaderAppearance.ForeColor = Color.White;
                this.UltraExpandableGroupBox_Videos.Expanded = false;
                this.UltraExpandableGroupBox_Helps.HeaderAppearance.ForeColor = Color.White;
                this.UltraExpandableGroupBox_Helps.Expanded = false;
            }
            catch (Exception error){
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }

        /// <summary>
        /// Runs from Load and on each language change when input_WithSetTexts is true, and it is
        /// public so callers outside the form can run it too.
        /// </summary>
        public void SetTexts()
        {
            try
            {
                this.ctlButton_Left.Text = private_clsLanguages.GetText("global.Start", bradavel.foundation._Variables.static_LanguageNamespace, "Start");
                this.ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
                // The window title and Helps texts come from the briraRo language namespace. The
                // other texts come from the shared bradavel namespace.
                this.Text = private_clsLanguages.GetText("frmExamSelect.Text", briraRo.foundation._Variables.static_LanguageNamespace, "Select exam");
                this.UltraExpandableGroupBox_Pictures.Text = private_clsLanguages.GetText("global.Pictures", bradavel.foundation._Variables.static_LanguageNamespace, "Pictures");
                this.UltraExpandableGroupBox_Videos.Text = private_clsLanguages.GetText("global.Videos", bradavel.foundation._Variables.static_LanguageNamespace, "Videos");
                this.UltraExpandableGroupBox_Helps.Text = private_clsLanguages.GetText("ToolStripMenuItem_ExamHelps.Text", briraRo.foundation._Variables.static_LanguageNamespace, "Helps");
            }
            catch (Exception error){
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }

        /// <summary>
        /// Every read and write of a control goes through Invoke, which runs the delegate on the
        /// thread that owns the form's handle and waits for it to finish.
        /// </summary>
        private void LoadExam()
        {
            try
            {
                //create instance in the form thread
                this.Invoke(new MethodInvoker(delegate()
                {
                    // DataValue holds the ExamID set as ValueMember in Load_ctlComboEditor_Exams.
                    // A value that is not an integer makes Convert.ToInt32 throw, which ends in
                    // the catch below. With no selected item the field keeps the exam it already
                    // held.
                    if (this.ctlComboEditor_Exams.SelectedItem != null) { private_clsExam = new briraRo.data.exam.clsExam(briraRo.foundation._Variables.static_clsData, Convert.ToInt32(this.ctlComboEditor_Exams.SelectedItem.DataValue.ToString())); }
                }));

                // This check can run outside Invoke because the first Invoke has already returned,
                // so the field is written by then.
                if (private_clsExam != null)
                {
                    this.Invoke(new MethodInvoker(delegate()
                    {
                        //update textboxes in the form thread
                        this.ctlButton_Left.Enabled = true;
                        this.ctlLabel_Exam.Text = private_clsExam.Exam;
                        this.ctlLabel_Description.Text = private_clsExam.Description;
                        // The info label gets three lines; with a cost of 5, a pass count of 8 and
                        // a time of 30 it reads "Credits: 5", "Count answers to pass: 8",
                        // "Estimated time: 30", each ending in a newline.
                        string text = private_clsLanguages.GetText("global.Credits", briraRo.foundation._Variables.static_LanguageNamespace, "Credits") + ": " + private_clsExam.CreditCost.ToString() + System.Environment.NewLine;
                        text = text + private_clsLanguages.GetText("table.Exams.column.CountAnswersToPass", briraRo.foundation._Variables.static_LanguageNamespace, "Count answers to pass") + ": " + private_clsExam.CountAnswersToPass.ToString() + System.Environment.NewLine;
                        text = text + private_clsLanguages.GetText("table.Exams.column.EstimatedTime", briraRo.foundation._Variables.static_LanguageNamespace, "Estimated time") + ": " + private_clsExam.EstimatedTime.ToString() + System.Environment.NewLine;
                        this.ctlLabel_Infos.Text = text;

                        //load preview images
                        FlowLayoutPanel_Pictures.Load(private_clsExam, this);

                        //load preview videos
                        FlowLayoutPanel_Videos.Load(private_clsExam, this);

                        //load helps
                        FlowLayoutPanel_Helps.Load(private_clsExam, this);

                        //expand groupbox
                        if (FlowLayoutPanel_Pictures.Controls.Count > 0)
                        {
                            // Pictures is opened only when its panel holds controls after Load, so
                            // an exam without pictures keeps the box collapsed.
                            this.UltraExpandableGroupBox_Pictures.Expanded = true;
                        }
                    }));
                }
                else {
                    // Reached only while no exam has been created: the left button stays disabled,
                    // and the labels and the picture and video panels are emptied.
                    this.Invoke(new MethodInvoker(delegate()
                    {
                        //update textboxes in the form thread
                        this.ctlButton_Left.Enabled = false;
                        this.ctlLabel_Exam.Text = "";
                        this.ctlLabel_Description.Text = "";
                        this.ctlLabel_Infos.Text = "";

                        this.FlowLayoutPanel_Pictures.Controls.Clear();
                        this.FlowLayoutPanel_Videos.Controls.Clear();
                    }));
                }

                this.Invoke(new MethodInvoker(delegate()
                {
                    // Closes the wait indicator opened in ctlComboEditor_Exams_ValueChanged, on
                    // the form thread.
                    base.WaitStop(); Cursor.Current = Cursors.Default;
                }));
            }
            catch (Exception error)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        /// <summary>
        /// Called once, from frmExamSelect_Shown.
        /// </summary>
        private void Load_ctlComboEditor_Exams()
        {
            try
            {
                //no DataSourceLayout, because this is a relationship table
                ctlComboEditor_Exams.DataSource = new briraRo.data.category.clsCategories(briraRo.foundation._Variables.static_clsData).GetCategoriesExamsList(bradavel.users.data._Variables.current_clsUser);
                // The list comes from GetCategoriesExamsList for the current user. ExamID is the
                // value LoadExam converts to an integer to create the exam, and CategoryExamVector
                // is the text shown for each entry.
                ctlComboEditor_Exams.ValueMember = "ExamID";
                ctlComboEditor_Exams.DisplayMember = "CategoryExamVector";
            }
            catch (Exception error)
            {   //show error
                bradavel.windows.messaging.clsMessaging.ShowError(error, this);
            }
        }
        #endregion



    }
}
