/*
 * Shows and edits the mail server settings held in a MailPars object. On load, the fields are
 * filled from a MailPars built with true, and texts are replaced from Program's dictionary when
 * the translation file exists. Saving copies the fields back into that same object and calls its
 * Save, and the window closes only if that succeeds. The test button builds a separate MailPars
 * from the current fields, sends one message through MailSender, and colours the info box by the
 * returned string, while SendInfo events write progress text into the same box. The password box
 * never shows the stored password: parPsw keeps it, and a fixed masking text means "unchanged".
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using BrameNo.LorveNo;
using BrameNo.EHCommon;
using BrameNo.EHCommon.EventArgs;
using BrameNo.Common;


namespace BrameNo
{
    public class FMailParameters : Form
    {
        /// <summary>
        /// Created in ReadPars and reused by Save, so a save updates the same object that was read
        /// rather than a new one.
        /// </summary>
        private MailPars mailPars;
        private System.ComponentModel.IContainer components;
        private Button btnCancel;
        private Button btnSave;
        private GroupBox groupBox1;
        private Button btnTestMailPars;
        private CheckBox chxUsernameDifferentThanEmail;
        private TextBox tbxEmail;
        private Label lblEmail;
        private Label label2;
        private CheckBox chxSSL;
        private Label lblPort;
        private TextBox pbxPsw;
        private TextBox tbxPort;
        private Label label1;
        private Label lblHost;
        private TextBox tbxHost;
        private TextBox tbxUser;
        private Label lblUser;
        private RichTextBox rtbxInfo;
        private GroupBox groupBox2;
        private Label label5;
        private FlowLayoutPanel flpPriority;
        private RadioButton rbtnHighPriority;
        private RadioButton rbtnNormalPriority;
        private RadioButton rbtnLowPriority;
        private CheckBox chxDeliveryInfo;
        private Panel pnlNotify;
        private Label label4;
        private Label label3;
        private TextBox tbxSendDeliveryInfoTo;
        private CheckBox chxDeliveryNotificationOnDelayed;
        private CheckBox chxDeliveryNotificationOnFailure;
        private CheckBox chxDeliveryNotificationOnSuccess;
        private ToolTip toolTip1;
        /// <summary>
        /// Stored password from ReadPars; the test send uses it whenever the password box still
        /// holds the masking text.
        /// </summary>
        private string parPsw = "";
        #region ******************** Windows Form Designer generated code
        public FMailParameters()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Disposes the designer container, which owns toolTip1, before the base form is disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each control's Tag is the key that ReadFromFile looks up, and the Text set here is what
        /// stays when no translation exists. btnSave is the AcceptButton, so Enter saves, and
        /// btnCancel is the CancelButton, so Esc closes.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FMailParameters));
            btnCancel = new Button();
            btnSave = new Button();
            groupBox1 = new GroupBox();
            rtbxInfo = new RichTextBox();
            btnTestMailPars = new Button();
            chxUsernameDifferentThanEmail = new CheckBox();
            tbxEmail = new TextBox();
            lblEmail = new Label();
            label2 = new Label();
            chxSSL = new CheckBox();
            lblPort = new Label();
            pbxPsw = new TextBox();
            tbxPort = new TextBox();
            label1 = new Label();
            lblHost = new Label();
            tbxHost = new TextBox();
            tbxUser = new TextBox();
            lblUser = new Label();
            groupBox2 = new GroupBox();
            pnlNotify = new Panel();
            chxDeliveryNotificationOnDelayed = new CheckBox();
            chxDeliveryNotificationOnFailure = new CheckBox();
            chxDeliveryNotificationOnSuccess = new CheckBox();
            label4 = new Label();
            label3 = new Label();
            tbxSendDeliveryInfoTo = new TextBox();
            chxDeliveryInfo = new CheckBox();
            flpPriority = new FlowLayoutPanel();
            rbtnHighPriority = new RadioButton();
            rbtnNormalPriority = new RadioButton();
            rbtnLowPriority = new RadioButton();
            label5 = new Label();
            toolTip1 = new ToolTip(components);
            groupBox1.SuspendLayout();
            groupBox2.SuspendLayout();
            pnlNotify.SuspendLayout();
            flpPriority.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Font = new Font("Microsoft Sans Serif", 9.75f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(186)));
            btnCancel.Location = new Point(339, 383);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(133, 39);
            btnCancel.TabIndex = 2;
            btnCancel.Tag = "CANCEL";
            btnCancel.Text = "Atsisakyti";
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += new EventHandler(btnCancel_Click);
            // 
            // btnSave
            // 
            btnSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnSave.Font = new Font("Microsoft Sans Serif", 9.75f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(186)));
            btnSave.Location = new Point(200, 383);
            btnSave.Name = "btnSave";
            btnSave.Size = new Size(133, 39);
            btnSave.TabIndex = 1;
            btnSave.Tag = "SAVE";
            btnSave.Text = "Išsaugoti";
            btnSave.UseVisualStyleBackColor = true;
            btnSave.Click += new EventHandler(btnSave_Click);
            // 
            // groupBox1
            // 
            groupBox1.Controls.Add(rtbxInfo);
            groupBox1.Controls.Add(btnTestMailPars);
            groupBox1.Controls.Add(chxUsernameDifferentThanEmail);
            groupBox1.Controls.Add(tbxEmail);
            groupBox1.Controls.Add(lblEmail);
            groupBox1.Controls.Add(label2);
            groupBox1.Controls.Add(chxSSL);
            groupBox1.Controls.Add(lblPort);
            groupBox1.Controls.Add(pbxPsw);
            groupBox1.Controls.Add(tbxPort);
            groupBox1.Controls.Add(label1);
            groupBox1.Controls.Add(lblHost);
            groupBox1.Controls.Add(tbxHost);
            groupBox1.Controls.Add(tbxUser);
            groupBox1.Controls.Add(lblUser);
            groupBox1.Location = new Point(10, 7);
            groupBox1.Name = "groupBox1";
            groupBox1.Size = new Size(465, 317);
            groupBox1.TabIndex = 0;
            groupBox1.TabStop = false;
            groupBox1.Tag = "ESS";
            groupBox1.Text = "El. pašto serverio parametrai";
            // 
            // rtbxInfo
            // 
            rtbxInfo.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            rtbxInfo.BorderStyle = BorderStyle.None;
            rtbxInfo.Location = new Point(7, 250);
            rtbxInfo.Name = "rtbxInfo";
            rtbxInfo.ReadOnly = true;
            rtbxInfo.Size = new Size(449, 55);
            rtbxInfo.TabIndex = 36;
            rtbxInfo.Text = "";
            // 
            // btnTestMailPars
            // 
            btnTestMailPars.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            btnTestMailPars.Font = new Font("Microsoft Sans Serif", 9.75f, FontStyle.Regular, GraphicsUnit.Point, ((byte)(186)));
            btnTestMailPars.Location = new Point(128, 200);
            btnTestMailPars.Name = "btnTestMailPars";
            btnTestMailPars.Size = new Size(332, 39);
            btnTestMailPars.TabIndex = 7;
            btnTestMailPars.Tag = "TRY";
            btnTestMailPars.Text = "Išbandyti parametrus";
            btnTestMailPars.UseVisualStyleBackColor = true;
            btnTestMailPars.Click += new EventHandler(btnTestMailPars_Click);
            // 
            // chxUsernameDifferentThanEmail
            // 
            chxUsernameDifferentThanEmail.AutoSize = true;
            chxUsernameDifferentThanEmail.Location = new Point(128, 125);
            chxUsernameDifferentThanEmail.Name = "chxUsernameDifferentThanEmail";
            chxUsernameDifferentThanEmail.Size = new Size(236, 17);
            chxUsernameDifferentThanEmail.TabIndex = 4;
            chxUsernameDifferentThanEmail.Tag = "DIFF";
            chxUsernameDifferentThanEmail.Text = "Vartotojo vardas skiriasi nuo el. pašto adreso";
            chxUsernameDifferentThanEmail.UseVisualStyleBackColor = true;
            chxUsernameDifferentThanEmail.CheckedChanged += new EventHandler(chxUsernameDifferentThanEmail_CheckedChanged);
            // 
            // tbxEmail
            // 
            tbxEmail.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            tbxEmail.Location = new Point(128, 99);
            tbxEmail.Name = "tbxEmail";
            tbxEmail.Size = new Size(332, 20);
            tbxEmail.TabIndex = 3;
            tbxEmail.TextChanged += new EventHandler(tbxEmail_TextChanged);
            // 
            // lblEmail
            // 
            lblEmail.Location = new Point(4, 102);
            lblEmail.Name = "lblEmail";
            lblEmail.Size = new Size(118, 13);
            lblEmail.TabIndex = 35;
            lblEmail.Tag = "EMAIL";
            lblEmail.Text = "El. pašto adresas";
            lblEmail.TextAlign = ContentAlignment.TopRight;
            // 
            // label2
            // 
            label2.Location = new Point(4, 79);
            label2.Name = "label2";
            label2.Size = new Size(118, 13);
            label2.TabIndex = 34;
            label2.Tag = "SSL";
            label2.Text = "Ar naudoti SSL?";
            label2.TextAlign = ContentAlignment.TopRight;
            // 
            // chxSSL
            // 
            chxSSL.AutoSize = true;
            chxSSL.CheckAlign = ContentAlignment.MiddleRight;
            chxSSL.Location = new Point(128, 79);
            chxSSL.Name = "chxSSL";
            chxSSL.Size = new Size(15, 14);
            chxSSL.TabIndex = 2;
            chxSSL.UseVisualStyleBackColor = true;
            // 
            // lblPort
            // 
            lblPort.Location = new Point(4, 53);
            lblPort.Name = "lblPort";
            lblPort.Size = new Size(118, 13);
            lblPort.TabIndex = 27;
            lblPort.Tag = "PORT";
            lblPort.Text = "Prievadas";
            lblPort.TextAlign = ContentAlignment.TopRight;
            // 
            // pbxPsw
            // 
            pbxPsw.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            pbxPsw.Location = new Point(128, 174);
            pbxPsw.Name = "pbxPsw";
            pbxPsw.PasswordChar = '*';
            pbxPsw.Size = new Size(332, 20);
            pbxPsw.TabIndex = 6;
            // 
            // tbxPort
            // 
            tbxPort.Location = new Point(128, 50);
            tbxPort.Name = "tbxPort";
            tbxPort.Size = new Size(70, 20);
            tbxPort.TabIndex = 1;
            // 
            // label1
            // 
            label1.Location = new Point(4, 177);
            label1.Name = "label1";
            label1.Size = new Size(118, 13);
            label1.TabIndex = 32;
            label1.Tag = "PASSWORD";
            label1.Text = "Slaptažodis";
            label1.TextAlign = ContentAlignment.TopRight;
            // 
            // lblHost
            // 
            lblHost.Location = new Point(4, 27);
            lblHost.Name = "lblHost";
            lblHost.Size = new Size(118, 13);
            lblHost.TabIndex = 26;
            lblHost.Tag = "SERVER";
            lblHost.Text = "Serveris";
            lblHost.TextAlign = ContentAlignment.TopRight;
            // 
            // tbxHost
            // 
            tbxHost.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            tbxHost.Location = new Point(128, 24);
            tbxHost.Name = "tbxHost";
            tbxHost.Size = new Size(193, 20);
            tbxHost.TabIndex = 0;
            // 
            // tbxUser
            // 
            tbxUser.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            tbxUser.Location = new Point(128, 148);
            tbxUser.Name = "tbxUser";
            tbxUser.ReadOnly = true;
            tbxUser.Size = new Size(332, 20);
            tbxUser.TabIndex = 5;
            // 
            // lblUser
            // 
            lblUser.Location = new Point(4, 151);
            lblUser.Name = "lblUser";
            lblUser.Size = new Size(118, 13);
            lblUser.TabIndex = 30;
            lblUser.Tag = "USERNAME";
            lblUser.Text = "Vartotojas vardas";
            lblUser.TextAlign = ContentAlignment.TopRight;
            // 
            // groupBox2
            // 
            groupBox2.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            groupBox2.Controls.Add(flpPriority);
            groupBox2.Controls.Add(label5);
            groupBox2.Location = new Point(10, 330);
            groupBox2.Name = "groupBox2";
            groupBox2.Size = new Size(465, 48);
            groupBox2.TabIndex = 3;
            groupBox2.TabStop = false;
            groupBox2.Tag = "GBXDEFAULT";
            groupBox2.Text = "Reikšmės pagal nutylėjimą";
            // 
            // pnlNotify
            // 
            pnlNotify.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            pnlNotify.BorderStyle = BorderStyle.FixedSingle;
            pnlNotify.Controls.Add(chxDeliveryInfo);
            pnlNotify.Controls.Add(chxDeliveryNotificationOnDelayed);
            pnlNotify.Controls.Add(chxDeliveryNotificationOnFailure);
            pnlNotify.Controls.Add(chxDeliveryNotificationOnSuccess);
            pnlNotify.Controls.Add(label4);
            pnlNotify.Controls.Add(label3);
            pnlNotify.Controls.Add(tbxSendDeliveryInfoTo);
            pnlNotify.Location = new Point(10, 384);
            pnlNotify.Name = "pnlNotify";
            pnlNotify.Size = new Size(184, 39);
            pnlNotify.TabIndex = 53;
            pnlNotify.Visible = false;
            // 
            // chxDeliveryNotificationOnDelayed
            // 
            chxDeliveryNotificationOnDelayed.AutoSize = true;
            chxDeliveryNotificationOnDelayed.Location = new Point(137, 66);
            chxDeliveryNotificationOnDelayed.Name = "chxDeliveryNotificationOnDelayed";
            chxDeliveryNotificationOnDelayed.Size = new Size(141, 17);
            chxDeliveryNotificationOnDelayed.TabIndex = 59;
            chxDeliveryNotificationOnDelayed.Tag = "DLVNOTIFOP3";
            chxDeliveryNotificationOnDelayed.Text = "Atidėto pristatymo atveju";
            chxDeliveryNotificationOnDelayed.UseVisualStyleBackColor = true;
            // 
            // chxDeliveryNotificationOnFailure
            // 
            chxDeliveryNotificationOnFailure.AutoSize = true;
            chxDeliveryNotificationOnFailure.Location = new Point(137, 49);
            chxDeliveryNotificationOnFailure.Name = "chxDeliveryNotificationOnFailure";
            chxDeliveryNotificationOnFailure.Size = new Size(167, 17);
            chxDeliveryNotificationOnFailure.TabIndex = 58;
            chxDeliveryNotificationOnFailure.Tag = "DLVNOTIFOP2";
            chxDeliveryNotificationOnFailure.Text = "Nesėkmingo pristatymo atveju";
            chxDeliveryNotificationOnFailure.UseVisualStyleBackColor = true;
            // 
            // chxDeliveryNotificationOnSuccess
            // 
            chxDeliveryNotificationOnSuccess.AutoSize = true;
            chxDeliveryNotificationOnSuccess.Location = new Point(137, 32);
            chxDeliveryNotificationOnSuccess.Name = "chxDeliveryNotificationOnSuccess";
            chxDeliveryNotificationOnSuccess.Size = new Size(155, 17);
            chxDeliveryNotificationOnSuccess.TabIndex = 57;
            chxDeliveryNotificationOnSuccess.Tag = "DLVNOTIFOP1";
            chxDeliveryNotificationOnSuccess.Text = "Sėkmingo pristatymo atveju";
            chxDeliveryNotificationOnSuccess.UseVisualStyleBackColor = true;
            // 
            // label4
            // 
            label4.Location = new Point(-2, 33);
            label4.Name = "label4";
            label4.Size = new Size(135, 13);
            label4.TabIndex = 56;
            label4.Tag = "DLVNOTIFOPTIONS";
            label4.Text = "Kokiais atvejais informuoti";
            label4.TextAlign = ContentAlignment.TopRight;
            // 
            // label3
            // 
            label3.Location = new Point(16, 9);
            label3.Name = "label3";
            label3.Size = new Size(117, 13);
            label3.TabIndex = 54;
            label3.Tag = "DLVNOTIFEMAIL";
            label3.Text = "Informuoti kitu el. paštu";
            label3.TextAlign = ContentAlignment.TopRight;
            // 
            // tbxSendDeliveryInfoTo
            // 
            tbxSendDeliveryInfoTo.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            tbxSendDeliveryInfoTo.Location = new Point(137, 6);
            tbxSendDeliveryInfoTo.Name = "tbxSendDeliveryInfoTo";
            tbxSendDeliveryInfoTo.Size = new Size(38, 20);
            tbxSendDeliveryInfoTo.TabIndex = 53;
            // 
            // chxDeliveryInfo
            // 
            chxDeliveryInfo.AutoSize = true;
            chxDeliveryInfo.CheckAlign = ContentAlignment.MiddleRight;
            chxDeliveryInfo.Location = new Point(19, -1);
            chxDeliveryInfo.Name = "chxDeliveryInfo";
            chxDeliveryInfo.Size = new Size(151, 17);
            chxDeliveryInfo.TabIndex = 43;
            chxDeliveryInfo.Tag = "DLVNOTIF";
            chxDeliveryInfo.Text = "Informuoti apie pristatymą?";
            toolTip1.SetToolTip(chxDeliveryInfo, "Ne visi mail serveriai palaiko šį funkcionalumą (pavyzdžiui: nepalaiko Gmail, Hotmail)");
            chxDeliveryInfo.UseVisualStyleBackColor = true;
            // 
            // flpPriority
            // 
            flpPriority.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            flpPriority.Controls.Add(rbtnHighPriority);
            flpPriority.Controls.Add(rbtnNormalPriority);
            flpPriority.Controls.Add(rbtnLowPriority);
            flpPriority.Location = new Point(145, 18);
            flpPriority.Name = "flpPriority";
            flpPriority.Size = new Size(314, 23);
            flpPriority.TabIndex = 42;
            // 
            // rbtnHighPriority
            // 
            rbtnHighPriority.AutoSize = true;
            rbtnHighPriority.Location = new Point(3, 3);
            rbtnHighPriority.Name = "rbtnHighPriority";
            rbtnHighPriority.Size = new Size(63, 17);
            rbtnHighPriority.TabIndex = 0;
            rbtnHighPriority.Tag = "PRIORHIGH";
            rbtnHighPriority.Text = "Aukštas";
            rbtnHighPriority.UseVisualStyleBackColor = true;
            // 
            // rbtnNormalPriority
            // 
            rbtnNormalPriority.AutoSize = true;
            rbtnNormalPriority.Checked = true;
            rbtnNormalPriority.Location = new Point(72, 3);
            rbtnNormalPriority.Name = "rbtnNormalPriority";
            rbtnNormalPriority.Size = new Size(69, 17);
            rbtnNormalPriority.TabIndex = 1;
            rbtnNormalPriority.TabStop = true;
            rbtnNormalPriority.Tag = "PRIORNORMAL";
            rbtnNormalPriority.Text = "Normalus";
            rbtnNormalPriority.UseVisualStyleBackColor = true;
            // 
            // rbtnLowPriority
            // 
            rbtnLowPriority.AutoSize = true;
            rbtnLowPriority.Location = new Point(147, 3);
            rbtnLowPriority.Name = "rbtnLowPriority";
            rbtnLowPriority.Size = new Size(57, 17);
            rbtnLowPriority.TabIndex = 2;
            rbtnLowPriority.Tag = "PRIORLOW";
            rbtnLowPriority.Text = "Žemas";
            rbtnLowPriority.UseVisualStyleBackColor = true;
            // 
            // label5
            // 
            label5.Location = new Point(11, 23);
            label5.Name = "label5";
            label5.Size = new Size(128, 13);
            label5.TabIndex = 41;
            label5.Tag = "PRIORITY";
            label5.Text = "Prioritetas";
            label5.TextAlign = ContentAlignment.TopRight;
            // 
            // FMailParameters
            // 
            this.AcceptButton = btnSave;
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = btnCancel;
            this.ClientSize = new Size(484, 434);
            this.Controls.Add(pnlNotify);
            this.Controls.Add(groupBox2);
            this.Controls.Add(groupBox1);
            this.Controls.Add(btnCancel);
            this.Controls.Add(btnSave);
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new Size(500, 473);
            this.Name = "FMailParameters";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Tag = "ESC";
            this.Text = "El. pašto parametrų konfigūravimas";
            this.TopMost = true;
            this.Load += new EventHandler(FMailParameters_Load);
            groupBox1.ResumeLayout(false);
            groupBox1.PerformLayout();
            groupBox2.ResumeLayout(false);
            pnlNotify.ResumeLayout(false);
            pnlNotify.PerformLayout();
            flpPriority.ResumeLayout(false);
            flpPriority.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
        /// <summary>
        /// Fields are filled before translation, and translation is skipped entirely when the file
        /// is missing, leaving the designer texts.
        /// </summary>
        private void FMailParameters_Load(object sender, EventArgs e)
        {
            ReadPars();
            if (System.IO.File.Exists(Program.TranslationFile))
            {
                ReadFromFile();
            }
        }

        /// <summary>
        /// Translates the form title and then walks the controls exactly three levels deep: form
        /// children, their children, and grandchildren. For example, rbtnHighPriority sits at form,
        /// groupBox2, flpPriority, so it is the third level and is reached; anything nested deeper
        /// would keep its designer text. Controls without a Tag are skipped, but their children are
        /// still visited.
        /// </summary>
        private void ReadFromFile()
        {
            string tag = this.Tag.ToString();
            string txt = "";
            if (Program.getDictionary().TryGetValue(tag, out txt))
            {
                this.Text = txt;
            }
            foreach (Control ctr in this.Controls)
            {
                if (ctr.Tag != null)
                {
                    string tg = ctr.Tag.ToString();
                    string tx = "";
                    if (Program.getDictionary().TryGetValue(tg, out tx))
                    {
                        ctr.Text = tx;
                    }
                    // A tooltip is replaced only when the control already has a non-empty one; the
                    // lookup key is the Tag plus "_TOOLTIP", e.g. "DLVNOTIF_TOOLTIP".
                    if (toolTip1.GetToolTip(ctr) != "")
                    {
                        string tt = "";
                        if (Program.getDictionary().TryGetValue(tg + "_TOOLTIP", out tt))
                        {
                            toolTip1.SetToolTip(ctr, tt);
                        }
                    }
                }
                if (ctr.Controls.Count > 0)
                {
                    foreach (Control ct in ctr.Controls)
                    {
                        if (ct.Tag != null)
                        {
                            string tg = ct.Tag.ToString();
                            string tx = "";
                            if (Program.getDictionary().TryGetValue(tg, out tx))
                            {
                                ct.Text = tx;
                            }
                            if (toolTip1.GetToolTip(ct) != "")
                            {
                                string tt = "";
                                if (Program.getDictionary().TryGetValue(tg + "_TOOLTIP", out tt))
                                {
                                    toolTip1.SetToolTip(ct, tt);
                                }
                            }
                        }
                        if (ct.Controls.Count > 0)
                        {
                            foreach (Control c in ct.Controls)
                            {
                                if (c.Tag != null)
                                {
                                    string tg = c.Tag.ToString();
                                    string tx = "";
                                    if (Program.getDictionary().TryGetValue(tg, out tx))
                                    {
                                        c.Text = tx;
                                    }
                                    if (toolTip1.GetToolTip(c) != "")
                                    {
                                        string tt = "";
                                        if (Program.getDictionary().TryGetValue(tg + "_TOOLTIP", out tt))
                                        {
                                            toolTip1.SetToolTip(c, tt);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        //--------------- FUNKCIJOS -----------------------------
        private void ReadPars()
        {
            mailPars = new MailPars(true);
            tbxHost.Text = mailPars.Host;
            tbxPort.Text = mailPars.Port.ToString();
            // Setting the email fires tbxEmail_TextChanged while the checkbox is still unchecked,
            // which copies the email into tbxUser. Username must therefore be assigned after this
            // line, or it would be overwritten.
            tbxEmail.Text = mailPars.Email;
            
            if (mailPars.SSL)
            {
                chxSSL.Checked = true;
            }
            else
            {
                chxSSL.Checked = false;
            }
            tbxUser.Text = mailPars.Username;
            parPsw = mailPars.Psw;
            // The real password is never put in the box; a non-empty stored password shows the
            // fixed masking text instead.
            if (mailPars.Psw != "")
            {
                pbxPsw.Text = "blablabla";
            }
            else
            {
                pbxPsw.Text = "";
            }

            // Setting Checked also fires chxUsernameDifferentThanEmail_CheckedChanged, which sets
            // the same ReadOnly value, so the explicit assignments agree with the handler.
            if (tbxUser.Text != tbxEmail.Text)
            {
                chxUsernameDifferentThanEmail.Checked = true;
                tbxUser.ReadOnly = false;
            }
            else
            {
                chxUsernameDifferentThanEmail.Checked = false;
                tbxUser.ReadOnly = true;
            }

            // Comparison is case-insensitive through ToUpper; any unrecognised value falls back to
            // normal priority.
            switch (mailPars.DefaultPriority.ToUpper())
            {
                case "HIGH":
                    rbtnHighPriority.Checked = true;
                    break;
                case "NORMAL":
                    rbtnNormalPriority.Checked = true;
                    break;
                case "LOW":
                    rbtnLowPriority.Checked = true;
                    break;
                default:
                    rbtnNormalPriority.Checked = true;
                    break;
            }
        }
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (Save())
            {
                CloseWindow();
            }
        }
        /// <summary>
        /// Returns true only after mailPars.Save completes. A SystemException shows its message and
        /// returns false, so btnSave_Click keeps the window open.
        /// </summary>
        private bool Save()
        {
            bool pavyko = false;
            try
            {
                // The port falls back to 587 when SSL is checked and 25 otherwise, but only if
                // parsing the text box fails. In that case the message is shown and the save still
                // continues with that default.
                int prievadas = 25;
                bool ssl = true;
                if (chxSSL.Checked)
                {
                    ssl = true;
                    prievadas = 587;
                }
                else
                {
                    ssl = false;
                }

                try
                {
                    prievadas = int.Parse(tbxPort.Text);
                }
                catch
                {
                    MessageBox.Show(Program.TranslateText("PNS", "Nenurodytas arba blogai nurodytas prievadas"), Program.AppName);
                }
                // mailPars is normally set by ReadPars on load; this creates a fresh one with
                // false if it is missing.
                if (mailPars == null)
                {
                    mailPars = new MailPars(false);
                }
                mailPars.Host = tbxHost.Text;
                mailPars.Port = prievadas;
                mailPars.SSL = ssl;
                mailPars.Email = tbxEmail.Text;
                mailPars.Username = tbxUser.Text;

                string prior = "";
                if (rbtnHighPriority.Checked)
                {
                    prior = "HIGH";
                }
                else if (rbtnLowPriority.Checked)
                {
                    prior = "LOW";
                }
                else if (rbtnNormalPriority.Checked)
                {
                    prior = "NORMAL";
                }
                else
                {
                    prior = "";
                }
                mailPars.DefaultPriority = prior;
                // While the box still holds the masking text, Psw is left untouched, so the stored
                // password survives a save.
                if (pbxPsw.Text!="blablabla")
                {
                    mailPars.Psw = pbxPsw.Text;
                }
                mailPars.Save();
                pavyko = true;
            }
            catch (SystemException ex)
            {
                MessageBox.Show(ex.Message, Program.AppName);
                pavyko = false;
            }
            return pavyko;
        }
        private void CloseWindow()
        {
            this.Close();
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            CloseWindow();
        }
        /// <summary>
        /// While the username is tied to the email, every email edit is mirrored into tbxUser.
        /// </summary>
        private void tbxEmail_TextChanged(object sender, EventArgs e)
        {
            if (!chxUsernameDifferentThanEmail.Checked)
            {
                tbxUser.Text = tbxEmail.Text;
            }
        }
        private void chxUsernameDifferentThanEmail_CheckedChanged(object sender, EventArgs e)
        {
            if (chxUsernameDifferentThanEmail.Checked)
            {
                tbxUser.ReadOnly = false;
            }
            else
            {
                tbxUser.ReadOnly = true;
            }
        }
        /// <summary>
        /// Tests the values currently in the form without saving them. The info box is cleared and
        /// reset to the neutral colour first, so a result from an earlier run is not shown.
        /// </summary>
        private void btnTestMailPars_Click(object sender, EventArgs e)
        {
            rtbxInfo.Text = "";
            rtbxInfo.BackColor = SystemColors.Control;
            FInputDialog frm = new FInputDialog(Program.TranslateText("STL","Bandomojo laiško siuntimas"),Program.TranslateText("SEA","Nurodykite el. pašto adresą, į kurį išsiųsti bandomąjį pranešimą"));
            frm.MyInputText = tbxEmail.Text;
            // The send happens only when the dialog returns Yes and its MyInput flag is set; the
            // dialog starts with the current email as recipient.
            if(frm.ShowDialog()==DialogResult.Yes && frm.MyInput)
            {
                string email = frm.MyInputText;
                SendInfo sendInfo = new SendInfo();
                sendInfo.SendInfoH += new SendInfo.SendInfoHandler(sendInfo_SendInfoH);
                
                MailPars mP = new MailPars(false);
                mP.Host = tbxHost.Text;
                int port;
                // Unlike Save, an unparsable port aborts the test with a message instead of using
                // a default.
                if (!int.TryParse(tbxPort.Text, out port))
                {
                    MessageBox.Show(Program.TranslateText("PNS", "Nenurodytas arba blogai nurodytas prievadas"), Program.AppName);
                    return;
                }
                mP.Port = port;
                if (chxSSL.Checked)
                {
                    mP.SSL = true;
                }
                else
                {
                    mP.SSL = false;
                }
                mP.Email = tbxEmail.Text;
                mP.Username = tbxUser.Text;
                // With the masking text still in the box, the stored password from parPsw is used,
                // so a test works without retyping it.
                if (pbxPsw.Text != "blablabla")
                {
                    mP.Psw = pbxPsw.Text;
                }
                else
                {
                    mP.Psw = parPsw;
                }
                MailMsg mM = new MailMsg();
                mM.ToList = email;
                mM.Subject = Program.TranslateText("TMS", "Bandomasis pranešimas") + " - \"" + Program.AppName + "\"";
                mM.Body = Program.TranslateText("TMB1", "Šis bandomasis pranešimas išsiųstas norint patikrinti") + " \"" + Program.AppName + "\" " + Program.TranslateText("TMB2", "programoje užpildytus el. pašto serverio parametrus");
                // "OK" is the success result and turns the box green while keeping the last
                // progress text. Any other returned string replaces the text and turns the box
                // pink.
                string grazinu = MailSender.SendMailMsg(sendInfo, mP, mM);

                if (grazinu != "OK")
                {
                    rtbxInfo.Text = grazinu;
                    rtbxInfo.BackColor = Color.LightPink;
                }
                else
                {
                    rtbxInfo.BackColor = Color.LightGreen;
                }
            }
        }
        /// <summary>
        /// Refresh repaints the box at once instead of waiting for the message loop, so each
        /// progress text becomes visible.
        /// </summary>
        void sendInfo_SendInfoH(object sender, SendInfoEventArgs e)
        {
            rtbxInfo.Text = e.Text;
            rtbxInfo.Refresh();
        }
    }
}
