using System;
using System.IO;

namespace bradavel.foundation.messaging
{
    public class clsMessaging
    {
        private static readonly object private_Lock = new object();

        /// <summary>
        /// Appends an error to the log file _Variables.static_Name + ".log" in the user's local
        /// application data folder, below _Variables.static_Company\_Variables.static_Product.
        /// The entries are laid out as the DebugInfo viewer of bradavel.admin reads them: a dashed
        /// line, then one line each for an id, the date and time, the message, and then the
        /// source and the stack trace; the file starts and every entry ends with the dashed line.
        /// </summary>
        public static void WriteErrorLog(string _Message, string _StackTrace, string _Source)
        {
            string _LogPath = Path.Combine(Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), _Variables.static_Company), _Variables.static_Product), _Variables.static_Name + ".log");
            string _Separator = "------------------------------------------------------------";

            lock (private_Lock)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(_LogPath));

                string _Entry = File.Exists(_LogPath) ? "" : _Separator + Environment.NewLine;
                _Entry += _Generic.GetGUID() + Environment.NewLine;
                _Entry += DateTime.Now.ToString() + Environment.NewLine;
                _Entry += (_Message ?? "").Replace(Environment.NewLine, " ") + Environment.NewLine;
                _Entry += _Source + Environment.NewLine;
                _Entry += _StackTrace + Environment.NewLine;
                _Entry += _Separator + Environment.NewLine;

                File.AppendAllText(_LogPath, _Entry);
            }
        }
    }
}
