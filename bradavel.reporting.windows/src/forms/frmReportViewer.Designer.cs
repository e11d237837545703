using System;
using System.Windows.Forms;
using System.Drawing;

namespace bradavel.reporting.windows.forms
{
    partial class frmReportViewer
    {
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.reportViewer_Report = new Microsoft.Reporting.WinForms.ReportViewer();
            this.SuspendLayout();
            // 
            // reportViewer_Report
            // 
            this.reportViewer_Report.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.reportViewer_Report.Location = new System.Drawing.Point(2, 5);
            this.reportViewer_Report.Name = "reportViewer_Report";
            this.reportViewer_Report.Size = new System.Drawing.Size(620, 270);
            this.reportViewer_Report.TabIndex = 3;
            // 
            // frmReportViewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(625, 307);
            this.Controls.Add(this.reportViewer_Report);
            this.Name = "frmReportViewer";
            this.Text = "frmReportViewer";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmReportViewer_FormClosing);
            this.Load += new System.EventHandler(this.frmReportViewer_Load);
            this.Shown += new System.EventHandler(this.frmReportViewer_Shown);
            this.Controls.SetChildIndex(this.reportViewer_Report, 0);
            this.ResumeLayout(false);
        }
        private System.ComponentModel.IContainer components = null;
    }
}
