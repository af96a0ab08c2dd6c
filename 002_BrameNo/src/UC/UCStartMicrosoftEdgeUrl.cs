/*
 * Shows a status label while asking the shell to open a URL through the microsoft-edge: protocol,
 * then shuts the application down. The constructor stores the main form, a key, a version string
 * and the URL. The control's Load event runs the launch, closes the main form and calls
 * Application.Exit, so the control only lasts until it is first shown.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Xsl;
using System.Windows.Forms;
using System.Data.Odbc;


namespace BrameNo.UC
{
    public class UCStartMicrosoftEdgeUrl : UserControl {

        private FMain fMain;

        private IContainer components;
        private Label lblMSG;

        #region Konstruktorius
        public UCStartMicrosoftEdgeUrl(FMain fMain, string p,string versija, string url)
        {
            this.fMain = fMain;
            this.p = p;
            this.versija = versija;
            this.url = url;
            InitializeComponent();

        }

        #endregion

        #region Kintamieji
        string p = "";

        string versija = "";
        string url = "";
        #endregion



        #region Mano aprašyti metodai DialogUC (failo) viduje 
        /// <summary>
        /// Launches only when the stored key matches; otherwise it returns an empty string and
        /// leaves the label unchanged. If the process cannot be started, the exception message is
        /// returned.
        /// </summary>
        public string OpenURLMicrosoftEdge()
        {
            string ret = "";

            if (p == "EXTENSION_ACCESS_KEY_PLACEHOLDER")
            {
                try
                {
                    lblMSG.Text = Program.TranslateText("OPENING", "Atidaromas") + " Microsoft Edge...\n\n" + this.url;
                    lblMSG.Refresh();

                    // The stored URL is appended unchanged after the protocol prefix, and
                    // Process.Start hands the combined string to the shell.
                    Process.Start("microsoft-edge:" + this.url);

                    lblMSG.Text = Program.TranslateText("OPEN", "Atidarytas") + " Microsoft Edge\n\n" + this.url;
                    lblMSG.Refresh();
              
                    ret = "";

                }
                catch (Exception exe)
                {
                    ret += exe.Message;
                }
            }
            else
            {
                ret = "";
                return ret;
            }
            return ret;
        }


        #endregion

        #region UC metodai
        private void UCStartMicrosoftEdgeUrl_Load(object sender, EventArgs e)
        {
            // The return value is discarded, so the main form and the application close whether
            // the launch succeeded, failed or was skipped for a wrong key.
            OpenURLMicrosoftEdge();

            //Close Fendezo core
            fMain.Close();

            //Close System
            Application.Exit();
        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lblMSG = new Label();
            this.SuspendLayout();
            // 
            // lblMSG
            // 
            this.lblMSG.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lblMSG.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, 186);
            this.lblMSG.Location = new Point(13, 12);
            this.lblMSG.Name = "lblMSG";
            this.lblMSG.Size = new Size(819, 142);
            this.lblMSG.TabIndex = 1;
            this.lblMSG.Text = "...";
            // 
            // UCStartMicrosoftEdgeUrl
            // 
            this.AutoScaleMode = AutoScaleMode.None;
            this.Controls.Add(this.lblMSG);
            this.Name = "UCStartMicrosoftEdgeUrl";
            this.Size = new Size(852, 171);
            this.Load += new EventHandler(this.UCStartMicrosoftEdgeUrl_Load);
            this.ResumeLayout(false);
        }
    }
}
