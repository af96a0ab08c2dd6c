/*
 * Sends one email over SMTP and reports the outcome as a string: "OK" on success, otherwise a
 * missing-file message or the text of the caught exception. SendMailMsg takes the account settings
 * from MailPars and the message fields from MailMsg and passes them to SendMail. When a SendInfo
 * is given, it receives progress text before sending, on a missing file and after success. Every
 * failure inside the try block is returned as text and is not thrown to the caller.
 */
using System;
using System.Linq;
using System.Net.Mail;
using BrameNo.LorveNo;
using BrameNo.EHCommon;
using System.Net;

namespace BrameNo.Common
{
    public static class MailSender
    {
        public static string SendMailMsg(SendInfo sendInfoH, MailPars p, MailMsg m)
        {
            return SendMail(sendInfoH, p.Email, m.To, m.BCC, m.CC, m.Subject, m.Body,
                p.Host, p.Port, p.Username, p.Psw, p.SSL, m.Attachments);
        }
        public static string SendMail(SendInfo sendInfoH, string from, string[] to, string[] bcc, string[] cc, string subject, string body, string host, int port, string user, string password, bool enableSSL, string[] attachFiles)
        {
            string msgE = "";
            try
            {
                if (sendInfoH != null) sendInfoH.SendText("Prašome palaukti, vykdomas el. laiško siuntimas...");

                // The message, its attachments and the client are disposed when the method
                // returns, also after an error or a missing file, so the attached files are closed.
                using MailMessage mailMessage = new MailMessage();
                using AttachmentCollection attachments = mailMessage.Attachments;

                // TO
                for (int i = 0; i < to.Length; i++)
                    if (to[i].Length > 0)
                        mailMessage.To.Add(to[i]);

                // FROM
                MailAddress fromMailAddress = new MailAddress(from);
                // The MailAddress constructor throws on a malformed sender address, which ends in
                // the catch below.
                mailMessage.From = fromMailAddress;

                // BCC
                if (bcc != null)
                    for (int i = 0; i < bcc.Length; i++)
                        if (bcc[i].Length > 0)
                            mailMessage.Bcc.Add(bcc[i]);

                // CC
                if (cc != null)
                    for (int i = 0; i < cc.Length; i++)
                        if (cc[i].Length > 0)
                            mailMessage.CC.Add(cc[i]);

                // SUBJECT, BODY
                mailMessage.Subject = subject;
                mailMessage.Body = body;

                // Tikrinam ar egzistuoja attachments
                if (attachFiles != null)
                    for (int i = 0; i < attachFiles.Length; i++)
                    {
                        // Files are checked in order, and the first missing one ends the method
                        // without sending, even if earlier files were already attached.
                        if (System.IO.File.Exists(attachFiles[i]))
                        {
                            // The file is opened by path, so a file that exists but cannot be read
                            // throws and is reported by the catch.
                            Attachment attachment = new Attachment(attachFiles[i]);
                            mailMessage.Attachments.Add(attachment);
                        }
                        else
                        {
                            if (sendInfoH != null) sendInfoH.SendText("Nerastas failas: " + attachFiles[i].ToString());
                            msgE = "Nerastas failas: " + attachFiles[i].ToString();
                            return msgE;
                        }
                    }

                // Sukuriam SMTP klientą
                using SmtpClient smtp = new SmtpClient(host, port);
                // SmtpClient uses these credentials when the server asks for authentication.
                var loginInfo = new NetworkCredential(user, password);
                smtp.Credentials = loginInfo;

                if (enableSSL)
                {
                    smtp.EnableSsl = true;
                }
                else
                {
                    smtp.EnableSsl = false;
                }

                smtp.DeliveryMethod = SmtpDeliveryMethod.Network;
                // Send blocks until the server accepts the message, and SMTP failures such as a
                // refused login or a rejected recipient surface as exceptions handled below.
                smtp.Send(mailMessage);

                if (sendInfoH != null) sendInfoH.SendText("El. laiškas išsiųstas sėkmingai.");
                // The literal "OK" is the only success value, and every other return is an error
                // text.
                return "OK";
            }
            catch (Exception e)
            {
                // Only the top-level exception message is kept, so inner exception details and the
                // stack trace are dropped.
                msgE = msgE + e.Message;
                return msgE;
            }
        }
    }
}
