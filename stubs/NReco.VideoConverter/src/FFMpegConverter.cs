// Stand-in for NReco.VideoConverter.FFMpegConverter (NReco Video Converter, which ships a Windows
// ffmpeg.exe): runs the ffmpeg program found on the PATH (Debian package ffmpeg) and copies its
// JPEG output into the caller's stream.
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Threading.Tasks;

namespace NReco.VideoConverter
{
    public class FFMpegConverter
    {
        // The ffmpeg program that is run, looked up on the PATH.
        private const string FFMpegExeName = "ffmpeg";

        /// <summary>Writes the first frame of the video as a JPEG image into the stream.</summary>
        public void GetVideoThumbnail(string inputFile, Stream outputJpegStream)
        {
            GetVideoThumbnail(inputFile, outputJpegStream, null);
        }

        /// <summary>
        /// Writes the frame at frameTime seconds (the first frame when null) as a JPEG image into
        /// the stream.
        /// </summary>
        public void GetVideoThumbnail(string inputFile, Stream outputJpegStream, float? frameTime)
        {
            string seek = frameTime.HasValue ? "-ss " + frameTime.Value.ToString(CultureInfo.InvariantCulture) + " " : "";
            ProcessStartInfo startInfo = new ProcessStartInfo(FFMpegExeName,
                "-nostdin -loglevel error " + seek + "-i \"" + inputFile.Replace("\"", "\\\"") + "\" -frames:v 1 -an -f mjpeg pipe:1")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                CreateNoWindow = true
            };

            using (Process ffmpeg = Process.Start(startInfo))
            {
                Task<string> errors = ffmpeg.StandardError.ReadToEndAsync();
                MemoryStream jpeg = new MemoryStream();
                ffmpeg.StandardOutput.BaseStream.CopyTo(jpeg);
                ffmpeg.WaitForExit();

                if (ffmpeg.ExitCode != 0)
                    throw new FFMpegException(errors.Result);
                // ffmpeg ends without error and without a frame when the time lies past the end.
                if (jpeg.Length == 0)
                    throw new FFMpegException("ffmpeg wrote no frame for '" + inputFile + "'");

                jpeg.Position = 0;
                jpeg.CopyTo(outputJpegStream);
            }
        }
    }

    public class FFMpegException : Exception
    {
        public FFMpegException(string message) : base(message)
        {
        }
    }
}
