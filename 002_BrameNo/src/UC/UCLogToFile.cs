/*
 * Appends a timestamped line to a text file while a centered label shows progress, but only when
 * the caller passes the expected key. Failures are not thrown; the exception message is returned
 * instead.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Security.Cryptography;
using System.IO;
using System.Security.Principal;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Xsl;
using System.Windows.Forms;
using System.Data.Odbc;


namespace BrameNo.UC
{
    public class UCLogToFile : UserControl
    {
        private IContainer components;
        private Label lblMSG;

        public UCLogToFile()
        {
            InitializeComponent();
        }



        #region Mano aprašyti metodai DialogUC (failo) viduje 
        /// <summary>
        /// Returns an empty string both on success and when the key does not match. On failure it
        /// returns the exception message, such as the text of a DirectoryNotFoundException for a
        /// missing folder.
        /// </summary>
        public string WriteToFile(string p, string file, string textToLog)
        {
            string ret = "";

            if (p == "LOG_ACCESS_KEY_PLACEHOLDER")
            {
                try
                {
                    lblMSG.Text = Program.TranslateText("WFILE", "Prašome palaukti, vykdoma rašymo į failą funkcija...");
                    // Refresh repaints the label at once, because the write runs on the UI thread
                    // and the text would otherwise appear only after the method returns.
                    lblMSG.Refresh();
              
                    // The true argument opens the file for appending and creates it if absent, so
                    // earlier lines are kept. The using block closes the file even when an
                    // exception is thrown.
                    using (StreamWriter sw = new StreamWriter(@file, true))
                    {
                        // Each line is the long date and long time in the current culture, then "
                        // - ", then the text.
                        sw.WriteLine(DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString() + " - " + textToLog);
                        lblMSG.Text = Program.TranslateText("WFILESUC", "Rašymas į failą, įvykdyta sėkmingai.");
                        lblMSG.Refresh();
                    }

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
            this.lblMSG.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point, 186);
            this.lblMSG.Location = new Point(0, 0);
            this.lblMSG.Name = "lblMSG";
            this.lblMSG.Size = new Size(497, 400);
            this.lblMSG.TabIndex = 1;
            this.lblMSG.Text = "...";
            this.lblMSG.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // UCLogToFile
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.lblMSG);
            this.Name = "UCLogToFile";
            this.Size = new Size(500, 400);
            this.ResumeLayout(false);
        }
    }
}
