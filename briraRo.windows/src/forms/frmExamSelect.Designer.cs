namespace briraRo.windows.forms
{
    partial class frmExamSelect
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
            this.ctlComboEditor_Exams = new bradavel.windows.controls.editors.ctlComboEditor();
            this.ctlPanel_Exam = new bradavel.windows.controls.panels.ctlPanel();
            this.UltraExpandableGroupBox_Helps = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel3 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.FlowLayoutPanel_Helps = new briraRo.windows.controls.ctlFlowLayoutPanel_Helps();
            this.ctlLabel_Infos = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_Description = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_Exam = new bradavel.windows.controls.labels.ctlLabel();
            this.UltraExpandableGroupBox_Videos = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.FlowLayoutPanel_Videos = new briraRo.windows.controls.ctlFlowLayoutPanel_Videos();
            this.UltraExpandableGroupBox_Pictures = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.FlowLayoutPanel_Pictures = new briraRo.windows.controls.ctlFlowLayoutPanel_Pictures();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Exams)).BeginInit();
            this.ctlPanel_Exam.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UltraExpandableGroupBox_Helps)).BeginInit();
            this.UltraExpandableGroupBox_Helps.SuspendLayout();
            this.ultraExpandableGroupBoxPanel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UltraExpandableGroupBox_Videos)).BeginInit();
            this.UltraExpandableGroupBox_Videos.SuspendLayout();
            this.ultraExpandableGroupBoxPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UltraExpandableGroupBox_Pictures)).BeginInit();
            this.UltraExpandableGroupBox_Pictures.SuspendLayout();
            this.ultraExpandableGroupBoxPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ctlComboEditor_Exams
            // 
            this.ctlComboEditor_Exams.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlComboEditor_Exams.Location = new System.Drawing.Point(7, 14);
            this.ctlComboEditor_Exams.Name = "ctlComboEditor_Exams";
            this.ctlComboEditor_Exams.Size = new System.Drawing.Size(631, 21);
            this.ctlComboEditor_Exams.TabIndex = 3;
            this.ctlComboEditor_Exams.ValueChanged += new System.EventHandler(this.ctlComboEditor_Exams_ValueChanged);
            // 
            // ctlPanel_Exam
            // 
            this.ctlPanel_Exam.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlPanel_Exam.BorderColor = System.Drawing.Color.Transparent;
            this.ctlPanel_Exam.BorderWidth = 2;
            this.ctlPanel_Exam.Controls.Add(this.UltraExpandableGroupBox_Helps);
            this.ctlPanel_Exam.Controls.Add(this.ctlLabel_Infos);
            this.ctlPanel_Exam.Controls.Add(this.ctlLabel_Description);
            this.ctlPanel_Exam.Controls.Add(this.ctlLabel_Exam);
            this.ctlPanel_Exam.Controls.Add(this.UltraExpandableGroupBox_Videos);
            this.ctlPanel_Exam.Controls.Add(this.UltraExpandableGroupBox_Pictures);
            this.ctlPanel_Exam.Location = new System.Drawing.Point(7, 41);
            this.ctlPanel_Exam.Name = "ctlPanel_Exam";
            this.ctlPanel_Exam.Size = new System.Drawing.Size(631, 292);
            this.ctlPanel_Exam.TabIndex = 4;
            // 
            // UltraExpandableGroupBox_Helps
            // 
            this.UltraExpandableGroupBox_Helps.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.UltraExpandableGroupBox_Helps.Controls.Add(this.ultraExpandableGroupBoxPanel3);
            this.UltraExpandableGroupBox_Helps.ExpandedSize = new System.Drawing.Size(240, 236);
            this.UltraExpandableGroupBox_Helps.Location = new System.Drawing.Point(379, 53);
            this.UltraExpandableGroupBox_Helps.Name = "UltraExpandableGroupBox_Helps";
            this.UltraExpandableGroupBox_Helps.Size = new System.Drawing.Size(240, 236);
            this.UltraExpandableGroupBox_Helps.TabIndex = 5;
            // 
            // ultraExpandableGroupBoxPanel3
            // 
            this.ultraExpandableGroupBoxPanel3.Controls.Add(this.FlowLayoutPanel_Helps);
            this.ultraExpandableGroupBoxPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel3.Location = new System.Drawing.Point(3, 17);
            this.ultraExpandableGroupBoxPanel3.Name = "ultraExpandableGroupBoxPanel3";
            this.ultraExpandableGroupBoxPanel3.Size = new System.Drawing.Size(234, 216);
            this.ultraExpandableGroupBoxPanel3.TabIndex = 0;
            // 
            // FlowLayoutPanel_Helps
            // 
            this.FlowLayoutPanel_Helps.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Helps.Location = new System.Drawing.Point(3, 3);
            this.FlowLayoutPanel_Helps.Name = "FlowLayoutPanel_Helps";
            this.FlowLayoutPanel_Helps.Size = new System.Drawing.Size(228, 210);
            this.FlowLayoutPanel_Helps.TabIndex = 0;
            // 
            // ctlLabel_Infos
            // 
            this.ctlLabel_Infos.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ctlLabel_Infos.Location = new System.Drawing.Point(5, 207);
            this.ctlLabel_Infos.Name = "ctlLabel_Infos";
            this.ctlLabel_Infos.Size = new System.Drawing.Size(368, 82);
            this.ctlLabel_Infos.TabIndex = 4;
            // 
            // ctlLabel_Description
            // 
            this.ctlLabel_Description.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.ctlLabel_Description.Location = new System.Drawing.Point(5, 87);
            this.ctlLabel_Description.Name = "ctlLabel_Description";
            this.ctlLabel_Description.Size = new System.Drawing.Size(368, 109);
            this.ctlLabel_Description.TabIndex = 3;
            // 
            // ctlLabel_Exam
            // 
            this.ctlLabel_Exam.Location = new System.Drawing.Point(5, 14);
            this.ctlLabel_Exam.Name = "ctlLabel_Exam";
            this.ctlLabel_Exam.Size = new System.Drawing.Size(368, 53);
            this.ctlLabel_Exam.TabIndex = 2;
            // 
            // UltraExpandableGroupBox_Videos
            // 
            this.UltraExpandableGroupBox_Videos.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.UltraExpandableGroupBox_Videos.Controls.Add(this.ultraExpandableGroupBoxPanel2);
            this.UltraExpandableGroupBox_Videos.Expanded = false;
            this.UltraExpandableGroupBox_Videos.ExpandedSize = new System.Drawing.Size(240, 261);
            this.UltraExpandableGroupBox_Videos.Location = new System.Drawing.Point(379, 28);
            this.UltraExpandableGroupBox_Videos.Name = "UltraExpandableGroupBox_Videos";
            this.UltraExpandableGroupBox_Videos.Size = new System.Drawing.Size(240, 19);
            this.UltraExpandableGroupBox_Videos.TabIndex = 1;
            // 
            // ultraExpandableGroupBoxPanel2
            // 
            this.ultraExpandableGroupBoxPanel2.Controls.Add(this.FlowLayoutPanel_Videos);
            this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
            this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(327, 119);
            this.ultraExpandableGroupBoxPanel2.TabIndex = 0;
            this.ultraExpandableGroupBoxPanel2.Visible = false;
            // 
            // FlowLayoutPanel_Videos
            // 
            this.FlowLayoutPanel_Videos.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Videos.Location = new System.Drawing.Point(3, 3);
            this.FlowLayoutPanel_Videos.Name = "FlowLayoutPanel_Videos";
            this.FlowLayoutPanel_Videos.Size = new System.Drawing.Size(321, 113);
            this.FlowLayoutPanel_Videos.TabIndex = 0;
            // 
            // UltraExpandableGroupBox_Pictures
            // 
            this.UltraExpandableGroupBox_Pictures.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.UltraExpandableGroupBox_Pictures.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this.UltraExpandableGroupBox_Pictures.Expanded = false;
            this.UltraExpandableGroupBox_Pictures.ExpandedSize = new System.Drawing.Size(240, 286);
            this.UltraExpandableGroupBox_Pictures.Location = new System.Drawing.Point(379, 3);
            this.UltraExpandableGroupBox_Pictures.Name = "UltraExpandableGroupBox_Pictures";
            this.UltraExpandableGroupBox_Pictures.Size = new System.Drawing.Size(243, 19);
            this.UltraExpandableGroupBox_Pictures.TabIndex = 0;
            // 
            // ultraExpandableGroupBoxPanel1
            // 
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.FlowLayoutPanel_Pictures);
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(330, 124);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            this.ultraExpandableGroupBoxPanel1.Visible = false;
            // 
            // FlowLayoutPanel_Pictures
            // 
            this.FlowLayoutPanel_Pictures.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FlowLayoutPanel_Pictures.Location = new System.Drawing.Point(3, 3);
            this.FlowLayoutPanel_Pictures.Name = "FlowLayoutPanel_Pictures";
            this.FlowLayoutPanel_Pictures.Size = new System.Drawing.Size(324, 118);
            this.FlowLayoutPanel_Pictures.TabIndex = 0;
            // 
            // frmExamSelect
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(641, 370);
            this.Controls.Add(this.ctlPanel_Exam);
            this.Controls.Add(this.ctlComboEditor_Exams);
            this.Name = "frmExamSelect";
            this.Text = "frmExamSelect";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmExamSelect_FormClosing);
            this.Load += new System.EventHandler(this.frmExamSelect_Load);
            this.Shown += new System.EventHandler(this.frmExamSelect_Shown);
            this.Controls.SetChildIndex(this.ctlComboEditor_Exams, 0);
            this.Controls.SetChildIndex(this.ctlPanel_Exam, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Exams)).EndInit();
            this.ctlPanel_Exam.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.UltraExpandableGroupBox_Helps)).EndInit();
            this.UltraExpandableGroupBox_Helps.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.UltraExpandableGroupBox_Videos)).EndInit();
            this.UltraExpandableGroupBox_Videos.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.UltraExpandableGroupBox_Pictures)).EndInit();
            this.UltraExpandableGroupBox_Pictures.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private bradavel.windows.controls.editors.ctlComboEditor ctlComboEditor_Exams;
        private bradavel.windows.controls.panels.ctlPanel ctlPanel_Exam;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_Infos;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_Description;
        private bradavel.windows.controls.labels.ctlLabel ctlLabel_Exam;
        private Infragistics.Win.Misc.UltraExpandableGroupBox UltraExpandableGroupBox_Videos;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
        private briraRo.windows.controls.ctlFlowLayoutPanel_Videos FlowLayoutPanel_Videos;
        private Infragistics.Win.Misc.UltraExpandableGroupBox UltraExpandableGroupBox_Pictures;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
        private briraRo.windows.controls.ctlFlowLayoutPanel_Pictures FlowLayoutPanel_Pictures;
        private Infragistics.Win.Misc.UltraExpandableGroupBox UltraExpandableGroupBox_Helps;
        private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel3;
        private briraRo.windows.controls.ctlFlowLayoutPanel_Helps FlowLayoutPanel_Helps;
    }
}
