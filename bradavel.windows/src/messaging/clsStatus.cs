/*
 * Shows status messages in a semi-transparent overlay form laid over input_Form, newest message on
 * top. Both SetStatus overloads run on input_Form's UI thread through Invoke, build and place the
 * overlay on first use or after it has been closed, then either prepend the new text or append it
 * as a suffix to an existing line. The overlay instance is the state shared between calls;
 * CloseStatus closes it and the next SetStatus builds a fresh one.
 */
using System;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using bradavel.windows.controls.labels;
using System.Windows.Forms;
using System.Drawing;

namespace bradavel.windows.messaging
{
    public class clsStatus
    {
        #region constructors

            public clsStatus()
            {
            }

            /// <summary>
            /// Sets the colors and the form to cover; the parameterless constructor keeps the field
            /// defaults of white text on black and a new, unshown Form.
            /// </summary>
            public clsStatus(Color _BackColor, Color _ForeColor, Form _Form)
            {
                this.input_BackColor = _BackColor;
                this.input_ForeColor = _ForeColor;
                this.input_Form = _Form;
            }

        #endregion

        #region properties

            /// <summary>
            /// Starts as an instance that is never shown, so its Created is false and the first
            /// SetStatus replaces it with a configured one.
            /// </summary>
            frmOpacityLabel private_frmOpacityLabel = new frmOpacityLabel();

            /// <summary>
            /// This and input_ForeColor are copied to the label only when an overlay is built, so
            /// changing them while one is open shows nothing until it is closed and rebuilt.
            /// </summary>
            public Color input_BackColor = Color.Black;

            public Color input_ForeColor = Color.White;

            /// <summary>
            /// Supplies the UI thread for Invoke and the overlay's position and size; its geometry
            /// is read only at build time, so the overlay does not follow later moves or resizes.
            /// </summary>
            public Form input_Form = new Form();
            
        #endregion

        #region methods

            /// <summary>
            /// Prepends _Text as a new line: with "Loading" shown, SetStatus("Saving") shows
            /// "Saving" above "Loading".
            /// </summary>
            public void SetStatus(string _Text)
            {
                // Invoke runs the block on input_Form's UI thread and returns only after it
                // finishes, so worker-thread callers wait for the label update; input_Form needs a
                // created window handle for this.
                this.input_Form.Invoke((MethodInvoker)delegate
                {
                    // False before the first overlay is shown and again after it has been closed,
                    // which is when a fresh overlay is built.
                    if (this.private_frmOpacityLabel.Created == false)
                    {
                        this.private_frmOpacityLabel = new frmOpacityLabel();
                        this.private_frmOpacityLabel.label_Text.BackColor = this.input_BackColor;
                        this.private_frmOpacityLabel.label_Text.ForeColor = this.input_ForeColor;
                        this.private_frmOpacityLabel.Opacity = 0.8;
                        this.private_frmOpacityLabel.label_Text.Refresh();
                        this.private_frmOpacityLabel.label_Text.Visible = true;
                        this.private_frmOpacityLabel.label_Text.Text = "";
                        this.private_frmOpacityLabel.Location = new Point(0, 0);
                        this.private_frmOpacityLabel.Size = new Size(0, 0);
                        // Shown before placement, so it sits at 0,0 with zero size until the
                        // border branches below move and size it.
                        this.private_frmOpacityLabel.Show();
                        this.private_frmOpacityLabel.Size = new Size(0, 0);

                        // Fixed dialog, sizable, fixed single and 3D borders get a position and size; any
                        // other style keeps the overlay at 0,0 with zero size.
                        if (this.input_Form.FormBorderStyle == FormBorderStyle.FixedDialog || this.input_Form.FormBorderStyle == FormBorderStyle.Sizable || this.input_Form.FormBorderStyle == FormBorderStyle.FixedSingle || this.input_Form.FormBorderStyle == FormBorderStyle.Fixed3D)
                        {
                            // An MDI child is covered from its client-area origin in screen
                            // coordinates, shrunk by fixed amounts: an 800x600 child gives a
                            // 784x560 overlay.
                            if (this.input_Form.IsMdiChild == true)
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.PointToScreen(new Point(0, 0)).X, this.input_Form.PointToScreen(new Point(0, 0)).Y);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 16, this.input_Form.Height - 40);
                            }
                            else
                            {
                                // A top-level form is inset 3 pixels on each side of its outer
                                // bounds: an 800x600 form at 100,100 gives an overlay at 103,103
                                // sized 794x594.
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.Location.X + 3, this.input_Form.Location.Y + 3);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 6, this.input_Form.Height - 6);
                            }
                        }
                        // Tool-window borders follow the same rules, except that an MDI child
                        // loses 38 instead of 40 in height.
                        if (this.input_Form.FormBorderStyle == FormBorderStyle.FixedToolWindow || this.input_Form.FormBorderStyle == FormBorderStyle.SizableToolWindow)
                        {
                            if (this.input_Form.IsMdiChild == true)
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.PointToScreen(new Point(0, 0)).X, this.input_Form.PointToScreen(new Point(0, 0)).Y);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 16, this.input_Form.Height - 38);
                            }
                            else
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.Location.X + 3, this.input_Form.Location.Y + 3);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 6, this.input_Form.Height - 6);
                            }
                        }
                        // Without a border an MDI child is covered at its full width and height; a
                        // top-level form still gets the 3-pixel inset.
                        if (this.input_Form.FormBorderStyle == FormBorderStyle.None)
                        {
                            if (this.input_Form.IsMdiChild == true)
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.PointToScreen(new Point(0, 0)).X, this.input_Form.PointToScreen(new Point(0, 0)).Y);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width, this.input_Form.Height);
                            }
                            else
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.Location.X + 3, this.input_Form.Location.Y + 3);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 6, this.input_Form.Height - 6);
                            }
                        }

                    }

                    // Earlier text keeps its own line breaks, so the label grows with every call
                    // and is never trimmed.
                    this.private_frmOpacityLabel.label_Text.Text = _Text + System.Environment.NewLine + this.private_frmOpacityLabel.label_Text.Text;
                    this.private_frmOpacityLabel.label_Text.Refresh();

                });
            }

            /// <summary>
            /// With _IsOnlySuccessText false this acts like the one-argument overload; with true it
            /// adds no line but appends " ... " and _Text to an existing line picked by
            /// _SuccessSearch.
            /// </summary>
            public void SetStatus(string _Text, bool _IsOnlySuccessText, string _SuccessSearch)
            {

                this.input_Form.Invoke((MethodInvoker)delegate
                {

                    // Same build and placement steps as the one-argument overload.
                    if (this.private_frmOpacityLabel.Created == false)
                    {
                        this.private_frmOpacityLabel = new frmOpacityLabel();
                        this.private_frmOpacityLabel.label_Text.BackColor = this.input_BackColor;
                        this.private_frmOpacityLabel.label_Text.ForeColor = this.input_ForeColor;
                        this.private_frmOpacityLabel.Opacity = 0.8;
                        this.private_frmOpacityLabel.label_Text.Refresh();
                        this.private_frmOpacityLabel.label_Text.Visible = true;
                        this.private_frmOpacityLabel.label_Text.Text = "";
                        this.private_frmOpacityLabel.Location = new Point(0, 0);
                        this.private_frmOpacityLabel.Size = new Size(0, 0);
                        this.private_frmOpacityLabel.Show();
                        this.private_frmOpacityLabel.Size = new Size(0, 0);

                        if (this.input_Form.FormBorderStyle == FormBorderStyle.FixedDialog || this.input_Form.FormBorderStyle == FormBorderStyle.Sizable || this.input_Form.FormBorderStyle == FormBorderStyle.FixedSingle || this.input_Form.FormBorderStyle == FormBorderStyle.Fixed3D)
                        {
                            if (this.input_Form.IsMdiChild == true)
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.PointToScreen(new Point(0, 0)).X, this.input_Form.PointToScreen(new Point(0, 0)).Y);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 16, this.input_Form.Height - 40);
                            }
                            else
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.Location.X + 3, this.input_Form.Location.Y + 3);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 6, this.input_Form.Height - 6);
                            }
                        }
                        if (this.input_Form.FormBorderStyle == FormBorderStyle.FixedToolWindow || this.input_Form.FormBorderStyle == FormBorderStyle.SizableToolWindow)
                        {
                            if (this.input_Form.IsMdiChild == true)
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.PointToScreen(new Point(0, 0)).X, this.input_Form.PointToScreen(new Point(0, 0)).Y);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 16, this.input_Form.Height - 38);
                            }
                            else
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.Location.X + 3, this.input_Form.Location.Y + 3);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 6, this.input_Form.Height - 6);
                            }
                        }
                        if (this.input_Form.FormBorderStyle == FormBorderStyle.None)
                        {
                            if (this.input_Form.IsMdiChild == true)
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.PointToScreen(new Point(0, 0)).X, this.input_Form.PointToScreen(new Point(0, 0)).Y);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width, this.input_Form.Height);
                            }
                            else
                            {
                                this.private_frmOpacityLabel.Location = new Point(this.input_Form.Location.X + 3, this.input_Form.Location.Y + 3);
                                this.private_frmOpacityLabel.Size = new Size(this.input_Form.Width - 6, this.input_Form.Height - 6);
                            }
                        }

                    }

                    if (_IsOnlySuccessText == false)
                    {
                        this.private_frmOpacityLabel.label_Text.Text = _Text + System.Environment.NewLine + this.private_frmOpacityLabel.label_Text.Text;
                        this.private_frmOpacityLabel.label_Text.Refresh();
                    }
                    else
                    {
                        // An empty search targets the top line, the most recent message: "Saving"
                        // over "Loading" with SetStatus("done", true, "") becomes "Saving ...
                        // done" over "Loading".
                        if (_SuccessSearch == "")
                        {
                           string _SuccessSearch_Reduce = "";
                           bool isFirstRow = true;
                           // Splitting drops empty lines and every rebuilt line ends in a line
                           // break; an empty label yields no rows, so _Text is not shown at all.
                           foreach (string row in this.private_frmOpacityLabel.label_Text.Text.Split(new string[] { System.Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries))
                           {
                              if (isFirstRow == true)
                              {
                                    _SuccessSearch_Reduce = row + " ... " +  _Text + System.Environment.NewLine;
                              }
                              else
                              {
                                    _SuccessSearch_Reduce = _SuccessSearch_Reduce + row + System.Environment.NewLine;
                              }
                              isFirstRow = false;
                           }
                            this.private_frmOpacityLabel.label_Text.Text =_SuccessSearch_Reduce;
                            this.private_frmOpacityLabel.label_Text.Refresh();
                        }
                        else
                        {
                            // A non-empty or null search marks every line exactly equal to it, so
                            // duplicate lines all get the suffix; with no match the text is only
                            // rebuilt without empty lines.
                            string _SuccessSearch_Reduce = "";
                            foreach (string row in this.private_frmOpacityLabel.label_Text.Text.Split(new string[] { System.Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries))
                            {
                                // Exact, case-sensitive match, so a line already carrying a suffix
                                // no longer matches: "Saving" and "Loading" searched for "Loading"
                                // with "ok" give "Saving" and "Loading ... ok".
                                if (row == _SuccessSearch)
                                {
                                    _SuccessSearch_Reduce = _SuccessSearch_Reduce + row + " ... " + _Text + System.Environment.NewLine;
                                }
                                else
                                {
                                    _SuccessSearch_Reduce = _SuccessSearch_Reduce + row + System.Environment.NewLine;
                                }
                            }
                            this.private_frmOpacityLabel.label_Text.Text = _SuccessSearch_Reduce;
                            this.private_frmOpacityLabel.label_Text.Refresh();
                        }
                    }

                });

            }

            /// <summary>
            /// Closes the overlay from the calling thread, without Invoke; a later SetStatus sees
            /// Created false and builds a new overlay.
            /// </summary>
            public void CloseStatus()
            {
                if (this.private_frmOpacityLabel != null)
                {
                    this.private_frmOpacityLabel.Close();
                }
            }

        #endregion
    }
}
