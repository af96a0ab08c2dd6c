/*
 * Sends a batch of queued e-mails without user interaction and records each result in the
 * database. The constructor loads the SMTP settings and checks a launch key and the assembly
 * version. Only if both pass does it call FillControls, which reads the rows for one send-list ID.
 * For each row it builds a message, sends it with those settings and writes the outcome back
 * through the same table adapter. Every path through FillControls, and each failed check, ends by
 * calling Application.Exit.
 */
using System;
using System.Data;
using System.Reflection;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace BrameNo.UC
{
    public class UCSendMailSendSarItemAuto : UserControl
    {
        string from;
        string to;
        string bcc;
        string cc;
        string subject;
        string body;
        string host;
        int port;
        string user;
        string password;
        Boolean enableSSL;
        string attachFile;
        string[] attachments;
        /// <summary>
        /// ID of the row being processed, kept as text and parsed back to Int32 when its result is
        /// written.
        /// </summary>
        string MSendSarID;
        string connString;
        /// <summary>
        /// Narrowed to Int32 when passed to GetData.
        /// </summary>
        long mailSendSarID;
        /// <summary>
        /// Filled by ReadMailPars before FillControls runs; it is used for sending and is also
        /// stored with every result row.
        /// </summary>
        BrameNo.LorveNo.MailPars mailPars;
        /// <summary>
        /// Created in FillControls and reused for the per-row result updates on the same
        /// connection.
        /// </summary>
        BrameNo.DataAccess.UCSendMailSendSarItem.dsMailSendSarTableAdapters.MailSendInitSelTableAdapter ta;

        /// <summary>
        /// Starts true and is set to false on each exit path; callers read it through OK.
        /// </summary>
        bool ok = true;
        public bool OK
        {
            get
            {
                return ok;
            }
        }

        public UCSendMailSendSarItemAuto(string p, string version, string connString, long mailSendSarID)
        {
            this.connString = connString;
            this.mailSendSarID = mailSendSarID;
            // Settings are loaded before the key is checked, so they are read even when the launch
            // is refused.
            ReadMailPars();
            if (p == "<LAUNCH_KEY>")
            {
                Assembly currentAssem = Assembly.GetExecutingAssembly();
                string ver = currentAssem.GetName().Version.ToString();
                if (ver.ToString().StartsWith(version))
                {
                    FillControls();
                }
                else
                {
                    MessageBox.Show(Program.TranslateText("INVALIDVERSION", "Netinkama FendezoMail.exe versija. Būtina atnaujinti FendezoMail.exe."), Program.TranslateText("FENDEZO", "Fendezo el. laiško siuntimas"));
                    ok = false;
                    // Exit stops the message loop, but the constructor still returns normally
                    // afterwards.
                    Application.Exit();
                }
            }
            else
            {
                ok = false;
                Application.Exit();
            }
        }

        private void ReadMailPars()
        {
            mailPars = new BrameNo.LorveNo.MailPars(true);
            host = mailPars.Host;
            port = mailPars.Port;
            enableSSL = mailPars.SSL;
            from = mailPars.Email;
            user = mailPars.Username;
            password = mailPars.Psw;
        }

        private void FillControls()
        {
            // kreipiames i DB
            ta = new DataAccess.UCSendMailSendSarItem.dsMailSendSarTableAdapters.MailSendInitSelTableAdapter();
            ta.Connection = new SqlConnection(connString);
            // The adapter is given its own connection first, so the query runs against connString.
            DataAccess.UCSendMailSendSarItem.dsMailSendSar.MailSendInitSelDataTable dt = ta.GetData((Int32)mailSendSarID);
            if (dt != null && dt.Count > 0)
            {
                // ciklas per perduodamu el.laisku sarasa
                for (int i = 0; i < dt.Count; i++)
                {
                    MSendSarID = dt[i]["MailSendSarID"].ToString();

                    BrameNo.LorveNo.MailMsg singleMailMsg = new BrameNo.LorveNo.MailMsg();

                    singleMailMsg.ToList = dt[i]["Recipients"].ToString();
                    singleMailMsg.CCList = dt[i]["CC"].ToString();
                    singleMailMsg.BCCList = dt[i]["BCC"].ToString();
                    singleMailMsg.Subject = dt[i]["Subject"].ToString();
                    singleMailMsg.Body = dt[i]["Message"].ToString();
                    // The attachment path column is handed over as one string.
                    singleMailMsg.AttachmentsList = dt[i]["AttachPath"].ToString();

                    // siuncia el.laiska ir grazina pranesima, jei ivyko klaida
                    BrameNo.EHCommon.SendInfo sendInfo = new BrameNo.EHCommon.SendInfo();
                    // The handler body is empty, so progress events raised during sending are not
                    // acted on.
                    sendInfo.SendInfoH += new BrameNo.EHCommon.SendInfo.SendInfoHandler(sendInfo_SendInfoH);
                    string err = BrameNo.Common.MailSender.SendMailMsg(sendInfo, mailPars, singleMailMsg);

                    // Only "OK" marks success; the two boolean arguments are passed in opposite
                    // order for failure and success, and the sender settings are stored with each
                    // result.
                    if (err != "OK")
                        ta.MailSendRezUpd(Int32.Parse(MSendSarID), DateTime.Now, err, true, false, mailPars.Email, mailPars.Host, mailPars.Username, mailPars.SSL, mailPars.Port);
                    else
                        ta.MailSendRezUpd(Int32.Parse(MSendSarID), DateTime.Now, err, false, true, mailPars.Email, mailPars.Host, mailPars.Username, mailPars.SSL, mailPars.Port);
                }

                // Reached once every row has been sent and recorded.
                ok = false;
                Application.Exit();
            }
            else
            {
                // A null or empty result table ends the run with a message, and nothing is sent.
                MessageBox.Show(Program.TranslateText("NODATA", "Negauti duomenys iš duomenų bazės"), Program.TranslateText("FENDEZO", "Fendezo el. laiško siuntimas"));
                ok = false;
                Application.Exit();
            }
        }

        private void sendInfo_SendInfoH(object sender, EHCommon.EventArgs.SendInfoEventArgs e)
        {

        }
    }
}
