/*
 * Shows a list of ID/text pairs in a grid and lets the user pick one row by double-click or Enter,
 * or back out with Escape. The caller fills input_List and input_Description before ShowDialog.
 * Load binds the list through a DataTable and then applies layout, and Shown selects the first
 * row. A pick copies the row's ID and text into return_ID and return_Text and closes with
 * DialogResult OK. Escape closes with Cancel and leaves both at 0 and "". The designer hides the
 * control box, so the keyboard and mouse handlers are the way out.
 */
using System;
using System.Data;

using System.Windows.Forms;

using bradavel.windows.forms.foundation;

using bradavel.foundation;
using bradavel.windows.messaging;

using bradavel.languages.foundation;
using bradavel.layout.windows;



namespace bradavel.windows.forms
{

    public partial class frmListSelector : frmBase
    {


        /// <summary>
        /// Each entry needs at least two elements: [0] must parse as an Int32 and [1] is the shown
        /// text. For example, {"7", "Red"} becomes a row with ID 7 and text "Red". Any further
        /// elements are ignored.
        /// </summary>
        public System.Collections.Generic.List<string[]> input_List = new System.Collections.Generic.List<string[]>();
        public string input_Description = "";

        /// <summary>
        /// A value of 0 and "" is also what a cancelled or failed selection leaves, so read these
        /// only after DialogResult OK.
        /// </summary>
        public int return_ID = 0;
        public string return_Text = "";


        clsLanguages privateLanguages = new clsLanguages();
        clsLayout privateLayout = new clsLayout();


        public frmListSelector()
        {

            InitializeComponent();

        }


        private void frmListSelector_Load(object sender, EventArgs e)
        {

            try
            {
                // Set title
                this.Text = input_Description;

                // Assign data to DataGridView
                DataTable privateDataTable = new DataTable();
                // Typing the ID column as Int32 means each ID is converted once, here. A
                // non-numeric or missing element throws, the catch reports it, and the grid stays
                // empty because DataSource is never assigned.
                privateDataTable.Columns.Add("ID", typeof(Int32));
                privateDataTable.Columns.Add("Text");
                foreach (string[] mStringArray in input_List)
                {
                    privateDataTable.Rows.Add(new object[] { Convert.ToInt32(mStringArray[0]), mStringArray[1] });
                }

                // Binding happens before SetLayout runs, so SetLayout's per-row colouring loop
                // finds the rows it needs.
                dataGridView_List.DataSource = privateDataTable;
                // Column 0 carries the ID and stays hidden. The text column is sized from the form
                // width, e.g. a 300-pixel-wide form gives it 290 pixels.
                dataGridView_List.Columns[0].Visible = false;
                dataGridView_List.Columns[1].Width = Width - 10;


                // Set screen layout
                SetLayout();

                // Load language files
                privateLanguages.LoadLanguageFiles(false);

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void frmListSelector_Shown(object sender, EventArgs e)
        {

            // Set focus
            try
            {
                // With an empty list nothing is selected, so Enter and double-click do nothing and
                // only Escape closes the form.
                if (dataGridView_List.Rows.Count != 0)
                {
                    dataGridView_List.Select();
                    dataGridView_List.Rows[0].Selected = true;
                }

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void frmListSelector_FormClosing(object sender, FormClosingEventArgs e)
        {

            try
            {
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void frmListSelector_KeyDown(object sender, KeyEventArgs e)
        {

            try
            {
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void frmListSelector_KeyPress(object sender, KeyPressEventArgs e)
        {

            try
            {
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }



        #region Events


        /// <summary>
        /// The handler acts only when exactly two cells are selected. It reads cell 0 as the ID and
        /// cell 1 as the text. Any other count ignores the click and the form stays open.
        /// </summary>
        private void dataGridView_List_DoubleClick(object sender, EventArgs e)
        {

            try
            {
                // Handle the double click
                if (dataGridView_List.SelectedCells.Count == 2)
                {
                    return_ID = Convert.ToInt32(dataGridView_List.SelectedCells[0].Value.ToString());
                    return_Text = dataGridView_List.SelectedCells[1].Value.ToString();

                    // Set return value
                    this.DialogResult = DialogResult.OK;

                    // Exit
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void dataGridView_List_KeyDown(object sender, KeyEventArgs e)
        {

            try
            {
                // Marking Return as handled keeps the grid from applying its own Enter navigation.
                // The KeyPress handler below then makes the pick from the current selection.
                if (e.KeyCode == Keys.Return)
                {
                    e.Handled = true;
                }
                // Escape cancels from here, and the KeyPress handler tests for it as well.
                if (e.KeyCode == Keys.Escape)
                {
                    // Set return value
                    this.DialogResult = DialogResult.Cancel;

                    // Exit
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        /// <summary>
        /// Char 27 is Escape and '\r' is Enter. The Enter branch repeats the double-click logic so
        /// the keyboard and the mouse choose a row the same way.
        /// </summary>
        private void dataGridView_List_KeyPress(object sender, KeyPressEventArgs e)
        {

            try
            {
                // Handle the escape key
                if (e.KeyChar == (char)27)
                {
                    // Set return value
                    this.DialogResult = DialogResult.Cancel;

                    // Exit
                    this.Close();
                }
                if (e.KeyChar == '\r')
                {
                    // Handle the double click
                    if (dataGridView_List.SelectedCells.Count == 2)
                    {
                        return_ID = Convert.ToInt32(dataGridView_List.SelectedCells[0].Value.ToString());
                        return_Text = dataGridView_List.SelectedCells[1].Value.ToString();

                        // Set return value
                        this.DialogResult = DialogResult.OK;

                        // Exit
                        this.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        #endregion



        #region Functions


        /// <summary>
        /// Each grid colour is fetched under a "frmListSelector.dataGridView_List..." layout key,
        /// with the grid's current value passed along with the key, and is then cast to Color.
        /// </summary>
        protected void SetLayout()
        {

            try
            {
                // Set layout for the forms datagridview
                dataGridView_List.BackgroundColor = (System.Drawing.Color)privateLayout.GetLayout("frmListSelector.dataGridView_List.BackgroundColor", dataGridView_List.BackgroundColor, _Variables.static_LayoutNamespace);
                dataGridView_List.ForeColor = (System.Drawing.Color)privateLayout.GetLayout("frmListSelector.dataGridView_List.ForeColor", dataGridView_List.ForeColor, _Variables.static_LayoutNamespace);
                dataGridView_List.GridColor = (System.Drawing.Color)privateLayout.GetLayout("frmListSelector.dataGridView_List.GridColor", dataGridView_List.GridColor, _Variables.static_LayoutNamespace);

                // The font is applied straight to the grid, under the same key prefix as the
                // colours.
                privateLayout.SetFont(dataGridView_List, "frmListSelector.dataGridView_List", _Variables.static_LayoutNamespace);

                // Set layout for the cells added
                foreach (DataGridViewRow DataGridViewRow in dataGridView_List.Rows)
                {
                    // Both cells of every row get the CellBackColor setting, with the grid's
                    // GridColor passed as the accompanying value. Rows only exist once DataSource
                    // is set, which is why Load calls this after binding.
                    System.Windows.Forms.DataGridViewCell DataGridViewCell = DataGridViewRow.Cells[0];
                    DataGridViewCell.Style.BackColor = (System.Drawing.Color)privateLayout.GetLayout("frmListSelector.dataGridView_List.CellBackColor", dataGridView_List.GridColor, _Variables.static_LayoutNamespace);
                    DataGridViewCell = DataGridViewRow.Cells[1];
                    DataGridViewCell.Style.BackColor = (System.Drawing.Color)privateLayout.GetLayout("frmListSelector.dataGridView_List.CellBackColor", dataGridView_List.GridColor, _Variables.static_LayoutNamespace);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        #endregion






    }

}
