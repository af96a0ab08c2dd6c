using System;
using System.Linq;
using System.Net.Mail;
using BrameNo.LorveNo;
using BrameNo.EHCommon;
using System.Net.Security;
using System.Net;
using System.IO;
using System.Security.Cryptography.X509Certificates;

namespace BrameNo.Common
{
    /// <summary>
    /// E-laiško siuntimo failas.
    /// </summary>
    public static class MailSender
    {
        /// <summary>
        /// E-laiško siuntimas pagal nurodytus pašto parametrus ir laišką.
        /// </summary>
        public static string SendMailMsg(SendInfo sendInfoH, MailPars p , MailMsg m)
        {
            return SendMail(sendInfoH, p.Email, m.To, m.BCC, m.CC, m.Subject, m.Body, p.Host, p.Port, p.Username, p.Psw, p.SSL, m.Attachments, m.Priority);
        }

        /// <summary>
        /// E-laiško pačio siuntimo funkcija.
        /// </summary>
        /// <param name="sendInfoH">siuntimo eigos pranešimų gavėjas</param>
        /// <param name="from">kas siunčia laišką</param>
        /// <param name="to">kam siunčiamas laiškas, adresatas</param>
        /// <param name="bcc">kam kopija slaptai siunčiamas laiškas</param>
        /// <param name="cc">kam kopija siunčiamas laiškas</param>
        /// <param name="subject">e-laiško tema</param>
        /// <param name="body">e-laiško tekstas</param>
        /// <param name="host">SMTP serveris</param>
        /// <param name="port">SMTP serverio portas</param>
        /// <param name="user">SMTP serverio vartotojas</param>
        /// <param name="password">SMTP serverio slaptažodis</param>
        /// <param name="enableSSL">ar SSL saugumo protokolas naudojamas</param>
        /// <param name="attachFiles">el. laiško priedai</param>
        /// <param name="priority">el. laiško svarba</param>
        /// <returns>el. laiško siuntimo statusas: "OK" - kai nenustatytos klaidos; jei nustatytos klaidos, grąžinamas klaidų aprašas</returns>
            public static string SendMail(SendInfo sendInfoH, string from, string[] to, string[] bcc, string[] cc, string subject, string body, string host, int port, string user, string password, bool enableSSL, string[] attachFiles, string priority)
        {
            string err_str = "";

            try
            {
                // Progress messages are optional. A null receiver just skips them.
                if (sendInfoH != null) sendInfoH.SendText(Program.TranslateText("SEMAIL", "Prašome palaukti, vykdomas el. laiško siuntimas..."));

                //kuriame laiško objektą, pridedant reikšmes
                // The message, its attachments and the client are disposed when the method
                // returns, also after an error or a missing file, so the attached files are closed.
                using MailMessage message = new MailMessage();
                using AttachmentCollection attachments = message.Attachments;

                // Here to must not be null and no element may be null, or the catch returns the
                // exception text. Empty entries are skipped.
                for (int i = 0; i < to.Length; i++)
                {
                    if (to[i].Length > 0) message.To.Add(to[i]);
                }

                // An invalid sender address throws and is reported through the catch rather than
                // returned as "OK".
                MailAddress fromMail = new MailAddress(from); //nurodome, kas siunčia laišką
                message.From = fromMail;

                if (bcc != null)
                {
                    //jei neperduota, ar parduota blogų, neegzistuojančių reikšmių, statuso nekeičiamas
                    for (int i = 0; i < bcc.Length; i++)
                    {
                        if (bcc[i].Length > 0) message.Bcc.Add(bcc[i]);
                    }
                }

                if (cc != null)
                {
                    //jei neperduota, ar parduota blogų, neegzistuojančių reikšmių, statuso nekeičiamas
                    for (int i = 0; i < cc.Length; i++)
                    {
                        if (cc[i].Length > 0) message.CC.Add(cc[i]);
                    }
                }

                message.Subject = subject; //el. laiško tema
                message.Body = body; //el. laiško tekstas

                // A null priority leaves the MailMessage default. Any unknown text maps to Normal,
                // and the comparison ignores case.
                if (priority != null)
                {
                    switch (priority.ToUpper())
                    {
                        case "HIGH": message.Priority = MailPriority.High; break;
                        case "LOW": message.Priority = MailPriority.Low; break;
                        case "NORMAL": message.Priority = MailPriority.Normal; break;
                        default: message.Priority = MailPriority.Normal; break;
                    }
                }

                if (attachFiles != null)
                {
                    for (int i = 0; i < attachFiles.Length; i++)
                    {
                        // The first missing file stops the send and returns its name.
                        if (File.Exists(attachFiles[i]))
                        {
                            Attachment attachment = new Attachment(attachFiles[i]);
                            message.Attachments.Add(attachment);
                        }
                        else
                        {
                            // The receiver gets the same message that is returned.
                            if (sendInfoH != null) sendInfoH.SendText(Program.TranslateText("FNF", "Nerastas failas")+": " + attachFiles[i].ToString());
                            err_str = Program.TranslateText("FNF", "Nerastas failas") + ": " + attachFiles[i].ToString();
                            return err_str;
                        }
                    }
                }

                // This sets a process-wide setting, so every later HTTPS or SMTP connection in the
                // application is limited to TLS 1.2.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

                //nurodome prisijungimo informaciją: smtp-serveris ir portas
                using SmtpClient client = new SmtpClient(host, port);

                //nurodome prisijungimui naudojamą vartotoją
                NetworkCredential credentials = new NetworkCredential(user, password);
                client.Credentials = credentials;

                //jei naudojamas SSL, tikrinamas serverio sertifikatas
                if (enableSSL)
                {
                    client.EnableSsl = true;


                    // This callback is process-wide too and is replaced on every SSL send. It
                    // accepts a server certificate only when there are no policy errors.
                    ServicePointManager.ServerCertificateValidationCallback = delegate(object s, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors) { return sslPolicyErrors == SslPolicyErrors.None; };

                } else
                    client.EnableSsl = false;

                client.DeliveryMethod = SmtpDeliveryMethod.Network; //transporto metodas

                // Send is synchronous, so the UI thread blocks until the server answers or the
                // client times out.
                client.Send(message); //e-laiško siuntimas

                if (sendInfoH != null) sendInfoH.SendText(Program.TranslateText("SEMAILSUC", "El. laiškas išsiųstas sėkmingai."));


            }
            catch (Exception e)
            {
                // err_str is still empty here, because the file-missing path returns before
                // reaching this point. The result is the exception message plus the inner message
                // in brackets, for example "Failure sending mail. (Unable to connect to the remote
                // server)".
                err_str = err_str + e.Message;
                //pridedam vidinės klaidos pranešimą, jei jis yra
                try
                {
                    Exception ex = e.InnerException;
                    if (ex != null)
                        err_str = err_str + " (" + ex.Message + ")";
                }
                catch { }

                return err_str;
            }

            // Callers test for this exact string. Any other value is an error description.
            return "OK";
        }
    }

    
}
