/*
 * Sends one mail message without user interaction and then ends the application. The constructor
 * stores the message and server values. Only when its first argument equals a fixed string does it
 * build the control, load stored mail settings with ReadMailPars and call Send; otherwise it
 * clears ok and exits. Send hands recipients, subject, body and attachment list to MailSender
 * together with the loaded MailPars, so the settings that reach the sender come from MailPars.
 */
using BrameNo.Common;
using BrameNo.EHCommon;
using BrameNo.LorveNo;
using System.Drawing;
using System.Windows.Forms;
using BrameNo.EHCommon.EventArgs;

namespace BrameNo.UC
{
    public class UCSendMailAuto : UserControl
    {
        private string from;
        private string to;
        private string bcc;
        private string cc;
        private string subject;
        private string body;
        private string host;
        private int port;
        private string user;
        private string password;
        private bool enableSSL;
        private string attachFile;
        private string[] attachments;
        private MailPars mailPars;
        private System.ComponentModel.IContainer components;
        private OpenFileDialog openFileDialog1;

        private bool ok = true;

        public UCSendMailAuto(string p, string from, string to, string bcc, string cc, string subject, string body, string host, int port, string user, string password, bool enableSSL, string attachFile)
        {
            this.from = from;
            this.to = to;
            this.bcc = bcc;
            this.cc = cc;
            this.subject = subject;
            this.body = body;
            this.host = host;
            this.port = port;
            this.user = user;
            this.password = password;
            this.enableSSL = enableSSL;
            this.attachFile = attachFile;
            if (p== "LAUNCH_KEY_PLACEHOLDER")
            {
                InitializeComponent();
                ReadMailPars();
                Send();
            }
            else
            {
                ok = false;
                Application.Exit();
            }
        }

        public bool OK
        {
            get { return ok; }
        }

        private void ReadMailPars()
        {
            // Host, port, SSL, sender address, user name and password given to the constructor are
            // overwritten here with the values MailPars(true) holds. Only recipients, subject,
            // body and attachment keep their command-line values.
            mailPars=new MailPars(true);
            host=mailPars.Host;
            port=mailPars.Port;
            enableSSL=mailPars.SSL;

            from=mailPars.Email;
            user = mailPars.Username;
            password = mailPars.Psw;
        }
        private void Send()
        {
            MailMsg mailMsg=new MailMsg();
            mailMsg.ToList=to;
            mailMsg.CCList=cc;
            mailMsg.BCCList=bcc;
            mailMsg.Subject=subject;
            mailMsg.Body=body;
            mailMsg.AttachmentsList=attachFile;
            SendInfo sendInfo = new SendInfo();
            sendInfo.SendInfoH += sendInfo_SendInfoH;
            MailSender.SendMailMsg(sendInfo, mailPars, mailMsg); 

            // OK reads false once Send has run, whatever the send outcome, and Application.Exit is
            // requested right after.
            ok = false; 
            Application.Exit();
        }
        private void sendInfo_SendInfoH(object sender, SendInfoEventArgs e)
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.openFileDialog1 = new OpenFileDialog();
            this.SuspendLayout();
            // 
            // UCSendMailAuto
            // 
            this.AutoScaleMode = AutoScaleMode.None;
            this.MinimumSize = new Size(150, 150);
            this.Name = "UCSendMailAuto";
            this.Tag = "A";
            this.ResumeLayout(false);
        }
    }
}
