/*
 * Hosts one of several command-line tasks in a single top-most window. The Load handler reads
 * args[0] as a mode number and args[1] as a value passed to each task. The Shown handler then runs
 * Execute, which picks a user control by mode and argument count, titles the window through
 * Program.TranslateText and places the control in pnlMain via AddControl. A failure is kept as
 * text in prn and clears ok, which callers read through OK. Load fires before Shown, so the mode
 * is known when Execute runs.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using BrameNo.UC;
using System.Net.Mail;
using System.Security.AccessControl;
using BrameNo.LorveNo;
using BrameNo.EHCommon;
using BrameNo.Common;
using BrameNo.EHCommon.EventArgs;

namespace BrameNo
{
    public class FMain : Form
    {
        private string[] args;
        /// <summary>
        /// Mode taken from args[0]. It stays 0 when that argument is not an integer, and Execute
        /// sends 0 to its default branch.
        /// </summary>
        private int tipas;
        /// <summary>
        /// Second argument, handed on as the first parameter to every task control and to
        /// WriteToFile.
        /// </summary>
        private string psw = "";
        private bool ok = true;
        /// <summary>
        /// Error text for the user. An empty string means no error, and FMain_Shown relies on that.
        /// </summary>
        private string prn = "";

        /// <summary>
        /// The control currently filling pnlMain, replaced on each AddControl call.
        /// </summary>
        private Control control;
        private System.ComponentModel.IContainer components;
        private Panel pnlMain;

        public FMain(string[] args)
        {
            this.args=args;
            InitializeComponent();
        }

        private void ExamineArgs()
        {
            // A non-integer mode clears ok and leaves tipas at 0, so Execute exits the application
            // in its default branch. args[1] is read only after the mode parses.
            if (!int.TryParse(args[0], out tipas)) { ok = false; return; }
            psw = args[1];
        }

        public bool OK
        {
            get { return ok; }
        }
        /// <summary>
        /// Form.Size is set first so the anchored pnlMain resizes before its size is copied to the
        /// new control. The form is never smaller than its MinimumSize: a 150x150 control gives a
        /// 576x662 form.
        /// </summary>
        private void AddControl(Control ctl)
        {
            Size = new Size(Math.Max(ctl.Width, MinimumSize.Width), Math.Max(ctl.Height, MinimumSize.Height));
            foreach (Control c in pnlMain.Controls)
            {
                c.Dispose();
            }
            control = ctl;
            // Anchoring all four sides keeps the control filling the panel when the form is
            // resized later.
            control.Anchor = AnchorStyles.Top | AnchorStyles.Bottom |
                AnchorStyles.Left | AnchorStyles.Right;
            control.Size = pnlMain.Size;
            // Clear runs after the old children are disposed, so the panel ends up holding only
            // the new control.
            pnlMain.Controls.Clear();
            pnlMain.Controls.Add(control);
        }

        private void Execute()
        {
            // Each mode accepts only exact argument counts. Any other count adds no control and
            // leaves the panel empty with no message.
            switch (tipas)
            {
                case 1:
                    // Mode 1 expects four arguments: args[2] and args[3] go to WriteToFile, which
                    // returns an empty string on success and error text otherwise. The form closes
                    // and the application exits afterwards even when that text is non-empty; only
                    // an exception keeps the window open.
                    if (args.Length == 4)
                    {
                        try
                        {
                            Text = Program.TranslateText("WFILETITLE", "Fendezo - rašymas į failą");
                            UCLogToFile ucLog = new UCLogToFile();
                            AddControl(ucLog);
                            prn = ucLog.WriteToFile(psw, args[2], args[3]);
                            if (prn != "") ok = false;
                        }
                        catch (System.SystemException ex)
                        {
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                        Close();
                        Application.Exit();
                    }
                    break;
                case 2:
                    // Fourteen arguments carry a full message and server setup, with args[2] to
                    // args[13] passed through in order and only port and SSL converted first.
                    if (args.Length == 14)
                    {
                        try
                        {
                            // A port that is not an integer falls back to 25: args[9] = "smtp"
                            // gives 25, while "587" gives 587. An SSL flag other than "true" or
                            // "false" in any case gives false.
                            int port = Int32.TryParse(args[9], out int _port) ? _port : 25;
                            bool enableSSL = Boolean.TryParse(args[12], out bool _enableSSL) ? _enableSSL : false;
                            Text = Program.TranslateText("FENDEZO", "Fendezo el. pašto siuntimas");
                            AddControl(new UCSendMail(psw, args[2], args[3], args[4], args[5], args[6], args[7], args[8], port, args[10], args[11], enableSSL, args[13], this));
                        }
                        catch (System.SystemException ex)
                        {
                            // Only SystemException is caught; its message is kept in prn, shown
                            // once Execute returns, and OK reads false.
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                    }
                    else if (args.Length == 9)
                    {
                        try
                        {
                            Text = Program.TranslateText("FENDEZO", "Fendezo el. pašto siuntimas");
                            AddControl(new UCSendMail(psw, args[2], args[3], args[4], args[5], args[6], args[7], args[8], this));
                        }
                        catch (System.SystemException ex)
                        {
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                    }
                    else if (args.Length == 3)
                    {
                        try
                        {
                            Text = Program.TranslateText("FENDEZO", "Fendezo el. pašto siuntimas");
                            AddControl(new UCSendMail(psw, "", "", "", "", "", "", "", 25, "", "", true, "", this));
                        }
                        catch (System.SystemException ex)
                        {
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                    }
                    break;
                case 3:
                    if (args.Length == 5)
                    {
                        try
                        {
                            Text = Program.TranslateText("FENDEZO", "Fendezo el. laiško siuntimas");
                            // args[4] must be a whole number within Int64 range. Convert.ToInt64
                            // otherwise throws FormatException or OverflowException, both
                            // SystemExceptions, so the text lands in prn.
                            AddControl(new UCSendMailSendSarItem(psw, args[2], args[3], Convert.ToInt64(args[4]), this));
                        }
                        catch (System.SystemException ex)
                        {
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                    }
                    break;
                case 4:
                    if (args.Length == 4)
                    {
                        try
                        {
                            Text = Program.TranslateText("PRAGMAURL", "Fendezo - URL atidarymas su Microsoft Edge");
                            // This control takes the form as its first argument, whereas the mail
                            // controls take it last.
                            AddControl(new UCStartMicrosoftEdgeUrl(this, psw, args[2], args[3]));
                        }
                        catch (System.SystemException ex)
                        {
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                    }
                    break;
                case 5:
                    if (args.Length == 5)
                    {
                        try
                        {
                            Text = Program.TranslateText("PRAGMAA", "Automatiškas Fendezo el. laiško siuntimas");
                            // Mode 5 takes the same arguments as mode 3, but its control receives
                            // no form reference.
                            AddControl(new UCSendMailSendSarItemAuto(psw, args[2], args[3], Convert.ToInt64(args[4])));
                        }
                        catch (System.SystemException ex)
                        {
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                    }
                    break;
                case 6:
                    // Mode 6 parses port and SSL as mode 2 does and builds UCSendMailAuto, which
                    // sends from its constructor, so the mail goes out before AddControl runs.
                    if (args.Length == 14)
                    {
                        try
                        {
                            int port = Int32.TryParse(args[9], out int _port) ? _port : 25;
                            bool enableSSL = Boolean.TryParse(args[12], out bool _enableSSL) ? _enableSSL : false;
                            Text = Program.TranslateText("FENDEZO", "Fendezo el. pašto siuntimas");
                            AddControl(new UCSendMailAuto(psw, args[2], args[3], args[4], args[5], args[6], args[7], args[8], port, args[10], args[11], enableSSL, args[13]));
                        }
                        catch (System.SystemException ex)
                        {
                            prn = ex.Message;
                            ok = false;
                            return;
                        }
                    }
                    break;
                default:
                    // Unknown modes, including 0 after a failed parse, end the application without
                    // a message, since prn is still empty.
                    Application.Exit();
                    break;
            }
        }

        private void FMain_Load(object sender, EventArgs e)
        {
            // Parsing on Load puts tipas and psw in place before Shown calls Execute.
            ExamineArgs();
        }

        private void FMain_Shown(object sender, EventArgs e)
        {
            Execute();
            // A panel that failed to start leaves the window empty, so its error is shown; a
            // window that closed itself (mode 1) shows nothing.
            if (prn != "" && !IsDisposed)
                MessageBox.Show(prn, Text);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out pnlMain one pixel in from the client edge (558x621 inside a 560x623 client) and
        /// anchors it so it grows with the form. The window stays on top, is centered, and has no
        /// maximize or minimize box.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FMain));
            this.pnlMain = new Panel();
            this.SuspendLayout();
            // 
            // pnlMain
            // 
            this.pnlMain.Anchor = AnchorStyles.Top | AnchorStyles.Bottom |
                AnchorStyles.Left | AnchorStyles.Right;
            this.pnlMain.Location = new Point(1, 1);
            this.pnlMain.Name = "pnlMain";
            this.pnlMain.Size = new Size(558, 621);
            this.pnlMain.TabIndex = 1;
            // 
            // FMain
            // 
            this.AutoScaleMode = AutoScaleMode.None;
            this.ClientSize = new Size(560, 623);
            this.Controls.Add(this.pnlMain);
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new Size(576, 662);
            this.Name = "FMain";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Tag = "FENDEZO";
            this.Text = "Fendezo - papildomos funkcijos";
            this.TopMost = true;
            this.Load += new EventHandler(this.FMain_Load);
            this.Shown += new EventHandler(this.FMain_Shown);
            this.ResumeLayout(false);
        }
    }
}
