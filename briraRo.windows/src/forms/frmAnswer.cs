/*
 * Dialog for creating or updating one answer record through an attribute grid. The caller sets the
 * input_ fields before showing it. Load applies the captions and starts a wait indicator. Shown
 * subscribes to the language and login events, loads the grid, and then stops the wait.
 * FormClosing unsubscribes again. The left button checks mandatory fields, saves the grid and
 * closes with OK, while the right button closes with Cancel.
 */
using System;
using System.Windows.Forms;
using bradavel.foundation;
using bradavel.windows.forms.foundation;
using bradavel.languages.foundation;
using bradavel.layout.windows;
using bradavel.users.windows.login;
using bradavel.windows.messaging;
using bradavel.windows.controls.grids.collections;

namespace briraRo.windows.forms
{
	public partial class frmAnswer : frmStandard
	{
		clsLanguages private_clsLanguages = new clsLanguages();
		private clsLayout private_clsLayout = new clsLayout();

		/// <summary>
		/// Captured in Load right after SetTexts has run.
		/// </summary>
		private string private_OriginalFormText = "";

		briraRo.windows.answer.clsAnswers private_windows_clsAnswers = new briraRo.windows.answer.clsAnswers(briraRo.foundation._Variables.static_clsData);
		briraRo.data.answer.clsAnswers private_data_clsAnswers = new briraRo.data.answer.clsAnswers(briraRo.foundation._Variables.static_clsData);

		/// <summary>
		/// Must be set before the form is shown. Only "ADD" and "UPDATE" make the left button save.
		/// Any other value leaves it doing nothing, although its caption reads Update.
		/// </summary>
		public string input_ActionType = "ADD";
		public int input_QuestionID = 0;
		public int input_AnswerID = 0;
		public string input_Answer = "";

		public frmAnswer()
		{
			InitializeComponent();

			ctlButton_Left.Click += ctlButton_Left_Click;
			ctlButton_Right.Click += ctlButton_Right_Click;
		}

		private void frmAnswer_Load(object sender, EventArgs e)
		{
			try
			{
				if (input_WithSetTexts)
				{
					SetTexts();
				}

				// The wait cursor and wait message started here stay up until the end of
				// frmAnswer_Shown.
				private_OriginalFormText = this.Text;

				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
				WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

				SetLayout();
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		private void frmAnswer_Shown(object sender, EventArgs e)
		{
			try
			{
				// The handlers are only attached at runtime, so the designer never subscribes to
				// static events. They are detached in FormClosing.
				if (bradavel.windows._Variables.static_IsRuntime)
				{
					clsLanguages.LanguageChanged += clsLanguages_LanguageChanged;
					clsLogin.ContextSwitched += clsLogin_ContextSwitched;
				}

				// This method catches its own exceptions, so WaitStop below still runs even when
				// the grid fails to load.
				Load_ctlGridAttributesOffline_Answer();
				
				WaitStop();
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		private void frmAnswer_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			try
			{
				// Removing a handler that was never attached leaves the event unchanged, so this
				// also works when the runtime check in Shown skipped the subscription.
				clsLanguages.LanguageChanged -= clsLanguages_LanguageChanged;
				clsLogin.ContextSwitched -= clsLogin_ContextSwitched;
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		private void ctlButton_Left_Click(object sender, EventArgs e)
		{
			try
			{
				if (input_ActionType == "ADD")
				{
					// When a mandatory field is empty, returning here keeps the dialog open with
					// no save.
					if (!ctlGridAttributesOffline_Answer.CheckMandatorys(true))
					{
						return;
					}

					ctlGridAttributesOffline_Answer.Save();
					this.DialogResult = DialogResult.OK;
					this.Close();
				}

				// After the ADD branch closes the form, input_ActionType is unchanged, so this
				// branch does not run a second save.
				if (input_ActionType == "UPDATE")
				{
					if (!ctlGridAttributesOffline_Answer.CheckMandatorys(true))
					{
						return;
					}

					ctlGridAttributesOffline_Answer.Save();
					this.DialogResult = DialogResult.OK;
					this.Close();
				}
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		private void ctlButton_Right_Click(object sender, EventArgs e)
		{
			try
			{
				this.DialogResult = DialogResult.Cancel;
				this.Close();
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		/// <summary>
		/// Re-applies the button captions whenever the language changes while the form is open.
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
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		private void clsLogin_ContextSwitched()
		{
			try
			{
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		protected void SetLayout()
		{
			try
			{
				ctlButton_Left.Visible = true;
				ctlButton_Right.Visible = true;
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}

		public void SetTexts()
		{
			try
			{
				// Any action type other than "ADD" gets the Update caption.
				if (input_ActionType == "ADD")
				{
					ctlButton_Left.Text = private_clsLanguages.GetText("global.Create", bradavel.foundation._Variables.static_LanguageNamespace, "Create");
				}
				else
				{
					ctlButton_Left.Text = private_clsLanguages.GetText("global.Update", bradavel.foundation._Variables.static_LanguageNamespace, "Update");
				}

				ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
			}
			catch (Exception ex)
			{
				clsMessaging.ShowError(ex, this);
			}
		}
		
		private void Load_ctlGridAttributesOffline_Answer()
		{
			try
			{
				// Clears the previous binding before the grid is reconfigured.
				ctlGridAttributesOffline_Answer.DataSource = null;

				ctlGridAttributesOffline_Answer.input_clsData = briraRo.foundation._Variables.static_clsData;

				ctlGridAttributesOffline_Answer.input_ID = input_AnswerID;
				ctlGridAttributesOffline_Answer.input_Attribute_ID = briraRo.data._Variables.static_attribute_Answers_ID;
				ctlGridAttributesOffline_Answer.input_RowHeight = 30;
				ctlGridAttributesOffline_Answer.input_Database = briraRo.data._Variables.static_Database;
				ctlGridAttributesOffline_Answer.input_Schema = briraRo.data._Variables.static_schema_exam;
				ctlGridAttributesOffline_Answer.input_Table = briraRo.data._Variables.static_table_Answers;
				ctlGridAttributesOffline_Answer.input_ColumnsHidden = private_windows_clsAnswers.GetGridColumnsHidden();
				// The question ID is passed so the answers helper can fill default values for the
				// answer row.
				ctlGridAttributesOffline_Answer.input_ColumnsDefaultValues = private_windows_clsAnswers.GetGridColumnsDefaultValues(input_QuestionID);
				ctlGridAttributesOffline_Answer.input_ColumnsTemplates = null;
				ctlGridAttributesOffline_Answer.input_ColumnsValueLists = private_windows_clsAnswers.GetGridColumnsValueLists();
				ctlGridAttributesOffline_Answer.input_ColumnsTexts = private_windows_clsAnswers.GetGridColumnsTexts();

				// Every input_ setting is assigned before Load, and SetLayout runs after it.
				ctlGridAttributesOffline_Answer.Load();

				ctlGridAttributesOffline_Answer.SetLayout();
			}
			catch (Exception ex)
			{
				bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
			}
		}
	}
}
