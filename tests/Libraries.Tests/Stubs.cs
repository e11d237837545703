using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;

namespace Libraries.Tests
{
    /// <summary>
    /// Where the tests find the stand-in servers that stubs/*/start.sh start, and what they stored.
    /// Each value is a setting: an environment variable of that name, else the local default.
    /// </summary>
    static class Stubs
    {
        public static string Setting(string name, string local)
        {
            return Environment.GetEnvironmentVariable(name) ?? local;
        }

        public static readonly int SmtpPort = int.Parse(Setting("LIBRARIES_TESTS_SMTP_PORT", "2525"));
        public static readonly string eCallURL = Setting("LIBRARIES_TESTS_ECALL_URL", "http://127.0.0.1:8125/eCall.asmx");
        public static readonly string SqlServer = Setting("LIBRARIES_TESTS_SQLSERVER", "Data Source=127.0.0.1,1433;User ID=sa;Password=briraRo");

        /// <summary>
        /// Folder var/&lt;name&gt; of the work tree, where a stand-in keeps what it received.
        /// </summary>
        public static string Received(string name)
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(folder, "briraRo.sln"))) folder = Path.GetDirectoryName(folder.TrimEnd('/'));
            return Path.Combine(folder, "var", name);
        }

        /// <summary>
        /// The texts of the stored files that contain the marker, waiting up to 20 seconds for
        /// the expected number.
        /// </summary>
        public static string[] WaitForFiles(string name, string marker, int count)
        {
            string[] found = new string[0];
            for (Stopwatch watch = Stopwatch.StartNew(); found.Length < count && watch.Elapsed.TotalSeconds < 20; Thread.Sleep(200))
            {
                found = Directory.GetFiles(Received(name)).Where(f => !f.EndsWith(".tmp")).Select(File.ReadAllText).Where(t => t.Contains(marker)).ToArray();
            }
            return found;
        }

        public static void Run(string file, string arguments)
        {
            using (Process process = Process.Start(new ProcessStartInfo(file, arguments) { UseShellExecute = false }))
            {
                process.WaitForExit();
                if (process.ExitCode != 0) throw new Exception(file + " " + arguments + " failed");
            }
        }
    }
}
