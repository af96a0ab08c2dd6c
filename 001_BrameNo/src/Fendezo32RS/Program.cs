/*
 * Starts the reporting program. It checks that the Report Viewer assembly can be loaded, builds
 * the per-account configuration file path, and validates the command-line arguments before it runs
 * the FMain form. Each failure path writes its message to the console and shows it in a message
 * box captioned with GlbSettings.AppName. The paths it computes are kept in static fields and
 * exposed through read-only properties, which other code such as MailPars reads after Main has set
 * them.
 */
using System;
using System.Windows.Forms;
using System.Reflection;

namespace Fendezo32RS {
    public static class GlbSettings {
        public static string AppName = "Fendezo 3.2 - ataskaitos";
    }

    static class Program {

        private static String appStartup = "";
        private static String winVart = "";
        private static String configFile = "";

        /// <summary>
        /// Pagrindinis aplikacijos paleidimo taškas.
        /// </summary>
        [STAThread]
        static void Main(String[] args) {
           

            // These calls must come before any form is created, which is why they precede the
            // checks.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            try {

                Assembly myAssembly = Assembly.GetExecutingAssembly();
                string versija = myAssembly.GetName().Version.ToString();

                // Checking Microsoft Report Viewer installation
                if (!CheckIfReportViewer2015IsInstalled()) {
                    String sm1 = "Nerastas Microsoft Report Viewer 2015";
                    Console.WriteLine(sm1);
                    MessageBox.Show(sm1, GlbSettings.AppName);
                    Application.Exit();
                }
                else {

                    try {
                        // Configuration file path depends on the application folder and the used windows account.
                        appStartup = AppDomain.CurrentDomain.BaseDirectory;
                        winVart = System.Security.Principal.WindowsIdentity.GetCurrent().Name;
                        // Example: an account named "PC\name" gives a file "PC_name.dat" in the
                        // ExtKonfig folder under the application folder, and the verbatim string
                        // keeps its doubled backslashes in the path.
                        configFile = appStartup + @"\\ExtKonfig\\" + winVart.Replace(@"\", "_").ToString() + ".dat";
                    }
                    catch (SystemException ) {
                        // An empty path makes MailPars skip both reading and writing its settings.
                        configFile = "";
                    }

                    // checking program arguments
                    if (args.Length == 6 || args.Length == 7 || args.Length == 8) {
                        // The first argument must equal a fixed key exactly.
                        if (args[0].ToString() == "prAtskx+18vP32") {
                            // Check the application version
                            if (versija.StartsWith(args[1].ToString())) {

                                String exportFileName = "";
                                // The mode is compared after upper-casing, so "local" and "Local"
                                // also match, and any other value is rejected.
                                switch (args[2].ToString().ToUpper()) {
                                    case "LOCAL":
                                        // With 6 or 8 arguments exportFileName stays empty.
                                        if (args.Length == 7) {
                                            exportFileName = args[6].ToString();
                                        }
                                        RunReport(args, exportFileName);
                                        break;
                                    default:
                                        String sm2 = "Netinkamas paleidimo parametrų skaičius (" + args[2].ToString() + ")";
                                        Console.WriteLine(sm2);
                                        MessageBox.Show(sm2, GlbSettings.AppName);
                                        Application.Exit();
                                        break;
                                }
                            }
                            else {
                                String sm3 = "Netinkama Fendezo32RS.exe versija";
                                Console.WriteLine(sm3);
                                MessageBox.Show(sm3, GlbSettings.AppName);
                                Application.Exit();
                            }
                        }
                        else {
                            String sm4 = "Netinkamas paleidimo raktas";
                            Console.WriteLine(sm4);
                            MessageBox.Show(sm4, GlbSettings.AppName);
                            Application.Exit();
                        }
                    }
                    else {
                        String sm5 = "Netinkamas paleidimo parametrų skaičius";
                        Console.WriteLine(sm5);
                        MessageBox.Show(sm5, GlbSettings.AppName);
                        Application.Exit();
                    }
                }

            }
            catch (SystemException sysException) {

                // Only SystemException and its subclasses are caught here, and the exception's
                // message text is appended to the text shown.
                String sm6 = "Nenumatyta klaida: " + sysException.Message;
                Console.WriteLine(sm6);
                MessageBox.Show(sm6, GlbSettings.AppName);
                Application.Exit();
            }


        }

        // FMain is created outside Main, so that Main itself runs without the Report Viewer
        // assembly: a runtime may resolve FMain's field types when it compiles the method that
        // creates it.
        private static void RunReport(String[] args, String exportFileName) {
            // args[2] to args[5] are passed through unchanged, with an empty string in the fifth
            // position and the export file name last.
            Application.Run(new FMain(args[2].ToString(), args[3].ToString(), args[4].ToString(), args[5].ToString(), "", exportFileName));
        }

        private static bool CheckIfReportViewer2010IsInstalled() {
            try {
                // Loading by full strong name means any mismatch in version or key token counts as
                // missing, and every exception, not only FileNotFoundException, yields false.
                System.Reflection.Assembly.Load("Microsoft.ReportViewer.Common, Version=10.0.0.0, Culture=neutral,PublicKeyToken=B03F5F7F11D50A3A");
                return true;
            }
            catch (System.IO.FileNotFoundException) {
                return false;
            }
            catch {
                return false;
            }
        }

        private static bool CheckIfReportViewer2015IsInstalled() {
            try {
                System.Reflection.Assembly.Load("Microsoft.ReportViewer.Common, Version=12.0.0.0, Culture=neutral,PublicKeyToken=89845dcd8080cc91");
                return true;
            }
            catch (System.IO.FileNotFoundException) {
                return false;
            }
            catch {
                return false;
            }
        }

        /// <summary>
        /// These three values are empty until Main sets them, and ConfigFile stays empty if
        /// building the path failed.
        /// </summary>
        public static String AppStartup {
            get { return appStartup; }
        }

        public static String WinVart {
            get { return winVart; }
        }

        public static String ConfigFile {
            get { return configFile; }
        }

    }

   

}
