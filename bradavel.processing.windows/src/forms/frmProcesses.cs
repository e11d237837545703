/*
 * Dialog that lets the user pick a process from a tree. On load it translates its texts, switches
 * the tree to read-only when its Tag is "READONLY", and loads the tree; when shown, it sets the
 * icon and resets the wait cursor. Double-clicking a node that yields a process stores that
 * process in return_clsProcess, puts its ID in Tag, marks the selection and closes the form. The
 * closing handler then sets DialogResult to OK only when a process was picked, and to Cancel
 * otherwise.
 */
#region Using directives

using bradavel.languages.foundation;
using bradavel.processing.data.process;
using bradavel.processing.foundation;
using bradavel.processing.windows.controls;
using bradavel.windows.forms.foundation;
using bradavel.windows.messaging;
using System;
using System.Windows.Forms;

#endregion

namespace bradavel.processing.windows.forms
{
    public class frmProcesses : frmBase
    {
        #region return

        /// <summary>
        /// Null until a process is chosen by double-click; read it after the dialog returns OK.
        /// </summary>
        public clsProcess return_clsProcess;

        #endregion

        #region Events

        void frmProcesses_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts)
                {
                    SetTexts();
                }

                // The current title is the fallback when no translation exists.
                Text = private_clsLanguages.GetText("frmProcesses.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, Text);

                // The wait cursor stays until the Shown handler resets it.
                Cursor.Current = Cursors.WaitCursor;

                if (Tag != null)
                {
                    // A caller opens the dialog read-only by setting Tag to "READONLY" before
                    // showing it; any other Tag value is ignored here.
                    if (Tag.ToString() == "READONLY")
                    {
                        ctlTreeViewOnline_Processes.input_ShowContextMenu = false;
                        ctlTreeViewOnline_Processes.input_IsReadOnly = true;
                    }
                }

                ctlTreeViewOnline_Processes.Load();

                SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        void frmProcesses_Shown(object sender, EventArgs e)
        {
            try
            {
                Icon = Resources.bradavel_processing_icon;

                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        void frmProcesses_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Closing by any way other than double-clicking a process, such as the close box,
                // yields Cancel.
                if (private_ProcessSelected)
                {
                    DialogResult = DialogResult.OK;
                }
                else
                {
                    DialogResult = DialogResult.Cancel;
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        void ctlTreeViewOnline_Processes_AfterSelect(object sender, Infragistics.Win.UltraWinTree.SelectEventArgs e)
        {
            try
            {
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        void ctlTreeViewOnline_Processes_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // Double-clicks that do not resolve to a process leave the dialog open.
                if (ctlTreeViewOnline_Processes.return_clsProcess != null)
                {
                    return_clsProcess = ctlTreeViewOnline_Processes.return_clsProcess;

                    // Replaces any incoming Tag, such as "READONLY", with the chosen process ID.
                    Tag = return_clsProcess.ID;

                    // Must be set before Close so that FormClosing reports OK.
                    private_ProcessSelected = true;

                    Close();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region Variables

        clsLanguages private_clsLanguages = new clsLanguages();
        bool private_ProcessSelected = false;

        #endregion

        #region Init

        public frmProcesses()
        {
            InitializeComponent();
        }

        #endregion

        #region Designer

        private System.ComponentModel.IContainer components = null;

        private bradavel.processing.windows.controls.ctlTreeViewOnline_Processes ctlTreeViewOnline_Processes;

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
            this.ctlTreeViewOnline_Processes = new bradavel.processing.windows.controls.ctlTreeViewOnline_Processes();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTreeViewOnline_Processes)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlTreeViewOnline_Processes
            // 
            this.ctlTreeViewOnline_Processes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTreeViewOnline_Processes.Location = new System.Drawing.Point(1, 2);
            this.ctlTreeViewOnline_Processes.Name = "ctlTreeViewOnline_Processes";
            this.ctlTreeViewOnline_Processes.Size = new System.Drawing.Size(282, 255);
            this.ctlTreeViewOnline_Processes.TabIndex = 0;
            this.ctlTreeViewOnline_Processes.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.ctlTreeViewOnline_Processes_AfterSelect);
            this.ctlTreeViewOnline_Processes.DoubleClick += new System.EventHandler(this.ctlTreeViewOnline_Processes_DoubleClick);
            // 
            // frmProcesses
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 260);
            this.Controls.Add(this.ctlTreeViewOnline_Processes);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.KeyPreview = true;
            this.Name = "frmProcesses";
            this.Text = "frmProcesses";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmProcesses_FormClosing);
            this.Load += new System.EventHandler(this.frmProcesses_Load);
            this.Shown += new System.EventHandler(this.frmProcesses_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ctlTreeViewOnline_Processes)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
