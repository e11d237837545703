/*
 * Shows a label through a separate borderless, topmost form, so that the form's Opacity makes the
 * text translucent over the control's spot on its top-level form. OnPaint copies size, font and
 * colours into that form and its docked label, makes the top-level form its owner and places the
 * form at the control's location. Owner_LocationChanged and Owner_Resize keep the form aligned
 * with the owner and inside its bounds. Form_Load hides the control itself, leaving only the
 * floating form visible.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using bradavel.windows;

namespace bradavel.windows.controls.labels
{
    public class ctlOpacityLabel : Control
    {
        Rectangle private_Rectangle;
        /// <summary>
        /// Owned by this control; its Opacity and Visible carry the control's settings.
        /// </summary>
        Form private_Form = new Form();
        Label private_Label = new Label();
        /// <summary>
        /// Set by the first OnPaint so that Refresh builds its own paint pass only once.
        /// </summary>
        bool IsPainted = false;
        private System.ComponentModel.IContainer components = null; 

        public ctlOpacityLabel()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();

            //Set up the form part of this control.
            private_Form.FormBorderStyle = FormBorderStyle.None;
            private_Form.ShowInTaskbar = false;
            private_Form.TopMost = true;
            private_Label.AutoSize = false;
            private_Label.Dock = DockStyle.Fill;
            private_Form.Controls.Add(private_Label);
        }
        /// <summary>
        /// Reads and writes the floating form's Opacity.
        /// </summary>
        [Description("The opacity(0.0 to 1.0) of the control."), DefaultValue(0.7)] public double  Opacity 
        {
            get { return this.private_Form.Opacity; }
            set { private_Form.Opacity = value; }
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            // The form takes the size of the area being repainted. This is the whole control only
            // when all of it was invalidated.
            private_Rectangle = pe.ClipRectangle;
            private_Label.Size = private_Rectangle.Size;
            private_Label.Font = this.Font;
            private_Label.ForeColor = this.ForeColor;
            private_Form.Size = private_Rectangle.Size;
            private_Form.BackColor = this.BackColor;
            // Detaching before reattaching below keeps repeated paints from stacking duplicate
            // handlers. A fresh delegate to the same method and target compares equal, so removal
            // works.
            if (private_Form.Owner != null)
            {
                private_Form.Owner.LocationChanged -= new EventHandler(Owner_LocationChanged);
                private_Form.Owner.Resize -= new EventHandler(Owner_Resize);
            }
            // Load is detached while Show runs, so the form's first showing does not hide this
            // control.
            private_Form.Load -= new EventHandler(Form_Load);
            private_Form.Owner = (Form)this.TopLevelControl;
            private_Form.Show();
            private_Form.Hide();
            pe.Graphics.DrawString(
                this.Text, private_Label.Font, new SolidBrush(private_Label.ForeColor), 0F, 0F);
            private_Form.Owner.LocationChanged += new EventHandler(Owner_LocationChanged);
            private_Form.Owner.Resize += new EventHandler(Owner_Resize);
            private_Form.Load += new EventHandler(Form_Load);
            // Places and shows the form at once rather than waiting for the owner to move.
            this.Owner_LocationChanged(this, pe);
            // Hides this control, so only the translucent form remains on screen.
            this.Form_Load(this, pe);
            this.IsPainted = true;
        }

        protected override CreateParams CreateParams
        {
            // Adds the extended style 0x20, WS_EX_TRANSPARENT, to the control's window.
            get { CreateParams pm = base.CreateParams; pm.ExStyle |= 0x20; return pm; }
        }

        public override string Text 
        {
            get { return private_Label.Text; }
            set 
            {
                private_Label.Text = value;
            }
        }

        /// <summary>
        /// Hides the base member, so it applies only when called through this type. The setter
        /// switches the control, the label and the form together.
        /// </summary>
        public new bool Visible 
        {
            get { return private_Label.Visible; }
            set
            {
                base.Visible = value;
                private_Label.Visible = value;
                private_Form.Visible = value;
            }
        }

        public override void Refresh()
        {
            if (!this.IsPainted)
            {
                // Paints against the top-level form's graphics with a rectangle of the control's
                // own size, which becomes the form's size. It then clamps the form to the owner.
                this.OnPaint(new PaintEventArgs(this.TopLevelControl.CreateGraphics(), new Rectangle(new Point(this.Left, this.Top), this.Size)));
                this.Owner_Resize(this, new EventArgs());
            }
            this.private_Label.Refresh();
        }

        private void Form_Load(object sender, EventArgs e)
        {
            // Hides the control, not the floating form.
            this.Hide();
        }

        private void Owner_Resize(object sender, EventArgs e)
        {
            if (this.TopLevelControl != null)
            {
                // Keeps the form 2 pixels inside the owner. For example, with owner height 300,
                // Top 250 and Height 80, 330 > 298, so the height becomes 300 - 250 - 2 = 48.
                // Otherwise it returns to the painted height.
                if ((this.Height + this.Top) > (this.TopLevelControl.Height - 2))
                {
                    this.private_Form.Height = this.TopLevelControl.Height - this.Top - 2;
                    this.private_Label.Height = this.private_Form.Height;
                }
                else
                {
                    this.private_Form.Height = this.private_Rectangle.Height;
                    this.private_Label.Height = this.private_Form.Height;
                }
                if ((this.Left + this.Width) > (this.TopLevelControl.Width - 2))
                {
                    private_Form.Width = TopLevelControl.Width - this.Left - 2;
                    this.private_Label.Width = this.private_Form.Width;
                }
                else
                {
                    this.private_Form.Width = this.private_Rectangle.Width;
                    this.private_Label.Width = this.private_Form.Width;
                }
            }
        }

        private void Owner_LocationChanged(object sender, EventArgs e)
        {
            // Offsets the form by 1 pixel from the owner's position plus the control's location.
            private_Form.Left = private_Form.Owner.Left + this.Location.X + 1;
            private_Form.Top = private_Form.Owner.Top + this.Location.Y + 1;
            private_Form.Show();
        }

        public void SetLayout()
        {
            bradavel.layout.windows.clsLayout layout = new bradavel.layout.windows.clsLayout();
            // Takes the font from the layout store under the key "ctlOpacityLabel".
            layout.SetFont(this, "ctlOpacityLabel", _Variables.static_LayoutNamespace);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // Unsubscribes from the owner so its events no longer call into a disposed control.
            if (disposing && private_Form.Owner != null)
            {
                private_Form.Owner.LocationChanged -= new EventHandler(Owner_LocationChanged);
                private_Form.Owner.Resize -= new EventHandler(Owner_Resize);
            }
            base.Dispose(disposing);
        }

        #region Control Designer code
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
