/*
 * Reads a video file into memory or grabs a single frame from it through NReco's FFMpegConverter,
 * returned either as a Bitmap or as encoded image bytes in a MemoryStream. Each call builds its
 * own converter and stream, so the methods share no state.
 */
using System;
using System.Drawing;
using System.IO;
using System.Resources;
using NReco.VideoConverter;
using bradavel.references;
using bradavel.foundation;
using bradavel.resources;

namespace bradavel.misc.video {
    public class clsVideo
    {
        public MemoryStream GetFileAsMemoryStream(string _PathFile)
        {
            MemoryStream ms = new MemoryStream();
            using (FileStream file = File.OpenRead(_PathFile))
            {
                file.CopyTo(ms);
            }
            // After CopyTo the stream sits at its end, so a caller must set Position to 0 before
            // reading it.
            return (ms);
        }
        public Bitmap GetThumbnail( string _PathFile, float _VideoPosition = 0)
        {
            NReco.VideoConverter.FFMpegConverter FFmpeg = new NReco.VideoConverter.FFMpegConverter();
            MemoryStream thumbStream = new MemoryStream();
            // Zero selects the overload without a frame time; any other value is passed as the
            // frame time.
            if(_VideoPosition==0)
            {
                FFmpeg.GetVideoThumbnail(_PathFile, thumbStream);
            }
            else
            {
                FFmpeg.GetVideoThumbnail(_PathFile, thumbStream, _VideoPosition);
            }
            // Rewinds so Bitmap decodes from the first byte.
            thumbStream.Position = 0;
            return new Bitmap(thumbStream);
        }
        public MemoryStream GetThumbnailAsMemoryStream(string _PathFile, float _VideoPosition = 0)
        {
            NReco.VideoConverter.FFMpegConverter FFmpeg = new NReco.VideoConverter.FFMpegConverter();
            MemoryStream thumbStream = new MemoryStream();
            if (_VideoPosition == 0)
            {
                FFmpeg.GetVideoThumbnail(_PathFile, thumbStream);
            }
            else
            {
                FFmpeg.GetVideoThumbnail(_PathFile, thumbStream, _VideoPosition);
            }
            // Returned without rewinding.
            return thumbStream;

        }
    }
}
