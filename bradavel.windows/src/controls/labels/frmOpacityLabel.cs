/*
 * Borderless, always-on-top form at 80% opacity, hidden from the taskbar, whose public label fills
 * it so callers can set the text shown.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.windows.controls.labels
{
	public class frmOpacityLabel : System.Windows.Forms.Form
	{
		public System.Windows.Forms.Label label_Text;
		private System.ComponentModel.IContainer components = null;

		public frmOpacityLabel()
		{
			InitializeComponent();

			// Double buffering cuts flicker when the semi-transparent form repaints.
			this.DoubleBuffered = true;
		}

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
			this.label_Text = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// label_Text
			// 
			this.label_Text.Dock = System.Windows.Forms.DockStyle.Fill;
			this.label_Text.Location = new System.Drawing.Point(0, 0);
			this.label_Text.Name = "label_Text";
			this.label_Text.Size = new System.Drawing.Size(284, 261);
			this.label_Text.TabIndex = 0;
			// 
			// frmOpacityLabel
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(284, 261);
			this.Controls.Add(this.label_Text);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Name = "frmOpacityLabel";
			this.Opacity = 0.8;
			this.ShowInTaskbar = false;
			this.Text = "frmOpacityLabel";
			this.TopMost = true;
			this.ResumeLayout(false);
		}
	}
}
