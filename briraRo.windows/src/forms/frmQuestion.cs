/*
 * Shows a dialog where one question's attributes are edited in a single attribute grid, then added
 * to an exam or updated. The caller sets the input fields and shows the form. Load sets the
 * captions and starts a wait indicator. Shown hooks the static language and login events, then
 * configures and loads the grid. The left button checks mandatory fields, rejects duplicate
 * question text, saves the grid and links the question to input_ExamID, then closes with OK. Both
 * helper classes and the grid share the static data object from briraRo.foundation._Variables.
 */
using System;
using System.Windows.Forms;

namespace briraRo.windows.forms
{
  /// <summary>
  /// The class is not partial, so ctlButton_Left, ctlButton_Right, WaitStart, WaitStop and
  /// input_WithSetTexts come from the base form.
  /// </summary>
  public class frmQuestion :
    bradavel.windows.forms.foundation.frmStandard
  {
    #region [ Variables ]
    #region [ Controls ]

    /// <summary>
    /// Created in InitializeComponent and anchored on all four sides, so it grows and shrinks with
    /// the form.
    /// </summary>
    private bradavel.windows.controls.grids.ctlGridAttributesOffline ctlGridAttributesOffline_Question;

    #endregion

    #region [ Classes ]

    /// <summary>
    /// Each GetText call passes a key, a language namespace and a fallback text.
    /// </summary>
    private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
    private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

    #endregion

    #region [ Other ]

    private string private_OriginalFormText = "";
    /// <summary>
    /// Supplies the grid's hidden columns and column texts in
    /// Load_ctlGridAttributesOffline_Question.
    /// </summary>
    private windows.question.clsQuestions private_windows_clsQuestions = new briraRo.windows.question.clsQuestions( briraRo.foundation._Variables.static_clsData ); 
    /// <summary>
    /// Runs the duplicate-text check (Exists) and the exam link (AssignToExam) for the left button.
    /// </summary>
    private data.question.clsQuestions private_data_clsQuestions = new briraRo.data.question.clsQuestions( briraRo.foundation._Variables.static_clsData );

    #endregion

    #region [ Inputs ]

    /// <summary>
    /// Controls both the save path and the caption of the left button. SetTexts shows "Update" for
    /// any value other than "ADD".
    /// </summary>
    public string input_ActionType = "ADD";
    /// <summary>
    /// The exam the question is linked to on both the ADD path and the UPDATE path. It is never
    /// checked here, so a caller that leaves it at 0 passes 0 to AssignToExam.
    /// </summary>
    public int input_ExamID = 0;
    /// <summary>
    /// Passed to the grid as input_ID in Shown, so it must be set before the form is shown.
    /// </summary>
    public int input_QuestionID = 0;
    /// <summary>
    /// Read only on the UPDATE path, where it is compared with the grid's current question text.
    /// </summary>
    public string input_Question = "";

    #endregion

    #endregion

    #region [ Construction ]

    /// <summary>
    /// The base-class buttons are wired here in code, while Load, Shown and FormClosing are wired
    /// in InitializeComponent.
    /// </summary>
    public frmQuestion()
    {
      InitializeComponent();

      ctlButton_Left.Click += new EventHandler( ctlButton_Left_Click );
      ctlButton_Right.Click += new EventHandler( ctlButton_Right_Click );
    }

    #endregion

    #region [ Events ]

    private void frmQuestion_Load( object sender, EventArgs e )
    {
      try
      {
        // SetTexts reads input_ActionType, so the caller must set it before the form loads.
        if ( input_WithSetTexts ) SetTexts();

        private_OriginalFormText = Text;

        Cursor.Current = Cursors.WaitCursor;
        // The wait indicator started here is stopped in frmQuestion_Shown.
        // Load_ctlGridAttributesOffline_Question catches its own errors, so WaitStop is still
        // reached when the grid fails to load.
        WaitStart( private_clsLanguages.GetText( "global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting" ) );

        SetLayout();
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    /// <summary>
    /// Runs after the form is first displayed, so the grid loads while the wait indicator started
    /// in Load is visible.
    /// </summary>
    private void frmQuestion_Shown( object sender, EventArgs e )
    {
      try
      {
        // The static language and login events are hooked only at runtime, not in the designer.
        if ( bradavel.windows._Variables.static_IsRuntime )
        {
          // Static events keep a reference to this form until the handlers are removed in
          // frmQuestion_FormClosing.
          bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler( clsLanguages_LanguageChanged );
          bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler( clsLogin_ContextSwitched );
        }

        Load_ctlGridAttributesOffline_Question();

        WaitStop();
        Cursor.Current = Cursors.Default;
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    /// <summary>
    /// Removing with a new delegate instance works because delegates compare equal when they have
    /// the same target and method.
    /// </summary>
    private void frmQuestion_FormClosing( object sender, FormClosingEventArgs e )
    {
      try
      {
        if ( bradavel.windows._Variables.static_IsRuntime )
        {
          bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler( clsLanguages_LanguageChanged );
          bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler( clsLogin_ContextSwitched );
        }
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    #region [ Buttons ] 

    /// <summary>
    /// Every exit before DialogResult is set leaves the dialog open. That covers a failed mandatory
    /// check, a duplicate text, an unhandled action type and any exception.
    /// </summary>
    private void ctlButton_Left_Click( object sender, EventArgs e )
    {
      try
      {
        // Only the exact, case-sensitive values "ADD" and "UPDATE" are handled. Any other action
        // type makes this button do nothing: nothing is saved and the dialog stays open.
        if ( input_ActionType == "ADD" )
        {
          // When CheckMandatorys returns false, the method returns before anything is saved.
          if ( !ctlGridAttributesOffline_Question.CheckMandatorys( true ) ) return;
          // The duplicate check runs before Save, so a question text already in use stops the add
          // with nothing written.
          if ( private_data_clsQuestions.Exists( ctlGridAttributesOffline_Question.GetValue( data._Variables.static_attribute_Questions_Question ).ToString() ) )
          {
            MessageBox.Show( private_clsLanguages.GetText( "frmQuestion.Question.Exists", briraRo.foundation._Variables.static_LanguageNamespace, "Question already exists" ), bradavel.foundation._Variables.static_Name );
            return;
          }
          
          // The grid row is written first, and AssignToExam is called afterwards with the same
          // text read back from the grid.
          ctlGridAttributesOffline_Question.Save();
          // The new question is linked by its text, not an ID. The Exists check above ensured this
          // text was not in use before the save.
          private_data_clsQuestions.AssignToExam( ctlGridAttributesOffline_Question.GetValue( data._Variables.static_attribute_Questions_Question ).ToString(), input_ExamID );

          // OK is set only after both Save and AssignToExam return. An exception from either goes
          // to the catch, which leaves the dialog open.
          DialogResult = DialogResult.OK;
          Close();
        }

        // This is a separate if, not an else. After ADD succeeds, this test also runs but fails
        // because input_ActionType is still "ADD".
        if ( input_ActionType == "UPDATE" )
        {
          // Example: input_Question "A" and grid text "A" skip Exists. Grid text "B" calls
          // Exists("B"), and a match stops the update.
          if ( !ctlGridAttributesOffline_Question.CheckMandatorys( true ) ) return;
        
          // The duplicate check runs only when the text was changed. Otherwise the question's own
          // stored text would match itself. For this to work, input_Question must hold the text as
          // it was loaded.
          if ( input_Question != ctlGridAttributesOffline_Question.GetValue( data._Variables.static_attribute_Questions_Question ).ToString() )
          {
            if ( private_data_clsQuestions.Exists( ctlGridAttributesOffline_Question.GetValue( data._Variables.static_attribute_Questions_Question ).ToString() ) )
            {
              MessageBox.Show( private_clsLanguages.GetText( "frmQuestion.Question.Exists", briraRo.foundation._Variables.static_LanguageNamespace, "Question already exists" ), bradavel.foundation._Variables.static_Name );
              return;
            }
          }

          ctlGridAttributesOffline_Question.Save();
          // Unlike ADD, the link here uses the known input_QuestionID.
          private_data_clsQuestions.AssignToExam( input_QuestionID, input_ExamID );

          DialogResult = DialogResult.OK;
          Close();
        }
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    /// <summary>
    /// No validation or save runs on this path.
    /// </summary>
    private void ctlButton_Right_Click( object sender, EventArgs e )
    {
      try
      {
        // Cancel closes the dialog without writing anything.
        DialogResult = DialogResult.Cancel;
        Close();
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    #endregion

    #endregion

    #region [ Functions ]

    #region [ On class events ]

    /// <summary>
    /// Keeps the button captions in step when the application language changes while the dialog is
    /// open.
    /// </summary>
    protected void clsLanguages_LanguageChanged()
    {
      try
      {
        if ( input_WithSetTexts ) SetTexts();
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    private void clsLogin_ContextSwitched()
    {
      try
      {

      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    #endregion

    #region [ Method ] 

    /// <summary>
    /// Called from Load so both base-class buttons are visible whatever the base form's defaults
    /// are.
    /// </summary>
    protected void SetLayout()
    {
      try
      {
        ctlButton_Left.Visible = true;
        ctlButton_Right.Visible = true;
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    /// <summary>
    /// Public, so a caller can refresh the captions after changing input_ActionType. Example: "ADD"
    /// gives Create, and "UPDATE" gives Update.
    /// </summary>
    public void SetTexts()
    {
      try
      {
        if ( input_ActionType == "ADD" ) ctlButton_Left.Text = private_clsLanguages.GetText( "global.Create", bradavel.foundation._Variables.static_LanguageNamespace, "Create" );
        else ctlButton_Left.Text = private_clsLanguages.GetText( "global.Update", bradavel.foundation._Variables.static_LanguageNamespace, "Update" );
        ctlButton_Right.Text = private_clsLanguages.GetText( "global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel" );
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    /// <summary>
    /// Every failure in here is shown through ShowError and swallowed, so frmQuestion_Shown still
    /// goes on to WaitStop.
    /// </summary>
    private void Load_ctlGridAttributesOffline_Question()
    {
      try
      {
        // The grid is unbound first, so Load starts from an empty grid and not from a previous
        // source.
        ctlGridAttributesOffline_Question.DataSource = null;
        ctlGridAttributesOffline_Question.input_clsData = briraRo.foundation._Variables.static_clsData;
        // On ADD the default input_QuestionID of 0 is passed, unless the caller set another value.
        ctlGridAttributesOffline_Question.input_ID = input_QuestionID;
        // Tells the grid which attribute of the Questions table holds the row ID matched against
        // input_ID.
        ctlGridAttributesOffline_Question.input_Attribute_ID = data._Variables.static_attribute_Questions_ID;
        ctlGridAttributesOffline_Question.input_RowHeight = 30;
        ctlGridAttributesOffline_Question.input_Database = data._Variables.static_Database;
        ctlGridAttributesOffline_Question.input_Schema = data._Variables.static_schema_exam;
        ctlGridAttributesOffline_Question.input_Table = data._Variables.static_table_Questions;
        // Hidden columns and header texts come from the windows clsQuestions helper. Defaults,
        // templates and value lists are cleared to null.
        ctlGridAttributesOffline_Question.input_ColumnsHidden = private_windows_clsQuestions.GetGridColumnsHidden();
        ctlGridAttributesOffline_Question.input_ColumnsDefaultValues = null;
        ctlGridAttributesOffline_Question.input_ColumnsTemplates = null;
        ctlGridAttributesOffline_Question.input_ColumnsValueLists = null;
        ctlGridAttributesOffline_Question.input_ColumnsTexts = private_windows_clsQuestions.GetGridColumnsTexts();

        // All inputs above must be assigned before Load reads them.
        ctlGridAttributesOffline_Question.Load();
        // Runs after Load, so the layout is applied to the grid as loaded.
        ctlGridAttributesOffline_Question.SetLayout();
      }
      catch ( Exception ex )
      {
        bradavel.windows.messaging.clsMessaging.ShowError( ex, this );
      }
    }

    #endregion

    #endregion

    #region [ Windows Form Designer generated code ]

    /// <summary>
    /// Designer container released in Dispose. It stays null unless components are added to it.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// Disposes the designer container only on an explicit dispose, then always defers to the base
    /// form.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if ( disposing && ( components != null ) )
      {
        components.Dispose();
      }
      base.Dispose( disposing );
    }

    /// <summary>
    /// Designer-built layout: twelve Infragistics appearance objects style the grid. The grid is
    /// added and moved to child index 0, so it sits at the front of the z-order. The Load, Shown
    /// and FormClosing handlers are wired here.
    /// </summary>
    private void InitializeComponent()
    {
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			this.ctlGridAttributesOffline_Question = new bradavel.windows.controls.grids.ctlGridAttributesOffline();
			((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_Question)).BeginInit();
			this.SuspendLayout();
			// 
			// ctlGridAttributesOffline_Question
			// 
			this.ctlGridAttributesOffline_Question.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			appearance1.BackColor = System.Drawing.SystemColors.Window;
			appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Appearance = appearance1;
			this.ctlGridAttributesOffline_Question.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridAttributesOffline_Question.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance2.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridAttributesOffline_Question.DisplayLayout.GroupByBox.Appearance = appearance2;
			appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridAttributesOffline_Question.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
			this.ctlGridAttributesOffline_Question.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance4.BackColor2 = System.Drawing.SystemColors.Control;
			appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridAttributesOffline_Question.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
			this.ctlGridAttributesOffline_Question.DisplayLayout.MaxColScrollRegions = 1;
			this.ctlGridAttributesOffline_Question.DisplayLayout.MaxRowScrollRegions = 1;
			appearance5.BackColor = System.Drawing.SystemColors.Window;
			appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.ActiveCellAppearance = appearance5;
			appearance6.BackColor = System.Drawing.SystemColors.Highlight;
			appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.ActiveRowAppearance = appearance6;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance7.BackColor = System.Drawing.SystemColors.Window;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.CardAreaAppearance = appearance7;
			appearance8.BorderColor = System.Drawing.Color.Silver;
			appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.CellAppearance = appearance8;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.CellPadding = 0;
			appearance9.BackColor = System.Drawing.SystemColors.Control;
			appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance9.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.GroupByRowAppearance = appearance9;
			appearance10.TextHAlignAsString = "Left";
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.HeaderAppearance = appearance10;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance11.BackColor = System.Drawing.SystemColors.Window;
			appearance11.BorderColor = System.Drawing.Color.Silver;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.RowAppearance = appearance11;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
			this.ctlGridAttributesOffline_Question.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
			this.ctlGridAttributesOffline_Question.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.ctlGridAttributesOffline_Question.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.ctlGridAttributesOffline_Question.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			this.ctlGridAttributesOffline_Question.Location = new System.Drawing.Point(3, 6);
			this.ctlGridAttributesOffline_Question.Name = "ctlGridAttributesOffline_Question";
			this.ctlGridAttributesOffline_Question.Size = new System.Drawing.Size(427, 246);
			this.ctlGridAttributesOffline_Question.TabIndex = 3;
			// 
			// frmQuestion
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(433, 285);
			this.Controls.Add(this.ctlGridAttributesOffline_Question);
			this.Name = "frmQuestion";
			this.Text = "frmQuestion";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmQuestion_FormClosing);
			this.Load += new System.EventHandler(this.frmQuestion_Load);
			this.Shown += new System.EventHandler(this.frmQuestion_Shown);
			this.Controls.SetChildIndex(this.ctlGridAttributesOffline_Question, 0);
			((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_Question)).EndInit();
			this.ResumeLayout(false);

    }

    #endregion
  }
}
