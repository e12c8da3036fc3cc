// Stand-in for a mail server: an SMTP server on loopback (default 127.0.0.1:2525) for System.Net.Mail.SmtpClient.
// It answers greeting, EHLO/HELO, MAIL FROM, RCPT TO, DATA (with dot-unstuffing), RSET, NOOP and QUIT, and
// 5xx to anything else; it offers no AUTH or STARTTLS. Each message received is written as it came (the DATA
// text, CRLF lines) to <folder>/smtp-<n>.eml, where <folder> is the environment variable WELLERIO_OFFICE_OUT
// (default: <system temp>/office-out) and <n> is the first free number there. Delivers nothing further.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SmtpStandIn
{
    static class Program
    {
        static void Main(string[] a)
        {
            int port = 2525;
            for (int i = 0; i + 1 < a.Length; i += 2)
                if (a[i] == "--port") port = int.Parse(a[i + 1]);
            var l = new TcpListener(IPAddress.Loopback, port);
            l.Start();
            Console.WriteLine($"SMTP stand-in on 127.0.0.1:{port}, messages to {OfficeOut.Folder}");
            while (true)
            {
                var c = l.AcceptTcpClient();
                new Thread(() => Session(c)) { IsBackground = true }.Start();
            }
        }

        // One connection: commands line by line; Latin-1 keeps the message's bytes as they came.
        static void Session(TcpClient c)
        {
            using (c)
            using (var s = c.GetStream())
            using (var r = new StreamReader(s, Encoding.Latin1))
            using (var w = new StreamWriter(s, Encoding.Latin1) { NewLine = "\r\n", AutoFlush = true })
            {
                string from = null; int rcpts = 0; bool greeted = false;
                w.WriteLine("220 localhost welleRio SMTP stand-in ready");
                string line;
                while ((line = r.ReadLine()) != null)
                {
                    string cmd = line.Split(' ')[0].ToUpperInvariant();
                    string arg = line.Length > cmd.Length ? line.Substring(cmd.Length).Trim() : "";
                    switch (cmd)
                    {
                        case "EHLO":
                        case "HELO":
                            greeted = true; from = null; rcpts = 0;
                            w.WriteLine("250 localhost");
                            break;
                        case "MAIL":
                            if (!greeted || from != null) { w.WriteLine("503 Bad sequence of commands"); break; }
                            if (!arg.StartsWith("FROM:", StringComparison.OrdinalIgnoreCase)) { w.WriteLine("501 Syntax: MAIL FROM:<address>"); break; }
                            from = arg.Substring(5).Trim();
                            w.WriteLine("250 OK");
                            break;
                        case "RCPT":
                            if (from == null) { w.WriteLine("503 Bad sequence of commands"); break; }
                            if (!arg.StartsWith("TO:", StringComparison.OrdinalIgnoreCase)) { w.WriteLine("501 Syntax: RCPT TO:<address>"); break; }
                            rcpts++;
                            w.WriteLine("250 OK");
                            break;
                        case "DATA":
                            if (rcpts == 0) { w.WriteLine("503 Bad sequence of commands"); break; }
                            w.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                            var msg = new StringBuilder();
                            while ((line = r.ReadLine()) != null && line != ".")
                                msg.Append(line.StartsWith(".") ? line.Substring(1) : line).Append("\r\n");
                            if (line == null) return;
                            string path = OfficeOut.NewFile("smtp", ".eml");
                            File.WriteAllText(path, msg.ToString(), Encoding.Latin1);
                            Console.WriteLine($"message from {from} to {rcpts} recipient(s): {path}");
                            from = null; rcpts = 0;
                            w.WriteLine("250 OK queued as " + Path.GetFileName(path));
                            break;
                        case "RSET":
                            from = null; rcpts = 0;
                            w.WriteLine("250 OK");
                            break;
                        case "NOOP":
                            w.WriteLine("250 OK");
                            break;
                        case "QUIT":
                            w.WriteLine("221 Bye");
                            return;
                        default:
                            w.WriteLine("500 Command not recognized");
                            break;
                    }
                }
            }
        }
    }
}
