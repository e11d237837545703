namespace bradavel.windows.forms
{
    partial class frmInput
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

            this.ctlTextBox_Input = new bradavel.windows.controls.editors.ctlTextBox();
            this.SuspendLayout();

            // ctlTextBox_Input
            this.ctlTextBox_Input.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_Input.Location = new System.Drawing.Point(0, 0);
            this.ctlTextBox_Input.Multiline = true;
            this.ctlTextBox_Input.Name = "ctlTextBox_Input";
            this.ctlTextBox_Input.Size = new System.Drawing.Size(467, 95);
            this.ctlTextBox_Input.TabIndex = 3;

            // frmInput
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(467, 127);
            this.Controls.Add(this.ctlTextBox_Input);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "frmInput";
            this.Text = "frmInput";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmInput_FormClosing);
            this.Load += new System.EventHandler(this.frmInput_Load);
            this.Shown += new System.EventHandler(this.frmInput_Shown);

            this.Controls.SetChildIndex(this.ctlTextBox_Input, 0);
            this.ResumeLayout(false);
            this.PerformLayout();


        }


        #endregion



        private bradavel.windows.controls.editors.ctlTextBox ctlTextBox_Input;

    }

}
