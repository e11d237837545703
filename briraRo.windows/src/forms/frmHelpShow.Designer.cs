namespace briraRo.windows.forms
{
    partial class frmHelpShow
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
            this.FlowLayoutPanel_Helps = new System.Windows.Forms.FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // FlowLayoutPanel_Helps
            // 
            this.FlowLayoutPanel_Helps.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Helps.AutoScroll = true;
            this.FlowLayoutPanel_Helps.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.FlowLayoutPanel_Helps.WrapContents = false;
            this.FlowLayoutPanel_Helps.Location = new System.Drawing.Point(12, 12);
            this.FlowLayoutPanel_Helps.Name = "FlowLayoutPanel_Helps";
            this.FlowLayoutPanel_Helps.Size = new System.Drawing.Size(460, 286);
            this.FlowLayoutPanel_Helps.TabIndex = 0;
            // 
            // frmHelpShow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(484, 360);
            this.Controls.Add(this.FlowLayoutPanel_Helps);
            this.Name = "frmHelpShow";
            this.Text = "frmHelpShow";
            this.Load += new System.EventHandler(this.frmHelpShow_Load);
            this.Shown += new System.EventHandler(this.frmHelpShow_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmHelpShow_FormClosing);
            this.Controls.SetChildIndex(this.FlowLayoutPanel_Helps, 0);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel_Helps;
    }
}
