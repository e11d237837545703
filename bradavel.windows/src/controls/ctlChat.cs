using System;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;

namespace bradavel.windows.controls{
    /// <summary>
    /// Chat Box
    /// </summary>
    public class ctlChat : Panel{

        /// <summary>
        /// when a new message is added to the chat box, this is set with the message box
        /// </summary>
        public RichTextBox return_LastMessage;

        /// <summary>
        /// Layout properties for local user. These are the color and fonts of the user
        /// </summary>
        public Color input_LocalUser_BackColor = ColorTranslator.FromHtml("#005801");
        public Font input_LocalUser_FontContent = new Font("Arial", 8.0f, FontStyle.Regular);
        public Color input_LocalUser_ForeColorContent = Color.White;
        public Font input_LocalUser_FontFooter = new Font("Arial", 8.0f, FontStyle.Regular);
        public Color input_LocalUser_ForeColorFooter = Color.Black;
        
        /// <summary>
        /// Layout properties for remote user. These are the color and fonts of the user
        /// </summary>
        public Color input_RemoteUser_BackColor = ColorTranslator.FromHtml("#008A00");
        public Font input_RemoteUser_FontContent = new Font("Arial", 8.0f, FontStyle.Regular);
        public Color input_RemoteUser_ForeColorContent = Color.White;
        public Font input_RemoteUser_FontFooter = new Font("Arial", 8.0f, FontStyle.Regular);
        public Color input_RemoteUser_ForeColorFooter = Color.Black;

        /// <summary>
        /// Background color
        /// </summary>
        public Color input_BackColor = Color.Black;

        /// <summary>
        /// layout
        /// </summary>
        public int input_MessageBoxVSpace = 10;
        public int input_MessageBoxHSpace = 15;
        private Color private_SystemLine_ForeColor = Color.Black;

        /// <summary>
        /// constructor
        /// </summary>
        public ctlChat() {
            // This uses the field's initial value; setting input_BackColor after construction does
            // not change the panel's colour.
            this.BackColor = input_BackColor;
            this.AutoScroll = true;
        }

        /// <summary>
        /// add a message to the chat
        /// </summary>
        /// <param name="_MessageType">message type</param>
        /// <param name="_MessageID">message ID</param>
        /// <param name="_Message">message content</param>
        /// <param name="_User">user</param>
        /// <param name="_OldMessage">true = message already read, shown in grey</param>
        /// <param name="_Created">creation date and time of the message</param>
        public void AddMessage(
            MessageType _MessageType,
            int _MessageID,
            string _Message,
            string _User,
            bool _OldMessage,
            DateTime _Created) {

            // create new message box
            RichTextBox _RichTextBox = new RichTextBox();

            // message properties
            _RichTextBox.Name = _MessageID.ToString();
            _RichTextBox.Tag = _MessageType;
            _RichTextBox.BorderStyle = BorderStyle.None;
            if (this.return_LastMessage != null) {
                // Bubbles are stacked by position: each new one is placed input_MessageBoxVSpace
                // below the bottom of the previous one. For example, Top 10 plus Height 40 plus 10
                // gives 60. This depends on return_LastMessage being the bubble added last.
                _RichTextBox.Top = this.input_MessageBoxVSpace + this.return_LastMessage.Top + this.return_LastMessage.Height;
            } else {
                _RichTextBox.Top = this.input_MessageBoxVSpace;
            }
            // Already read messages keep the content colour but use a fixed grey background. Any
            // MessageType other than LocalUser or RemoteUser gets no colour here.
            if (_OldMessage == false) {
                if (_MessageType == MessageType.RemoteUser) {
                    _RichTextBox.BackColor = this.input_RemoteUser_BackColor;
                    _RichTextBox.ForeColor = this.input_RemoteUser_ForeColorContent;
                }
                if (_MessageType == MessageType.LocalUser) {
                    _RichTextBox.BackColor = this.input_LocalUser_BackColor;
                    _RichTextBox.ForeColor = this.input_LocalUser_ForeColorContent;
                }
            } else {
                if (_MessageType == MessageType.RemoteUser) {
                    _RichTextBox.BackColor = ColorTranslator.FromHtml("#919191");
                    _RichTextBox.ForeColor = this.input_RemoteUser_ForeColorContent;
                }
                if (_MessageType == MessageType.LocalUser) {
                    _RichTextBox.BackColor = ColorTranslator.FromHtml("#626262");
                    _RichTextBox.ForeColor = this.input_LocalUser_ForeColorContent;
                }
            }
            _RichTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            // The handler is attached before the text is set so that the height follows the
            // content as it is filled in.
            _RichTextBox.ContentsResized += new ContentsResizedEventHandler(this._RichTextBox_ContentsResized);

            // message content
            int _i = 0;
            _RichTextBox.Text = _RichTextBox.Text + _Message + Environment.NewLine;
            _RichTextBox.Select(0, _RichTextBox.Text.Length);
            if (_MessageType == MessageType.LocalUser) {
                _RichTextBox.SelectionFont = this.input_LocalUser_FontContent;
                _RichTextBox.SelectionColor = this.input_LocalUser_ForeColorContent;
            }
            if (_MessageType == MessageType.RemoteUser) {
                _RichTextBox.SelectionFont = this.input_RemoteUser_FontContent;
                _RichTextBox.SelectionColor = this.input_RemoteUser_ForeColorContent;
            }
            // _i marks where the footer starts, so the footer can be styled separately from the
            // body.
            _i = _RichTextBox.Text.Length;

            // message footer
            _RichTextBox.Text = _RichTextBox.Text + _User + " " + _Created.ToShortDateString() + " " + _Created.ToLongTimeString();
            // The length goes past the end of the text, which the selection clips, so the
            // selection covers everything from _i to the end.
            _RichTextBox.Select(_i, _RichTextBox.Text.Length);
            if (_MessageType == MessageType.LocalUser) {
                _RichTextBox.SelectionFont = this.input_LocalUser_FontFooter;
                _RichTextBox.SelectionColor = this.input_LocalUser_ForeColorFooter;
            }
            if (_MessageType == MessageType.RemoteUser) {
                _RichTextBox.SelectionFont = this.input_RemoteUser_FontFooter;
                _RichTextBox.SelectionColor = this.input_RemoteUser_ForeColorFooter;
            }
            // Only the footer is right-aligned, because only the footer is selected at this point.
            _RichTextBox.SelectionAlignment = HorizontalAlignment.Right;

            // draw
            _RichTextBox_Resize(_RichTextBox, null);
            _RichTextBox.Resize += new EventHandler(_RichTextBox_Resize);
            this.Controls.Add(_RichTextBox);
            this.ScrollControlIntoView(_RichTextBox);

            // set last message
            this.return_LastMessage = _RichTextBox;
        }
        private void _RichTextBox_Resize(object sender, EventArgs e) {
            ((RichTextBox)sender).Width = Convert.ToInt32(Convert.ToDecimal(this.Width) / 100 * 80);
            // The unboxing cast assumes Tag holds a MessageType, which AddMessage sets.
            if ((MessageType)((RichTextBox)sender).Tag == MessageType.RemoteUser) {
                ((RichTextBox)sender).Left = this.input_MessageBoxHSpace;
            }
            if ((MessageType)((RichTextBox)sender).Tag == MessageType.LocalUser) {
                ((RichTextBox)sender).Left = this.Width - (((RichTextBox)sender).Width + this.input_MessageBoxHSpace);
            }
        }
        private void _RichTextBox_ContentsResized(object sender, ContentsResizedEventArgs e) {
            ((RichTextBox)sender).Height = e.NewRectangle.Height + 5;
        }

        /// <summary>
        /// empty chat box
        /// </summary>
        public void Clear() {
            // return_LastMessage is reset, so the next message is placed at the top again.
            // The removed controls are not disposed.
            this.Controls.Clear();
            this.return_LastMessage = null;
        }
        

    }


}
