namespace bradavel.windows.controls.trees.forms
{
  partial class frmNodeProperties
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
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
      this.ctlGridAttributesOffline_Node = new bradavel.windows.controls.grids.ctlGridAttributesOffline();
      ((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_Node)).BeginInit();
      this.SuspendLayout();
      // 
      // ctlGridAttributesOffline_Node
      // 
      this.ctlGridAttributesOffline_Node.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.ctlGridAttributesOffline_Node.Location = new System.Drawing.Point(3, 12);
      this.ctlGridAttributesOffline_Node.Name = "ctlGridAttributesOffline_Node";
      this.ctlGridAttributesOffline_Node.Size = new System.Drawing.Size(378, 215);
      this.ctlGridAttributesOffline_Node.TabIndex = 3;
      // 
      // frmNodeProperties
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(384, 260);
      this.Controls.Add(this.ctlGridAttributesOffline_Node);
      this.Name = "frmNodeProperties";
      this.Text = "frmNodeProperties";
      this.Load += new System.EventHandler(this.frmNodeProperties_Load);
      this.Shown += new System.EventHandler(this.frmNodeProperties_Shown);
      this.Controls.SetChildIndex(this.ctlGridAttributesOffline_Node, 0);
      ((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_Node)).EndInit();
      this.ResumeLayout(false);

    }

    #endregion

    private bradavel.windows.controls.grids.ctlGridAttributesOffline ctlGridAttributesOffline_Node;
  }
}
