namespace bradavel.windows.forms
{

    partial class frmListSelector
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;



        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {

            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);

        }



        #region Windows Form Designer generated code


        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {

            this.dataGridView_List = new System.Windows.Forms.DataGridView();

            ((System.ComponentModel.ISupportInitialize)(dataGridView_List)).BeginInit();
            this.SuspendLayout();

            
            // dataGridView_List
            this.dataGridView_List.AllowUserToAddRows = false;
            this.dataGridView_List.AllowUserToDeleteRows = false;
            this.dataGridView_List.AllowUserToResizeColumns = false;
            this.dataGridView_List.AllowUserToResizeRows = false;
            this.dataGridView_List.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dataGridView_List.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dataGridView_List.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView_List.ColumnHeadersVisible = false;
            this.dataGridView_List.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView_List.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dataGridView_List.Location = new System.Drawing.Point(0, 0);
            this.dataGridView_List.MultiSelect = false;
            this.dataGridView_List.Name = "dataGridView_List";
            this.dataGridView_List.RowHeadersVisible = false;
            this.dataGridView_List.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.dataGridView_List.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridView_List.Size = new System.Drawing.Size(284, 261);
            this.dataGridView_List.TabIndex = 0;
            this.dataGridView_List.DoubleClick += new System.EventHandler(this.dataGridView_List_DoubleClick);
            this.dataGridView_List.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dataGridView_List_KeyDown);
            this.dataGridView_List.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.dataGridView_List_KeyPress);

            // frmListSelector
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 261);
            this.ControlBox = false;
            this.Controls.Add(this.dataGridView_List);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "frmListSelector";
            this.Text = "frmListSelector";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmListSelector_FormClosing);
            this.Load += new System.EventHandler(this.frmListSelector_Load);
            this.Shown += new System.EventHandler(this.frmListSelector_Shown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmListSelector_KeyDown);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.frmListSelector_KeyPress);

            ((System.ComponentModel.ISupportInitialize)(dataGridView_List)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion



        private System.Windows.Forms.DataGridView dataGridView_List;

    }

}
