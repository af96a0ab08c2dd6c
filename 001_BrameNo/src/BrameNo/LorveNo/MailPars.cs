/*
 * Loads and saves one set of mail connection settings in the per-account file whose path
 * Program.ConfigFile supplies, and keeps them in private fields behind plain properties. The file
 * is read only when the constructor is asked to read it, and Save rewrites the whole file, so the
 * line order in ReadFromFile and WriteToFile must stay matched. In both directions the password
 * goes through DP with pswEntropy and the CurrentUser scope. Three read-only properties build
 * display strings from the fields.
 */
using System;
using System.Linq;
using System.Text;
using BrameNo.Common;
using System.IO;
using System.Security.Cryptography;
using Fendezo32RS;

namespace BrameNo.LorveNo {
    /// <summary>
    /// Per-user mail settings, stored as seven lines in Program.ConfigFile: host, port, "true" or
    /// "false", email, username, encrypted password and default priority.
    /// </summary>
    public class MailPars {

        // Constructor
        public MailPars(bool readFromConfigFile) {
            // With false, the fields keep their initializers: port 25, SSL on, and empty strings
            // everywhere else.
            if (readFromConfigFile) {
                ReadFromFile();
            }
        }

        // private fields
        private string pswEntropy = "8m3+man";
        private string host = "";
        private int port = 25;
        private bool ssl = true;
        private string email = "";
        private string username = "";
        private string encPsw = "";
        private string psw = "";
        private string defaultPriority = "";


        // Parameters should be read from configuration file
        private void ReadFromFile() {
            // An empty path means Program could not build one, so reading is skipped and the
            // defaults stay.
            if (Program.ConfigFile != "") {
                if (System.IO.File.Exists(Program.ConfigFile)) {
                    using StreamReader sr = new StreamReader(Program.ConfigFile);
                    for (int i = 0; i < 7; i++) {
                        // A short file stops filling fields where it ends: a file with only three
                        // lines sets host, port and SSL, and email, username, password and
                        // priority keep their previous values.
                        if (!sr.EndOfStream) {
                            switch (i) {
                                case 0:
                                    this.Host = sr.ReadLine();
                                    break;
                                case 1:
                                    string portText = sr.ReadLine();
                                    try {
                                        // A line that does not parse, such as "abc" or an empty
                                        // line, leaves Port unchanged, which is 25 by default.
                                        this.Port = Int32.Parse(portText);
                                    }
                                    catch (Exception) {
                                       // Do nothing
                                    }
                                    break;
                                case 2:
                                    string sslText = sr.ReadLine();
                                    // Only the exact text "true" turns SSL on, so "True" or an
                                    // empty line turns it off.
                                    if (sslText == "true") {
                                        this.SSL = true;
                                    }
                                    else {
                                        this.SSL = false;
                                    }
                                    break;
                                case 3:
                                    this.Email = sr.ReadLine();
                                    break;
                                case 4:
                                    this.Username = sr.ReadLine();
                                    break;
                                case 5:
                                    this.EncPsw = sr.ReadLine();
                                    try {
                                        // On CryptographicException both the stored and the plain
                                        // password are cleared, so a value the call rejects loads
                                        // as no password instead of failing the whole read.
                                        Psw = DP.Unprotect(EncPsw, pswEntropy, DataProtectionScope.CurrentUser);
                                    }
                                    catch (CryptographicException ) {
                                        this.EncPsw = "";
                                        this.Psw = "";
                                    }
                                    break;
                                case 6:
                                    this.DefaultPriority = sr.ReadLine();
                                    break;

                            }
                        }
                    }
                    sr.Close();
                }
            }

        }


        // Save parameters to configuration file
        public void Save() {
           WriteToFile();
        }


        private void WriteToFile() {
            if (Program.ConfigFile != "") {

                string folder = System.IO.Path.GetDirectoryName(Program.ConfigFile);
                if (!System.IO.Directory.Exists(folder)) {
                    System.IO.Directory.CreateDirectory(folder);
                }
                
                // Passing false as the second argument overwrites any earlier file instead of
                // appending to it.
                StreamWriter sw = new StreamWriter(Program.ConfigFile, false, Encoding.UTF8);
                // This order must match cases 0 to 6 in ReadFromFile.
                sw.WriteLine(host);
                sw.WriteLine(port.ToString());
                if (ssl) {
                    sw.WriteLine("true");
                }
                else {
                    sw.WriteLine("false");
                }
                sw.WriteLine(email);
                sw.WriteLine(username);
                // This local shadows the encPsw field, so the EncPsw property keeps whatever it
                // held before Save.
                string encPsw = DP.Protect(psw, pswEntropy, DataProtectionScope.CurrentUser);
                sw.WriteLine(encPsw);
                sw.WriteLine(defaultPriority);
                sw.Close();
            }
        }

        public string Host { get { return host; } set { host = value; } }
        public int Port { get { return port; } set { port = value; } }
        public bool SSL { get { return ssl; } set { ssl = value; } }
        public string Email { get { return email; } set { email = value; } }
        public string Username { get { return username; } set { username = value; } }
        public string EncPsw { get { return encPsw; } set { encPsw = value; } }
        public string Psw { get { return psw; } set { psw = value; } }
        public string DefaultPriority { get { return defaultPriority; } set { defaultPriority = value; } }

        public string HostPortSSL { 
            get {
                string sslText = "";
                if (ssl) {
                    sslText = "(SSL)";
                }
                if (host != "") {
                    // Example: host "h", port 587 and SSL on give "h - prievadas 587 (SSL)", and
                    // with SSL off the text ends in a space.
                    return host + " - prievadas " + port.ToString()+" "+ sslText;
                }
                else {
                    return "";
                }
            } 
        }

        public string UserInfo { 
            get {
                
                    return username;
                
            } 
        }

        public string PswInfo { 
            get {
                // The mask has a fixed length, so it does not show how long the password is.
                if (psw != "") {
                    return "*********";
                }
                else {
                    return "";
                }
            } 
        }
    }

}
