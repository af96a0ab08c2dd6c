/*
 * Shows one queued e-mail record from the database in an editable form, sends it with the stored
 * mail settings, and writes both the edited fields and the send result back to that record. The
 * constructor gates everything: it checks the passed key and the assembly version, builds the
 * controls, loads the record into them through the table adapter, then loads the server settings.
 * The Load handler then swaps tagged control captions for dictionary translations. On Send,
 * MailInfoUpdate saves the edited fields first, then SendMailMsg runs, then MailRezUpd stores the
 * outcome, all through the same adapter created in FillControls.
 */
using System;
using System.Windows.Forms;
using BrameNo;
using BrameNo.DataAccess.UCSendMailSendSarItem.dsMailSendSarTableAdapters;

namespace BrameNo.UC
{
    public partial class UCSendMailSendSarItem : UserControl
    {
        /// <summary>
        /// Key of the record being edited; every adapter call casts it to int, so only IDs in the
        /// int range are usable.
        /// </summary>
        long mailSendSarID;
        private FMain parentForm;

        /// <summary>
        /// Created by FillControls and reused by MailInfoUpdate and MailRezUpd, so those two depend
        /// on FillControls having run first.
        /// </summary>
        private BrameNo.DataAccess.UCSendMailSendSarItem.dsMailSendSarTableAdapters.MailSendInitSelTableAdapter ta;

        /// <summary>
        /// p must equal the expected constant and the assembly version must start with version;
        /// otherwise ok is set to false and the application exits without the controls being built.
        /// </summary>
        public UCSendMailSendSarItem(string p, string version, string connString, long mailSendSarID, FMain parentForm)
        {
            this.parentForm = parentForm;
            this.connString = connString;
            this.mailSendSarID = mailSendSarID;
            if (p == "ACCESS_KEY_PLACEHOLDER")
            {

                System.Reflection.Assembly assm = System.Reflection.Assembly.GetExecutingAssembly();
                string ver = assm.GetName().Version.ToString();
                // StartsWith lets a short prefix match, e.g. version "2.1" accepts an assembly
                // version of 2.1.0.0.
                if (ver.ToString().StartsWith(version))
                {
                    InitializeComponent();
                    FillControls();
                }
                else
                {
                    MessageBox.Show(Program.TranslateText("INVALIDVERSION", "Netinkama FendezoMail.exe versija. Būtina atnaujinti FendezoMail.exe."),
                        Program.TranslateText("FENDEZO", "Fendezo el. laiško siuntimas"));
                    ok = false;
                    System.Windows.Forms.Application.Exit();
                }
            }
            else
            {
                ok = false;
                System.Windows.Forms.Application.Exit();
            }
            // Skipped when any earlier step failed, so mail settings are never written into
            // controls that were not built or a record that was not loaded.
            if (ok)
            {
                ReadMailPars();
            }
        }

        private void UCSendMailSendSarItem_Load(object sender, EventArgs e)
        {
            btnSend.Focus();
            // Runs after construction, so translated captions replace the designer's Lithuanian
            // text before the user sees the form.
            ReadFromFile();
        }
        /// <summary>
        /// Only top-level controls and their direct children are visited; deeper controls such as
        /// the priority radio buttons inside flpPriority keep their designer text. Controls whose
        /// tag has no dictionary entry are left unchanged.
        /// </summary>
        private void ReadFromFile()
        {
            foreach (Control c in this.Controls)
            {
                if (c.Tag != null)
                {
                    string tag = c.Tag.ToString();
                    string text = "";

                    if (Program.getDictionary().TryGetValue(tag, out text))
                    {
                        c.Text = text;
                    }
                }
                if (c.Controls.Count > 0)
                {
                    foreach (Control c2 in c.Controls)
                    {
                        if (c2.Tag != null)
                        {
                            string tag = c2.Tag.ToString();
                            string text = "";
                            if (Program.getDictionary().TryGetValue(tag, out text))
                            {
                                c2.Text = text;
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Starts true and is cleared by any failed initialization step or by Cancel; callers read
        /// it through OK.
        /// </summary>
        private bool ok = true;
        /// <summary>
        /// Nurodo, ar neįvyko klaidų vykdant formos inicializavimą (užkrovimą)
        /// </summary>
        public bool OK { get { return ok; } }
        private BrameNo.LorveNo.MailPars mailPars;

        /// <summary>
        /// Copies the stored settings into fields and into the read-only server boxes; it is called
        /// again after the settings dialog closes, so the shown values and the mailPars used by
        /// Send stay in step.
        /// </summary>
        private void ReadMailPars()
        {
            mailPars = new BrameNo.LorveNo.MailPars(true);
            host = mailPars.Host;
            port = mailPars.Port;
            enableSSL = mailPars.SSL;
            from = mailPars.Email;
            user = mailPars.Username;
            password = mailPars.Psw;
            tbxHostPortSSL.Text = mailPars.HostPortSSL;
            tbxUser.Text = mailPars.UserInfo;
            pbxPsw.Text = mailPars.PswInfo;
            tbxFrom.Text = mailPars.Email;
        }

        /// <summary>
        /// Loads the first row returned for mailSendSarID; an empty result shows a message, clears
        /// ok and exits before any control is filled.
        /// </summary>
        private void FillControls()
        {
            ta = new BrameNo.DataAccess.UCSendMailSendSarItem.dsMailSendSarTableAdapters.MailSendInitSelTableAdapter();
            ta.Connection = new System.Data.SqlClient.SqlConnection(connString);

            BrameNo.DataAccess.UCSendMailSendSarItem.dsMailSendSar.MailSendInitSelDataTable dt = ta.GetData((int)mailSendSarID);
            if (dt != null && dt.Count > 0)
            {
                to = dt[0]["Recipients"].ToString();
                cc = dt[0]["CC"].ToString();
                bcc = dt[0]["BCC"].ToString();
                subject = dt[0]["Subject"].ToString();
                body = dt[0]["Message"].ToString();
                attachFile = dt[0]["AttachPath"].ToString();
                // If reading the Priority column throws, NORMAL is used instead.
                try { priority = dt[0]["Priority"].ToString(); }
                catch { priority = "NORMAL"; }
            }
            else
            {
                MessageBox.Show(Program.TranslateText("NODATA", "Negauti duomenys iš duomenų bazės"),
                                Program.TranslateText("FENDEZO", "Fendezo el. laiško siuntimas"));
                ok = false;
                Application.Exit();
                return;
            }

            tbxTo.Text = to;
            tbxCC.Text = cc;
            tbxBCC.Text = bcc;
            tbxSubject.Text = subject;
            rtbxBody.Text = body;
            // Paths are stored as one semicolon-separated string, e.g. "a.pdf;b.doc" becomes two
            // list items; "a.pdf;" would add "a.pdf" and an empty item.
            if (attachFile != "")
            {
                attachments = attachFile.Split(new char[] { ';' });
                for (int i = 0; i < attachments.Length; i++)
                {
                    lbxAttachments.Items.Add(attachments[i]);
                }
            }
            // The comparison ignores case, so "high" selects High; any value other than HIGH or
            // LOW, including an empty one, selects Normal.
            if (priority.ToUpper() == "HIGH")
            {
                rbtnHighPriority.Checked = true;
            }
            else if (priority.ToUpper() == "LOW")
            {
                rbtnLowPriority.Checked = true;
            }
            else
            {
                rbtnNormalPriority.Checked = true;
            }
        }

        /// <summary>
        /// Clears ok, closes the parent form if one was given, and ends the application.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            ok = false;
            if (parentForm != null)
            {
                parentForm.Close();
            }
            Application.Exit();
        }

        /// <summary>
        /// Filled by FillControls and ReadMailPars; sending reads the controls and mailPars rather
        /// than these fields.
        /// </summary>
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
        string priority;
        bool enableSSL;
        string attachFile;
        string[] attachments;
        string connString;
        /// <summary>
        /// Builds the message from what is currently in the controls, so user edits are what gets
        /// sent.
        /// </summary>
        private void btnSend_Click(object sender, EventArgs e)
        {

            Cursor.Current = Cursors.WaitCursor;
            BrameNo.LorveNo.MailMsg msg = new BrameNo.LorveNo.MailMsg();
            msg.ToList = tbxTo.Text;
            msg.CCList = tbxCC.Text;
            msg.BCCList = tbxBCC.Text;
            msg.Subject = tbxSubject.Text;
            msg.Body = rtbxBody.Text;
            // No attachments yields null rather than an empty array.
            if (lbxAttachments.Items.Count > 0)
            {
                msg.Attachments = new string[lbxAttachments.Items.Count];
                for (int i = 0; i < lbxAttachments.Items.Count; i++)
                {
                    msg.Attachments[i] = lbxAttachments.Items[i].ToString();
                }
            }
            else { msg.Attachments = null; };
            if (rbtnHighPriority.Checked == true)
            { msg.Priority = "HIGH"; }
            else if (rbtnLowPriority.Checked == true)
            { msg.Priority = "LOW"; }
            else if (rbtnNormalPriority.Checked == true)
            { msg.Priority = "NORMAL"; }
            else { msg.Priority = ""; }


            string err;
            BrameNo.EHCommon.SendInfo sendInfo = new BrameNo.EHCommon.SendInfo();
            // Progress text from the sender is routed into rtbxInfo while the send runs.
            sendInfo.SendInfoH += new BrameNo.EHCommon.SendInfo.SendInfoHandler(sendInfo_SendInfoH);

            // Saved before sending, so the record holds the edited fields whichever way the send
            // ends.
            MailInfoUpdate();

            err = Common.MailSender.SendMailMsg(sendInfo, mailPars, msg);
            // SendMailMsg returns the literal "OK" on success and an error text otherwise; the
            // error text is shown and stored with the error flag.
            if (err != "OK")
            {
                Cursor.Current = Cursors.Default;
                rtbxInfo.Text = err;
                MailRezUpd(false, true, err, mailPars.Email, mailPars.Host, mailPars.Username, mailPars.SSL, mailPars.Port);
                rtbxInfo.BackColor = System.Drawing.Color.LightPink;
            }
            else
            {
                Cursor.Current = Cursors.Default;
                MailRezUpd(true, false, err, mailPars.Email, mailPars.Host, mailPars.Username, mailPars.SSL, mailPars.Port);
                rtbxInfo.BackColor = System.Drawing.Color.LightGreen;
                // Hiding Send after success prevents a second send of the same record; Cancel
                // becomes the close button.
                btnSend.Visible = false;
                btnCancel.Text = Program.TranslateText("CLOSEW","Uždaryti langą");
                btnCancel.Focus();
            }
        }
        /// <summary>
        /// Joins list items with ";" to match the split in FillControls, e.g. items "a" and "b"
        /// become "a;b". Database errors are shown but not rethrown, so sending continues.
        /// </summary>
        private void MailInfoUpdate()
        {
            try
            {
                string att = "";
                for (int i = 0; i < lbxAttachments.Items.Count; i++)
                {
                    if (att.Length > 0) { att += ";" + lbxAttachments.Items[i].ToString(); } else { att = lbxAttachments.Items[i].ToString(); }
                }
                string priorityToSend = "NORMAL";
                if (rbtnHighPriority.Checked == true) { priorityToSend = "HIGH"; }
                else if (rbtnNormalPriority.Checked == true) { priorityToSend = "NORMAL"; }
                else if (rbtnLowPriority.Checked == true) { priorityToSend = "LOW"; }
                else { priorityToSend = "NORMAL"; }
                ta.MailSendInfoUpd((int)this.mailSendSarID, tbxTo.Text, tbxCC.Text, tbxBCC.Text, tbxSubject.Text, rtbxBody.Text, att, priorityToSend);
            }
            catch (SystemException err)
            {
                MessageBox.Show(Program.TranslateText("ERRFDATA", "Klaida išsaugant laukus duomenų bazėje: ") + err.Message,
                                Program.TranslateText("FENDEZO", "Fendezo el. laiško siuntimas"));
            }
        }

        /// <summary>
        /// Stores the current time, the flags, the error text and the server details used; failures
        /// are reported in a message box only.
        /// </summary>
        private void MailRezUpd(bool isSent, bool isError, string errMessage, string sentFromEmail, string sentFromHostname, string sentUsingUsername, bool? sentUsingSSL, int? sentUsingPort)
        {
            try
            {

                ta.MailSendRezUpd((int)this.mailSendSarID, DateTime.Now, errMessage, isError, isSent, sentFromEmail, sentFromHostname, sentUsingUsername, sentUsingSSL, sentUsingPort);
            }
            catch (SystemException err)
            {
                MessageBox.Show(Program.TranslateText("ERRSRDATA", "Klaida išsaugant siuntimo rezultatus duomenų bazėje: ") + err.Message,
                                Program.TranslateText("FENDEZO", "Fendezo el. laiško siuntimas"));
            }
        }

        private void sendInfo_SendInfoH(object sender, BrameNo.EHCommon.EventArgs.SendInfoEventArgs e)
        {
            rtbxInfo.Text = e.Text;
            // Forces an immediate repaint, since the UI thread stays busy inside SendMailMsg until
            // it returns.
            rtbxInfo.Refresh();
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            // SelectedIndex is -1 when nothing is selected, so the click then does nothing.
            if (lbxAttachments.SelectedIndex >= 0)
            {
                lbxAttachments.Items.RemoveAt(lbxAttachments.SelectedIndex);
            }
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                if (openFileDialog1.CheckFileExists) { lbxAttachments.Items.Add(openFileDialog1.FileName); }
                else { MessageBox.Show(Program.TranslateText("FNF", "Nerastas failas"), Program.TranslateText("MES", "Pranešimas")); }//File not found
            }
        }

        private void lbxAttachments_DoubleClick(object sender, EventArgs e)
        {

            // Replaces the selected path with the chosen file, leaving the list order unchanged.
            if ((lbxAttachments.SelectedIndex >= 0) && (openFileDialog1.ShowDialog() == DialogResult.OK))
            {
                if (openFileDialog1.CheckFileExists) { lbxAttachments.Items[lbxAttachments.SelectedIndex] = openFileDialog1.FileName; }
                else { MessageBox.Show(Program.TranslateText("FNF", "Nerastas failas"), Program.TranslateText("MES", "Pranešimas")); }//File not found
            }
        }

        /// <summary>
        /// Settings are reloaded after the dialog closes whatever button closed it.
        /// </summary>
        private void btnChangeMailSettings_Click(object sender, EventArgs e)
        {
            using FMailParameters f = new FMailParameters();
            f.ShowDialog();
            ReadMailPars();      
        }
    }
}
