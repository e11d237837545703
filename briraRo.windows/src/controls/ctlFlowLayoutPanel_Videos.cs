/*
 * Shows a thumbnail image for every video attached to an exam, question, answer or help, as
 * PictureBoxes that carry their video object in Tag. Load disposes the previous images and boxes,
 * then downloads each video thumbnail synchronously and sizes the box to it. Double-clicking a
 * thumbnail opens frmVideo modally in SHOW mode with the video's URL and the video foreign-key
 * attribute chosen from the parent type saved by Load. Other parent types leave the panel empty.
 */
using briraRo.data.answer;
using briraRo.data.exam;
using briraRo.data.help;
using briraRo.data.question;
using briraRo.data.video;
using briraRo.windows.forms;
using bradavel.foundation;
using bradavel.languages.foundation;
using System;
using System.Drawing;
using System.IO;
using System.Net;
using System.Windows.Forms;

namespace briraRo.windows.controls
{
    public class ctlFlowLayoutPanel_Videos : FlowLayoutPanel
    {
        private Form private_ParentForm = null;
        private clsLanguages private_clsLanguages = new clsLanguages();
        private string private_ParentClassType = "";


        //########################################################################################


        public void Load(object _ParentClass, Form _ParentForm)
        {
            private_ParentForm = _ParentForm;
            private_ParentClassType = _ParentClass.GetType().FullName;

            // The loop runs backwards because disposing a control removes it from this panel's
            // Controls collection, which would shift later indices in a forward loop.
            for (int i = Controls.Count - 1; i >= 0; i--)
            {
                PictureBox _OldPictureBox = Controls[i] as PictureBox;
                if (_OldPictureBox != null && _OldPictureBox.Image != null)
                {
                    // The box's image is cleared before the image is disposed, so no box keeps a
                    // disposed image.
                    Image _OldImage = _OldPictureBox.Image;
                    _OldPictureBox.Image = null;
                    _OldImage.Dispose();
                }
                Controls[i].Dispose();
            }
            // Clear empties whatever is left after the dispose loop.
            Controls.Clear();

            clsVideo _clsVideo = null;
            PictureBox _PictureBox = null;

            if (private_ParentClassType == "briraRo.data.exam.clsExam")
            {
                foreach (clsVideo _Video in ((clsExam)_ParentClass).Videos)
                {
                    _clsVideo = _Video;

                    _PictureBox = new PictureBox();
                    // Only the thumbnail image is fetched here, on the calling thread; a failed
                    // download or an undecodable image throws out of Load with the earlier
                    // thumbnails already in the panel. The stream stays open, which GDI+ needs for
                    // a Bitmap built from it.
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsVideo.VideoThumbnailURLComplete)));
                    // Each box matches its thumbnail's pixel size, e.g. a 160 x 90 thumbnail gives
                    // a 160 x 90 box.
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsVideo;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }

            if (private_ParentClassType == "briraRo.data.question.clsQuestion")
            {
                foreach (clsVideo _Video in ((clsQuestion)_ParentClass).Videos)
                {
                    _clsVideo = _Video;

                    _PictureBox = new PictureBox();
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsVideo.VideoThumbnailURLComplete)));
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsVideo;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }

            if (private_ParentClassType == "briraRo.data.answer.clsAnswer")
            {
                foreach (clsVideo _Video in ((clsAnswer)_ParentClass).Videos)
                {
                    _clsVideo = _Video;

                    _PictureBox = new PictureBox();
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsVideo.VideoThumbnailURLComplete)));
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsVideo;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }

            if (private_ParentClassType == "briraRo.data.help.clsHelp")
            {
                foreach (clsVideo _Video in ((clsHelp)_ParentClass).Videos)
                {
                    _clsVideo = _Video;

                    _PictureBox = new PictureBox();
                    _PictureBox.Image = new Bitmap(new MemoryStream(new WebClient().DownloadData(_clsVideo.VideoThumbnailURLComplete)));
                    _PictureBox.Size = new Size(_PictureBox.Image.Width, _PictureBox.Image.Height);
                    _PictureBox.Tag = _clsVideo;
                    _PictureBox.DoubleClick += _PictureBox_DoubleClick;
                    Controls.Add(_PictureBox);
                }
            }
        }

        //########################################################################################
        private void _PictureBox_DoubleClick(object sender, EventArgs e)
        {
            frmVideo _frmVideo = new frmVideo();
            _frmVideo.FormBorderStyle = FormBorderStyle.SizableToolWindow;
            _frmVideo.ShowInTaskbar = false;
            _frmVideo.input_Parent = private_ParentForm;
            _frmVideo.input_DoCenterForm = true;
            _frmVideo.input_ActionType = "SHOW";


            // Each branch sets the video table's foreign-key column for the parent type saved by
            // Load.
            if (private_ParentClassType == "briraRo.data.exam.clsExam")
            {
                _frmVideo.input_VideoFKAttribute = data._Variables.static_attribute_Videos_FK_Exam;
            }
            if (private_ParentClassType == "briraRo.data.question.clsQuestion")
            {
                _frmVideo.input_VideoFKAttribute = data._Variables.static_attribute_Videos_FK_Question;
            }
            if (private_ParentClassType == "briraRo.data.answer.clsAnswer")
            {
                _frmVideo.input_VideoFKAttribute = data._Variables.static_attribute_Videos_FK_Answer;
            }
            if (private_ParentClassType == "briraRo.data.help.clsHelp")
            {
                _frmVideo.input_VideoFKAttribute = data._Variables.static_attribute_Videos_FK_Help;
            }

            // The viewer gets the video's own URL, not the thumbnail URL shown in the panel.
            _frmVideo.input_VideoURL = ((clsVideo)((PictureBox)sender).Tag).VideoURLComplete;

            _frmVideo.Text = private_clsLanguages.GetText("global.Show", bradavel.foundation._Variables.static_LanguageNamespace, "Show");

            // ShowDialog blocks until the video window is closed.
            _frmVideo.ShowDialog();
        }
    }

}
