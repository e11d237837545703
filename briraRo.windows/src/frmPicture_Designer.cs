/*
 * Designer half of the picture dialog. InitializeComponent creates a picture box that zooms its
 * image, sits below a browse button and an info label, and grows with the form. It also wires the
 * button click and the form's Load, Shown and FormClosing handlers. Dispose releases the designer
 * component container before handing over to the base form.
 */
using bradavel.windows.forms.foundation;

namespace briraRo.windows
{
    namespace forms
    {
        partial class frmPicture
            : frmStandard
        {
            /// <summary> 
            /// Erforderliche Designervariable.
            /// </summary>
            private System.ComponentModel.IContainer components = null;

            /// <summary> 
            /// Verwendete Ressourcen bereinigen.
            /// </summary>
            /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
            protected override void Dispose(bool disposing)
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
                base.Dispose(disposing);
            }

            #region Vom Windows Form-Designer generierter Code

            /// <summary> 
            /// Erforderliche Methode für die Designerunterstützung. 
            /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
            /// </summary>
            private void InitializeComponent()
            {
            this.pictureBox_Picture = new System.Windows.Forms.PictureBox();
            this.ctlButton_Browse = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlLabel_Info = new bradavel.windows.controls.labels.ctlLabel();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Picture)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBox_Picture
            // 
            this.pictureBox_Picture.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBox_Picture.Location = new System.Drawing.Point(3, 43);
            this.pictureBox_Picture.Name = "pictureBox_Picture";
            this.pictureBox_Picture.Size = new System.Drawing.Size(678, 279);
            this.pictureBox_Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox_Picture.TabIndex = 3;
            this.pictureBox_Picture.TabStop = false;
            // 
            // ctlButton_Browse
            // 
            this.ctlButton_Browse.Location = new System.Drawing.Point(3, 9);
            this.ctlButton_Browse.Name = "ctlButton_Browse";
            this.ctlButton_Browse.Size = new System.Drawing.Size(125, 23);
            this.ctlButton_Browse.TabIndex = 4;
            this.ctlButton_Browse.Text = "Browse";
            this.ctlButton_Browse.UseVisualStyleBackColor = true;
            this.ctlButton_Browse.Click += new System.EventHandler(this.ctlButton_Browse_Click);
            // 
            // ctlLabel_Info
            // 
            this.ctlLabel_Info.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlLabel_Info.Location = new System.Drawing.Point(134, 9);
            this.ctlLabel_Info.Name = "ctlLabel_Info";
            this.ctlLabel_Info.Size = new System.Drawing.Size(547, 28);
            this.ctlLabel_Info.TabIndex = 5;
            this.ctlLabel_Info.Text = "label1";
            // 
            // frmPicture
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(684, 359);
            this.Controls.Add(this.ctlLabel_Info);
            this.Controls.Add(this.ctlButton_Browse);
            this.Controls.Add(this.pictureBox_Picture);
            this.Name = "frmPicture";
            this.Text = "frmPicture";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmPicture_FormClosing);
            this.Load += new System.EventHandler(this.frmPicture_Load);
            this.Shown += new System.EventHandler(this.frmPicture_Shown);
            this.Controls.SetChildIndex(this.pictureBox_Picture, 0);
            this.Controls.SetChildIndex(this.ctlButton_Browse, 0);
            this.Controls.SetChildIndex(this.ctlLabel_Info, 0);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Picture)).EndInit();
            this.ResumeLayout(false);

            }

            #endregion

            /// <summary>
            /// These fields are assigned only inside InitializeComponent, so they stay null until
            /// the constructor has called it.
            /// </summary>
            private System.Windows.Forms.PictureBox pictureBox_Picture;
            private bradavel.windows.controls.buttons.ctlButton ctlButton_Browse;
            private bradavel.windows.controls.labels.ctlLabel ctlLabel_Info;
        }
    }
}
