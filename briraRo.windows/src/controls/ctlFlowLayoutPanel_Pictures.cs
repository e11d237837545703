/*
 * Shows the thumbnails of the pictures attached to an exam, question, answer or help. Load
 * disposes the previous images and boxes, then downloads each thumbnail synchronously from its
 * URL, decodes it into a Bitmap and sizes a PictureBox to it, keeping the picture object in Tag.
 * Double-clicking a thumbnail opens frmPicture modally in SHOW mode with the full-size picture URL
 * and the picture foreign-key attribute chosen from the parent type saved by Load. Parent types
 * other than the four handled leave the panel empty.
 */
using briraRo.data.answer;
using briraRo.data.exam;
using briraRo.data.help;
using briraRo.data.picture;
using briraRo.data.question;
using briraRo.windows.forms;
using bradavel.foundation;
using bradavel.languages.foundation;
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Net;

namespace briraRo.windows.controls
{
    public class ctlFlowLayoutPanel_Pictures : FlowLayoutPanel
    {
        private Form private_ParentForm = null;
        private clsLanguages private_clsLanguages = new clsLanguages();
        private string private_ParentClassType = "";


        //########################################################################################


        public void Load(object _ParentClass, Form _ParentForm)
        {
            private_ParentForm = _ParentForm;
            private_ParentClassType = _ParentClass.GetType().FullName;

            // Disposing a control removes it from this panel's Controls collection, so walking
            // from the last index down keeps the remaining indices valid.
            for (int i = Controls.Count - 1; i >= 0; i--)
            {
                PictureBox _OldPictureBox = Controls[i] as PictureBox;
                if (_OldPictureBox != null && _OldPictureBox.Image != null)
                {
                    // The image is taken off the box before it is disposed, so the box no longer
                    // refers to a disposed image.
                    Image _OldImage = _OldPictureBox.Image;
                    _OldPictureBox.Image = null;
                    _OldImage.Dispose();
                }
                Controls[i].Dispose();
            }
            // Clear empties whatever the loop left in the collection before the new thumbnails are
            // added.
            Controls.Clear();

            clsPicture _clsPicture = null;
            PictureBox _PictureBox = null;

            if (private_ParentClassType == "briraRo.data.exam.clsExam")
            {
                foreach (clsPicture _Picture in ((clsExam)_ParentClass).Pictures)
                {
                    _clsPicture = _Picture;

                    _PictureBox = new PictureBox();
                    // The download runs on the calling thread; a failing download or decode throws
                    // out of Load, leaving the thumbnails already added in place. The MemoryStream
                    // stays open, which GDI+ needs for the lifetime of a Bitmap built from a
                    // stream.
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsPicture.PictureThumbnailURLComplete)));
                    // The box takes the thumbnail's pixel size, so a 120 x 90 thumbnail gives a
                    // 120 x 90 box.
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsPicture;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }

            if (private_ParentClassType == "briraRo.data.question.clsQuestion")
            {
                foreach (clsPicture _Picture in ((clsQuestion)_ParentClass).Pictures)
                {
                    _clsPicture = _Picture;

                    _PictureBox = new PictureBox();
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsPicture.PictureThumbnailURLComplete)));
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsPicture;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }

            if (private_ParentClassType == "briraRo.data.answer.clsAnswer")
            {
                foreach (clsPicture _Picture in ((clsAnswer)_ParentClass).Pictures)
                {
                    _clsPicture = _Picture;

                    _PictureBox = new PictureBox();
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsPicture.PictureThumbnailURLComplete)));
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsPicture;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }

            // Help objects carry pictures too, so this panel accepts four parent types where the
            // help panel accepts three.
            if (private_ParentClassType == "briraRo.data.help.clsHelp")
            {
                foreach (clsPicture _Picture in ((clsHelp)_ParentClass).Pictures)
                {
                    _clsPicture = _Picture;

                    _PictureBox = new PictureBox();
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsPicture.PictureThumbnailURLComplete)));
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsPicture;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }
        }

        //########################################################################################
        private void _PictureBox_DoubleClick(object sender, EventArgs e)
        {
            frmPicture _frmPicture = new frmPicture();
            _frmPicture.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            _frmPicture.ShowInTaskbar = false;
            _frmPicture.input_Parent = private_ParentForm;
            _frmPicture.input_DoCenterForm = true;
            _frmPicture.input_ActionType = "SHOW";


            // Each branch sets the picture table's foreign-key column for the parent type saved by
            // Load.
            if (private_ParentClassType == "briraRo.data.exam.clsExam")
            {
                _frmPicture.input_PictureFKAttribute = data._Variables.static_attribute_Pictures_FK_Exam;
            }
            if (private_ParentClassType == "briraRo.data.question.clsQuestion")
            {
                _frmPicture.input_PictureFKAttribute = data._Variables.static_attribute_Pictures_FK_Question;
            }
            if (private_ParentClassType == "briraRo.data.answer.clsAnswer")
            {
                _frmPicture.input_PictureFKAttribute = data._Variables.static_attribute_Pictures_FK_Answer;
            }
            if (private_ParentClassType == "briraRo.data.help.clsHelp")
            {
                _frmPicture.input_PictureFKAttribute = data._Variables.static_attribute_Pictures_FK_Help;
            }

            // The viewer gets the full-size picture URL, not the thumbnail URL used in the panel.
            _frmPicture.input_PictureURL = ((clsPicture)((PictureBox)sender).Tag).PictureURLComplete;

            _frmPicture.Text = private_clsLanguages.GetText("global.Show", bradavel.foundation._Variables.static_LanguageNamespace, "Show");

            // ShowDialog blocks until the picture window is closed.
            _frmPicture.ShowDialog();
        }
    }

}
