// Stand-in for the SMTP server that bradavel.email.smtp.clsSMTP.SendMail sends to: accepts
// every mail on 127.0.0.1 and stores it, envelope lines first, as a .eml file in a folder, so a
// test can read it back. Usage: Smtp <port> <folder>
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;

class Program
{
    static void Main(string[] args)
    {
        int port = int.Parse(args[0]);
        string folder = Path.GetFullPath(args[1]);
        Directory.CreateDirectory(folder);

        TcpListener listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        while (true)
        {
            TcpClient client = listener.AcceptTcpClient();
            Task.Run(() => Serve(client, folder));
        }
    }

    static void Serve(TcpClient client, string folder)
    {
        try
        {
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                StreamReader reader = new StreamReader(stream, Encoding.Latin1);
                StreamWriter writer = new StreamWriter(stream, Encoding.Latin1) { NewLine = "\r\n", AutoFlush = true };
                StringBuilder envelope = new StringBuilder();
                writer.WriteLine("220 127.0.0.1 SMTP stand-in ready");

                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    string command = (line.Length > 4 ? line.Substring(0, 4) : line).ToUpperInvariant();
                    if (command == "EHLO") { writer.WriteLine("250-127.0.0.1"); writer.WriteLine("250 8BITMIME"); }
                    else if (command == "MAIL") { envelope.Clear(); envelope.Append("X-Envelope-From: ").Append(line.Substring(10).Trim()).Append("\r\n"); writer.WriteLine("250 OK"); }
                    else if (command == "RCPT") { envelope.Append("X-Envelope-To: ").Append(line.Substring(8).Trim()).Append("\r\n"); writer.WriteLine("250 OK"); }
                    else if (command == "DATA")
                    {
                        writer.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                        StringBuilder mail = new StringBuilder(envelope.ToString());
                        while ((line = reader.ReadLine()) != null && line != ".")
                        {
                            mail.Append(line.StartsWith("..") ? line.Substring(1) : line).Append("\r\n");
                        }
                        string name = DateTime.UtcNow.ToString("yyyyMMddHHmmssfff") + "_" + Guid.NewGuid().ToString("N");
                        File.WriteAllText(Path.Combine(folder, name + ".tmp"), mail.ToString(), Encoding.Latin1);
                        File.Move(Path.Combine(folder, name + ".tmp"), Path.Combine(folder, name + ".eml"));
                        writer.WriteLine("250 OK stored as " + name + ".eml");
                    }
                    else if (command == "QUIT") { writer.WriteLine("221 Bye"); return; }
                    else if (command == "HELO" || command == "RSET" || command == "NOOP") { writer.WriteLine("250 OK"); }
                    else { writer.WriteLine("502 Command not implemented"); }
                }
            }
        }
        catch (IOException)
        {
        }
    }
}
