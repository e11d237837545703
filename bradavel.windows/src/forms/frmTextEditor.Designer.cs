namespace bradavel.windows.forms
{
    partial class frmTextEditor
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

            this.UltraFormattedTextEditor_Editor = new Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor();
            this.SuspendLayout();


            // UltraFormattedTextEditor_Editor
            this.UltraFormattedTextEditor_Editor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UltraFormattedTextEditor_Editor.Location = new System.Drawing.Point(0, 8);
            this.UltraFormattedTextEditor_Editor.Name = "UltraFormattedTextEditor_Editor";
            this.UltraFormattedTextEditor_Editor.Size = new System.Drawing.Size(466, 189);
            this.UltraFormattedTextEditor_Editor.TabIndex = 3;
            this.UltraFormattedTextEditor_Editor.Value = "ultraFormattedTextEditor1";


            // frmTextEditor
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(466, 228);
            this.Controls.Add(this.UltraFormattedTextEditor_Editor);
            this.Name = "frmTextEditor";
            this.Text = "Text Editor";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmTextEditor_FormClosing);
            this.Load += new System.EventHandler(this.frmTextEditor_Load);
            this.Shown += new System.EventHandler(this.frmTextEditor_Shown);

            this.Controls.SetChildIndex(this.UltraFormattedTextEditor_Editor, 0);
            this.ResumeLayout(false);

        }


        #endregion



        private Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor UltraFormattedTextEditor_Editor;

    }

}
