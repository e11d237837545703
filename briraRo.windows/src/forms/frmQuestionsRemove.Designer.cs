namespace briraRo.windows.forms
{
    using System;
    using System.Windows.Forms;
    
    
    public partial class frmQuestionsRemove : bradavel.windows.forms.foundation.frmStandard
    {
        
        private bradavel.windows.controls.grids.foundation.ctlDataGridView DataGridView_Questions;
        
        private bradavel.windows.controls.editors.ctlTextBox ctlTextBox_Search;
        
        private System.ComponentModel.IContainer components = null;
        
        [System.Diagnostics.DebuggerStepThrough()]
        protected override void Dispose(bool disposing)
        {
            if ((disposing && (components != null)))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.DataGridView_Questions = new bradavel.windows.controls.grids.foundation.ctlDataGridView();
            this.ctlTextBox_Search = new bradavel.windows.controls.editors.ctlTextBox();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView_Questions)).BeginInit();
            this.SuspendLayout();
            this.DataGridView_Questions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.DataGridView_Questions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.DataGridView_Questions.Location = new System.Drawing.Point(3, 32);
            this.DataGridView_Questions.Name = "DataGridView_Questions";
            this.DataGridView_Questions.Size = new System.Drawing.Size(278, 195);
            this.DataGridView_Questions.TabIndex = 3;
            this.ctlTextBox_Search.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_Search.Location = new System.Drawing.Point(3, 6);
            this.ctlTextBox_Search.Name = "ctlTextBox_Search";
            this.ctlTextBox_Search.Size = new System.Drawing.Size(278, 20);
            this.ctlTextBox_Search.TabIndex = 4;
            this.ctlTextBox_Search.TextChanged += new System.EventHandler(this.ctlTextBox_Search_TextChanged);
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 260);
            this.Controls.Add(this.ctlTextBox_Search);
            this.Controls.Add(this.DataGridView_Questions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.Name = "frmQuestionsRemove";
            this.Text = "frmQuestionsRemove";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmQuestionsRemove_FormClosing);
            this.Load += new System.EventHandler(this.frmQuestionsRemove_Load);
            this.Shown += new System.EventHandler(this.frmQuestionsRemove_Shown);
            this.Controls.SetChildIndex(this.DataGridView_Questions, 0);
            this.Controls.SetChildIndex(this.ctlTextBox_Search, 0);
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView_Questions)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
