/*
 * Starts the report window in-process with fixed arguments and checks its start checks, messages,
 * rendered parameter lines, clipboard copy and remembered export type. StartReport is the shared
 * entry used by these tests and by the mail and print tests. It constructs the window, shows it
 * and pumps messages so loading finishes before any assertion. Message boxes are collected through
 * Ui.Messages, and the program's own entry point is called directly to read what it writes to the
 * console. One test instead runs a lone copy of the executable under mono in an empty folder.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Fendezo32RS;
using Xunit;

namespace FendezoTests
{
    [Collection("Windows")]
    public class ReportWindowTests
    {
        static readonly string Folder = AppDomain.CurrentDomain.BaseDirectory;

        /// <summary>
        /// Arguments go in the order type, connection, report path, parameters, an empty value and
        /// the export file name; parameters are name=value pairs joined by &amp;, as in
        /// Nr=5&amp;Kodas=A.
        /// </summary>
        public static FMain StartReport(string rdl, string parameters, string fileName = "")
        {
            FMain form = new FMain("Local", "Provider=SQLOLEDB", rdl, parameters, "", fileName);
            form.Show();
            Ui.Pump();
            return form;
        }

        /// <summary>
        /// The tests compare this text against the expected lines: the report name, each parameter
        /// as name = value, and the subreport.
        /// </summary>
        static string Shown(FMain main)
        {
            return Ui.Find<TextBox>(main, "output").Text;
        }

        static string RunProgram(params string[] args)
        {
            // Console output is captured in a StringWriter; the finally block restores the real
            // writer even when the entry point throws, so later tests still print normally.
            TextWriter console = Console.Out;
            StringWriter output = new StringWriter();
            Console.SetOut(output);
            try
            {
                // The argument array is wrapped in an object array because it is the entry point's
                // single parameter; Ui.Messages closes any box the program shows.
                Ui.Messages(() => typeof(FMain).Assembly.EntryPoint.Invoke(null, new object[] { args }));
            }
            finally
            {
                Console.SetOut(console);
            }
            return output.ToString().Trim();
        }

        [Fact]
        public void StartChecksShowTheirMessages()
        {
            // Each wrong start gives its own console line: a bad first argument, an unexpected
            // second, too few arguments, and six arguments with the Server type.
            Assert.Equal("Netinkamas paleidimo raktas", RunProgram("wrong", "1", "Local", "c", "r.rdl", ""));
            Assert.Equal("Netinkama Fendezo32RS.exe versija", RunProgram("prAtskx+18vP32", "9", "Local", "c", "r.rdl", ""));
            Assert.Equal("Netinkamas paleidimo parametrų skaičius", RunProgram("prAtskx+18vP32", "1", "Local"));
            Assert.Equal("Netinkamas paleidimo parametrų skaičius (Server)", RunProgram("prAtskx+18vP32", "1", "Server", "c", "r.rdl", ""));
        }

        [Fact]
        public void MissingReportViewerIsReported()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(folder);
            // Only the executable is copied, so none of its dependencies are present beside it in
            // the new folder.
            File.Copy(Path.Combine(Folder, "Fendezo32RS.exe"), Path.Combine(folder, "Fendezo32RS.exe"));
            ProcessStartInfo start = new ProcessStartInfo("mono", "Fendezo32RS.exe") { WorkingDirectory = folder, UseShellExecute = false, RedirectStandardOutput = true };
            using (Process program = Process.Start(start))
            {
                Assert.Equal("Nerastas Microsoft Report Viewer 2015", program.StandardOutput.ReadLine());
                // Kill ends the process once the first line is read; the test does not wait for it
                // to exit.
                program.Kill();
            }
        }

        [Fact]
        public void LocalReportShowsParametersAndSubreport()
        {
            FMain main = StartReport("Reports\\Pardavimai.rdl", "Nr=5&Kodas=A");
            // The title ends with the report file name in parentheses.
            Assert.Equal("Fendezo 3.2 - ataskaitos (Pardavimai.rdl lokali ataskaita)", main.Text);
            Assert.Equal(new[] { "Pardavimai", "Nr = 5", "Kodas = A", "Subreport Detales" }, Shown(main).Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries));
            int renderings = 0;
            Ui.Find<Microsoft.Reporting.WinForms.ReportViewer>(main, "viewerInstance").RenderingComplete += (s, e) => renderings++;
            Ui.Find<Button>(main, "btnRefresh").PerformClick();
            // One refresh renders the report exactly once.
            Assert.Equal(1, renderings);
            // OnClick is protected, so reflection raises the click; the window then copies the
            // connection, report path and parameters, each quoted, to the clipboard, without the
            // type argument.
            Ui.Find<Label>(main, "label1").GetType().GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Ui.Find<Label>(main, "label1"), new object[] { EventArgs.Empty });
            Assert.Equal("\"Provider=SQLOLEDB\" \"Reports\\Pardavimai.rdl\" \"Nr=5&Kodas=A\"", Clipboard.GetText());
            Ui.Find<Button>(main, "btnClose").PerformClick();
            Assert.True(main.IsDisposed);
        }

        [Fact]
        public void BadInputsShowTheirMessages()
        {
            FMain main = null;
            // A value that fails to convert yields one message naming the pair as Nr > abc, yet
            // the other parameter is still shown, so one bad pair does not stop the rest.
            string message = Ui.Messages(() => main = StartReport("Reports\\Pardavimai.rdl", "Nr=abc&Kodas=A")).Single();
            Assert.StartsWith("Klaida nustatant parametrus (Nr > abc): ", message);
            Assert.Contains("Kodas = A", Shown(main));
            main.Close();
            // First only needs the data source error to be the first box shown.
            Assert.StartsWith("Klaida kuriant duomenų šaltinį: ", Ui.Messages(() => StartReport("Reports\\Sarasas.rdl", "Nr=1").Close()).First());
            // A trailing & leaves the window disposed during loading, so Show throws
            // ObjectDisposedException instead of showing it.
            main = new FMain("Local", "Provider=SQLOLEDB", "Reports\\Pardavimai.rdl", "Nr=5&", "", "");
            Assert.Throws<ObjectDisposedException>(() => main.Show());
            Assert.True(main.IsDisposed);
            main = new FMain("Local", "Provider=SQLOLEDB", "Reports\\Nera.rdl", "Nr=1", "", "");
            // Record.Exception swallows whatever Show throws after the missing file message, and
            // the window ends disposed.
            Assert.Matches("^Nerastas .*Reports.Nera\\.rdl failas$", Ui.Messages(() => Record.Exception(() => main.Show())).Single());
            Assert.True(main.IsDisposed);
            // The type argument is compared case-sensitively: lowercase local is refused with a
            // message.
            main = new FMain("local", "Provider=SQLOLEDB", "Reports\\Pardavimai.rdl", "Nr=5", "", "");
            Assert.Equal("Tokio ataskaitos tipo atidaryti negalima, jo atidarymas nėra numatytas", Ui.Messages(() => Record.Exception(() => main.Show())).Single());
            Assert.True(main.IsDisposed);
            // An empty parameter string raises no message and still renders the subreport.
            Assert.Empty(Ui.Messages(() => main = StartReport("Reports\\Pardavimai.rdl", "")));
            Assert.Contains("Subreport Detales", Shown(main));
            main.Close();
        }

        [Fact]
        public void ExportTypeIsRememberedAndExportWritesIt()
        {
            FMain main = StartReport("Reports\\Pardavimai.rdl", "Nr=5&Kodas=A", "Saskaita");
            Ui.Find<ListBox>(main, "lbxFailoTipas").SelectedItem = "MS Word";
            main.Close();
            Type settings = typeof(FMain).Assembly.GetType("Fendezo32RS.Properties.Settings");
            object defaults = settings.GetProperty("Default").GetValue(null);
            // Reload rereads the stored settings by reflection, so the next check proves the
            // choice was saved on close and not merely held in memory.
            settings.GetMethod("Reload").Invoke(defaults, null);
            main = StartReport("Reports\\Pardavimai.rdl", "Nr=5&Kodas=A", "Saskaita");
            Assert.Equal("MS Word", Ui.Find<ListBox>(main, "lbxFailoTipas").SelectedItem);

            // The path has no extension; exporting as MS Word adds .doc to it.
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + "Saskaita");
            // Registered before the click because the save dialog blocks inside btnExport's
            // handler.
            Ui.ChooseFile(path, "Save");
            Ui.Find<Button>(main, "btnExport").PerformClick();
            Assert.Contains("Nr = 5", File.ReadAllText(path + ".doc"));
            // Back to PDF so the remembered type does not affect other tests.
            Ui.Find<ListBox>(main, "lbxFailoTipas").SelectedItem = "PDF";
            main.Close();
        }
    }
}
