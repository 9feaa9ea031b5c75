// Stand-in for a mail server: a small SMTP sink on a loopback port that accepts every mail with a
// recipient and keeps it as an .eml file in a folder, for runs and tests of the product's mail sending.
// Usage: SmtpSink.exe <port> <folder>
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

/// <summary>
/// Keeps mail instead of delivering it: each accepted message is written as an .eml file headed by
/// its MAIL and RCPT command lines, and nothing is relayed.
/// </summary>
static class Program
{
    static void Main(string[] args)
    {
        int port = args.Length > 0 ? int.Parse(args[0]) : 2525;
        string folder = args.Length > 1 ? args[1] : Path.Combine(Path.GetTempPath(), "smtpsink");
        Directory.CreateDirectory(folder);
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        while (true)
        {
            var client = listener.AcceptTcpClient();
            new Thread(() => Serve(client, folder)) { IsBackground = true }.Start();
        }
    }

    static void Serve(TcpClient client, string folder)
    {
        using (client)
        using (var stream = client.GetStream())
        using (var reader = new StreamReader(stream, new UTF8Encoding(false)))
        using (var writer = new StreamWriter(stream, new UTF8Encoding(false)) { NewLine = "\r\n", AutoFlush = true })
        {
            writer.WriteLine("220 localhost SMTP sink");
            var envelope = new StringBuilder();
            string line;
            while ((line = reader.ReadLine()) != null)
            {
                string verb = line.Split(' ')[0].ToUpperInvariant();
                switch (verb)
                {
                    case "EHLO":
                    case "HELO":
                        writer.WriteLine("250 localhost");
                        break;
                    case "MAIL":
                    case "RCPT":
                        envelope.AppendLine("X-Envelope: " + line);
                        writer.WriteLine("250 OK");
                        break;
                    case "DATA":
                        // As a mail server: no mail without a recipient.
                        if (!envelope.ToString().Contains("X-Envelope: RCPT")) { writer.WriteLine("503 5.5.1 Error: need RCPT command"); break; }
                        writer.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                        var data = new StringBuilder(envelope.ToString());
                        while ((line = reader.ReadLine()) != null && line != ".")
                            data.Append(line.StartsWith("..") ? line.Substring(1) : line).Append("\r\n");
                        string file = Path.Combine(folder, DateTime.Now.ToString("yyyyMMddHHmmssfff") + "-" + Guid.NewGuid().ToString("N") + ".eml");
                        File.WriteAllText(file + ".part", data.ToString());
                        File.Move(file + ".part", file);
                        envelope.Clear();
                        writer.WriteLine("250 OK");
                        break;
                    case "RSET":
                        envelope.Clear();
                        writer.WriteLine("250 OK");
                        break;
                    case "QUIT":
                        writer.WriteLine("221 Bye");
                        return;
                    // Any other command, STARTTLS and AUTH included, gets 250 without effect,
                    // where a mail server would start TLS, check credentials or reject unknown
                    // commands.
                    default:
                        writer.WriteLine("250 OK");
                        break;
                }
            }
        }
    }
}
