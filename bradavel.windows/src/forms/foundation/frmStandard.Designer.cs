namespace bradavel.windows.forms.foundation
{
    partial class frmStandard
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmStandard));
            this.ctlPanel_Bottom = new bradavel.windows.controls.panels.ctlPanel();
            this.ctlButton_Left = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_Right = new bradavel.windows.controls.buttons.ctlButton();
            this.pictureBox_Logo = new System.Windows.Forms.PictureBox();
            this.ultraActivityIndicator_Wait = new Infragistics.Win.UltraActivityIndicator.UltraActivityIndicator();
            this.ctlPanel_BottomLine = new System.Windows.Forms.Panel();
            this.ctlPanel_Bottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Logo)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlPanel_Bottom
            // 
            this.ctlPanel_Bottom.Controls.Add(this.ctlButton_Left);
            this.ctlPanel_Bottom.Controls.Add(this.ctlButton_Right);
            this.ctlPanel_Bottom.Controls.Add(this.pictureBox_Logo);
            this.ctlPanel_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ctlPanel_Bottom.Location = new System.Drawing.Point(0, 318);
            this.ctlPanel_Bottom.Name = "ctlPanel_Bottom";
            this.ctlPanel_Bottom.Size = new System.Drawing.Size(637, 30);
            this.ctlPanel_Bottom.TabIndex = 0;
            // 
            // ctlButton_Left
            // 
            this.ctlButton_Left.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Left.Location = new System.Drawing.Point(431, 3);
            this.ctlButton_Left.Name = "ctlButton_Left";
            this.ctlButton_Left.Size = new System.Drawing.Size(100, 24);
            this.ctlButton_Left.TabIndex = 3;
            this.ctlButton_Left.Text = "OK";
            this.ctlButton_Left.UseVisualStyleBackColor = true;
            // 
            // ctlButton_Right
            // 
            this.ctlButton_Right.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Right.Location = new System.Drawing.Point(534, 3);
            this.ctlButton_Right.Name = "ctlButton_Right";
            this.ctlButton_Right.Size = new System.Drawing.Size(100, 24);
            this.ctlButton_Right.TabIndex = 2;
            this.ctlButton_Right.Text = "Cancel";
            this.ctlButton_Right.UseVisualStyleBackColor = true;
            // 
            // pictureBox_Logo
            // 
            this.pictureBox_Logo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.pictureBox_Logo.Location = new System.Drawing.Point(3, 3);
            this.pictureBox_Logo.Name = "pictureBox_Logo";
            this.pictureBox_Logo.Size = new System.Drawing.Size(148, 24);
            this.pictureBox_Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBox_Logo.TabIndex = 1;
            this.pictureBox_Logo.TabStop = false;
            // 
            // ultraActivityIndicator_Wait
            // 
            this.ultraActivityIndicator_Wait.CausesValidation = true;
            this.ultraActivityIndicator_Wait.Dock = System.Windows.Forms.DockStyle.Top;
            this.ultraActivityIndicator_Wait.Location = new System.Drawing.Point(0, 0);
            this.ultraActivityIndicator_Wait.Name = "ultraActivityIndicator_Wait";
            this.ultraActivityIndicator_Wait.Size = new System.Drawing.Size(637, 8);
            this.ultraActivityIndicator_Wait.TabIndex = 1;
            this.ultraActivityIndicator_Wait.TabStop = true;
            this.ultraActivityIndicator_Wait.Visible = false;
            // 
            // ctlPanel_BottomLine
            // 
            this.ctlPanel_BottomLine.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ctlPanel_BottomLine.Location = new System.Drawing.Point(0, 316);
            this.ctlPanel_BottomLine.Name = "ctlPanel_BottomLine";
            this.ctlPanel_BottomLine.Size = new System.Drawing.Size(637, 1);
            this.ctlPanel_BottomLine.TabIndex = 2;
            // 
            // frmStandard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(637, 354);
            this.Controls.Add(this.ctlPanel_BottomLine);
            this.Controls.Add(this.ultraActivityIndicator_Wait);
            this.Controls.Add(this.ctlPanel_Bottom);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.KeyPreview = true;
            this.Name = "frmStandard";
            this.Text = "frmStandard";
            this.Activated += new System.EventHandler(this.frmStandard_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmStandard_FormClosing);
            this.Load += new System.EventHandler(this.frmStandard_Load);
            this.Shown += new System.EventHandler(this.frmStandard_Shown);
            this.ctlPanel_Bottom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Logo)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        protected System.Windows.Forms.Panel ctlPanel_Bottom;
        private System.Windows.Forms.PictureBox pictureBox_Logo;
        protected bradavel.windows.controls.buttons.ctlButton ctlButton_Right;
        protected bradavel.windows.controls.buttons.ctlButton ctlButton_Left;
        private Infragistics.Win.UltraActivityIndicator.UltraActivityIndicator ultraActivityIndicator_Wait;
        protected System.Windows.Forms.Panel ctlPanel_BottomLine;
    }
}
