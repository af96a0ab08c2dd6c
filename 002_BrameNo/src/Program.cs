using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace BrameNo
{
    /// <summary>
    /// Start of FendezoMail.exe, and the settings and translation files that its windows share,
    /// also when they run inside Fendezo32RS.exe.
    /// </summary>
    static class Program
    {
        public static string AppName = "FendezoMail";

        private static string configFile = "";
        private static string translationFile = "";
        private static Dictionary<string, string> dictionary;

        static Program()
        {
            string appStartup = AppDomain.CurrentDomain.BaseDirectory;
            translationFile = Path.Combine(appStartup, "Translation.txt");
            try
            {
                // The same per-user file as Fendezo32RS.exe uses.
                string winVart = System.Security.Principal.WindowsIdentity.GetCurrent().Name;
                configFile = appStartup + @"\\ExtKonfig\\" + winVart.Replace(@"\", "_").ToString() + ".dat";
            }
            catch (SystemException)
            {
                configFile = "";
            }
        }

        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            if (args.Length < 2)
                Application.Run(new FTest(args));
            else
                Application.Run(new FMain(args));
        }

        public static string ConfigFile
        {
            get { return configFile; }
        }

        public static string TranslationFile
        {
            get { return translationFile; }
        }

        /// <summary>
        /// KEY=text lines of the translation file, read once; empty when there is no file.
        /// </summary>
        public static Dictionary<string, string> getDictionary()
        {
            if (dictionary == null)
            {
                dictionary = new Dictionary<string, string>();
                if (File.Exists(translationFile))
                {
                    foreach (string line in File.ReadAllLines(translationFile))
                    {
                        int eq = line.IndexOf('=');
                        if (eq > 0) dictionary[line.Substring(0, eq)] = line.Substring(eq + 1);
                    }
                }
            }
            return dictionary;
        }

        public static string TranslateText(string key, string text)
        {
            string translated;
            return getDictionary().TryGetValue(key, out translated) ? translated : text;
        }
    }
}
