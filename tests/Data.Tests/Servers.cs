using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Net.Sockets;
using System.Threading;

namespace Data.Tests
{
    /// <summary>
    /// Where the tests find the database services (started by stubs/SqlServer/start.sh). Each
    /// value is a setting: an environment variable of that name, else the local default.
    /// </summary>
    static class Servers
    {
        public static string Setting(string name, string local)
        {
            return Environment.GetEnvironmentVariable(name) ?? local;
        }

        public static readonly string Host = Setting("DATA_TESTS_HOST", "127.0.0.1");

        private static readonly Dictionary<int, bool> reached = new Dictionary<int, bool>();

        /// <summary>Waits up to two minutes for a service to accept connections, once per port.</summary>
        public static void WaitFor(int port)
        {
            lock (reached)
            {
                bool ok;
                if (reached.TryGetValue(port, out ok))
                {
                    if (ok) return;
                    throw new SocketException((int)SocketError.ConnectionRefused);
                }
                reached[port] = false;
                Stopwatch watch = Stopwatch.StartNew();
                while (true)
                {
                    try
                    {
                        using (TcpClient client = new TcpClient(Host, port)) { reached[port] = true; return; }
                    }
                    catch (SocketException)
                    {
                        if (watch.Elapsed > TimeSpan.FromMinutes(2)) throw;
                        Thread.Sleep(1000);
                    }
                }
            }
        }
    }
}
