/*
 * Plays the server side of SMTP on a loopback port so tests can check what the program mails. A
 * background thread accepts one connection at a time, answers commands with success codes and
 * records recipients and message text. Each completed DATA block becomes one Mail in Mails.
 * Disposing stops the listener, which ends that thread.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace FendezoTests
{
    /// <summary>
    /// A loopback SMTP server for the tests: takes every mail and keeps its envelope and data.
    /// </summary>
    public sealed class SmtpListener : IDisposable
    {
        public class Mail
        {
            public List<string> Recipients = new List<string>();
            public string Data = "";
        }

        /// <summary>
        /// Port 0 lets the system choose a free port; Port reads it back from the bound endpoint,
        /// so it only has a value after Start in the constructor.
        /// </summary>
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        public readonly List<Mail> Mails = new List<Mail>();
        public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

        public SmtpListener()
        {
            listener.Start();
            // A background thread, so the test process can exit while it is still blocked in
            // AcceptTcpClient.
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private void Serve()
        {
            try
            {
                while (true)
                {
                    using (TcpClient client = listener.AcceptTcpClient())
                    using (NetworkStream stream = client.GetStream())
                    {
                        StreamReader reader = new StreamReader(stream, Encoding.ASCII);
                        StreamWriter writer = new StreamWriter(stream, Encoding.ASCII) { AutoFlush = true, NewLine = "\r\n" };
                        writer.WriteLine("220 localhost");
                        Mail mail = new Mail();
                        string line;
                        while ((line = reader.ReadLine()) != null)
                        {
                            // Commands matched by none of the verbs below, such as MAIL or RSET,
                            // just get 250 OK.
                            string verb = line.Split(' ')[0].ToUpperInvariant();
                            // One WriteLine sends both lines of the multiline EHLO reply.
                            if (verb == "EHLO") writer.WriteLine("250-localhost\r\n250 OK");
                            else if (verb == "RCPT") { mail.Recipients.Add(line.Substring(line.IndexOf(':') + 1).Trim(' ', '<', '>')); writer.WriteLine("250 OK"); }
                            else if (verb == "DATA")
                            {
                                writer.WriteLine("354 go");
                                // Reads lines until a lone dot ends the message; the dot itself is
                                // not stored.
                                StringBuilder data = new StringBuilder();
                                while ((line = reader.ReadLine()) != null && line != ".") data.AppendLine(line);
                                mail.Data = data.ToString();
                                // Locked because the test thread reads Mails; a fresh Mail follows
                                // so a second message on the same connection keeps its own
                                // recipients.
                                lock (Mails) Mails.Add(mail);
                                mail = new Mail();
                                writer.WriteLine("250 queued");
                            }
                            else if (verb == "QUIT") { writer.WriteLine("221 bye"); break; }
                            else writer.WriteLine("250 OK");
                        }
                    }
                }
            }
            catch (Exception) { }
        }

        public void Dispose()
        {
            // Stopping the listener makes the blocked AcceptTcpClient throw, and the catch in
            // Serve ends the thread quietly.
            listener.Stop();
        }
    }
}
