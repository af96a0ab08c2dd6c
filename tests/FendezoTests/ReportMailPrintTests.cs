/*
 * Drives the report window's mail, export and print buttons end to end and checks what leaves the
 * program: mail reaching an in-process SMTP server, files written to disk, and PDF files counted
 * in a folder. Each modal window is answered by a handler registered through Ui.WhenShown before
 * the click that opens it. The click blocks inside the modal loop, and the handler's timer only
 * ticks there. Tests set the export type back to PDF before closing, so the choice they change
 * does not leak into later tests.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using FMailParameters = BrameNo.FMailParameters;
using Fendezo32RS;
using Fendezo32RS.ModalForm;
using Xunit;

namespace FendezoTests
{
    /// <summary>
    /// Sharing the collection with ReportWindowTests keeps xUnit from running these tests in
    /// parallel with those, since all of them use the same open forms, saved settings and console.
    /// </summary>
    [Collection("Windows")]
    public class ReportMailPrintTests
    {
        /// <summary>
        /// A print job counts as arrived when a new PDF file appears in this folder under the user
        /// profile.
        /// </summary>
        static readonly string PdfFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF");

        static int Printed()
        {
            return Directory.Exists(PdfFolder) ? Directory.GetFiles(PdfFolder, "*.pdf").Length : 0;
        }

        static void WaitForPrinted(int count)
        {
            // Polls every 100 ms for at most 300 rounds, about 30 seconds, then asserts the exact
            // count, so an extra file fails the test just as a missing one does.
            for (int i = 0; i < 300 && Printed() < count; i++) Thread.Sleep(100);
            Assert.Equal(count, Printed());
        }

        [Fact]
        public void SendByMailDeliversTheExportedReport()
        {
            using (SmtpListener smtp = new SmtpListener())
            {
                // Saves mail settings that point at the listener's randomly chosen port, so the
                // mail window sends to it.
                Ui.StoreSettings(smtp.Port);
                FMain main = ReportWindowTests.StartReport("Reports\\Pardavimai.rdl", "Nr=5&Kodas=A");
                string attachment = null;
                Ui.WhenShown<ModalWindow>(window =>
                {
                    attachment = (string)Ui.Find<ListBox>(window, "lbxAttachments").Items[0];
                    Ui.Find<TextBox>(window, "tbxTo").Text = "boss@example.com";
                    Ui.Find<Button>(window, "btnSend").PerformClick();
                    // The test takes a light green info box as the mark of a finished send.
                    Assert.Equal(Color.LightGreen, Ui.Find<RichTextBox>(window, "rtbxInfo").BackColor);
                    Ui.Find<Button>(window, "btnCancel").PerformClick();
                });
                Ui.Find<Button>(main, "btnSendAttached").PerformClick();

                // With no file name argument, the attachment takes the report's name with the .pdf
                // extension and sits in the Failai folder beside the program assembly.
                Assert.Equal(Path.GetDirectoryName(typeof(FMain).Assembly.Location) + "\\Failai\\Pardavimai.pdf", attachment);
                SmtpListener.Mail mail = smtp.Mails.Single();
                Assert.Equal("boss@example.com", mail.Recipients.Single());
                // The attachment's file name shows up in the raw DATA text the listener kept.
                Assert.Contains("Pardavimai.pdf", mail.Data);
                main.Close();
            }
        }

        [Fact]
        public void MailWindowNamesFileFromArgumentAndCancelClosesOnlyIt()
        {
            FMain main = ReportWindowTests.StartReport("Reports\\Pardavimai.rdl", "Nr=5&Kodas=A", "Saskaita");
            Ui.Find<ListBox>(main, "lbxFailoTipas").SelectedItem = "MS Excel";
            bool settingsShown = false;
            ModalWindow mailWindow = null;
            Ui.WhenShown<ModalWindow>(window =>
            {
                mailWindow = window;
                Assert.EndsWith("Saskaita.xls", (string)Ui.Find<ListBox>(window, "lbxAttachments").Items[0]);
                // Registered inside the first handler because the settings window only opens from
                // the mail window's button.
                Ui.WhenShown<FMailParameters>(settings => { settingsShown = true; settings.Close(); });
                Ui.Find<Button>(window, "btnChangeMailSettings").PerformClick();
                Ui.Find<Button>(window, "btnCancel").PerformClick();
            });
            Ui.Find<Button>(main, "btnSendAttached").PerformClick();
            // Lets the messages queued while the mail window closed run before its state is
            // checked.
            Ui.Pump();

            Assert.True(settingsShown);
            Assert.False(mailWindow.Visible);
            // The Excel export was still written into Failai, under the name given as the third
            // argument.
            Assert.Contains("Nr = 5", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Failai", "Saskaita.xls")));
            Assert.False(main.IsDisposed);
            Assert.True(main.Visible);
            // Restores PDF before closing, because the selected export type is saved on close and
            // would otherwise carry into later tests.
            Ui.Find<ListBox>(main, "lbxFailoTipas").SelectedItem = "PDF";
            main.Close();
        }

        [Fact]
        public void PrintingReachesThePrinter()
        {
            FMain main = ReportWindowTests.StartReport("Reports\\Pardavimai.rdl", "Nr=5&Kodas=A");
            int before = Printed();
            // Quick print sends one job without any dialog.
            Ui.Find<Button>(main, "btnPrintQuick").PerformClick();
            WaitForPrinted(before + 1);

            // The second print goes through a dialog answered with its OK button, and the page
            // setup dialog below is only read and closed, so it adds no file.
            Ui.WhenShown<Form>(dialog => dialog.Controls.OfType<Button>().Single(b => b.Text == "OK").PerformClick());
            Ui.Find<Button>(main, "btnPrint").PerformClick();
            WaitForPrinted(before + 2);

            string pageSetup = null;
            Ui.WhenShown<Form>(dialog => { pageSetup = dialog.Text; dialog.Close(); });
            Ui.Find<Button>(main, "btnPageSetup").PerformClick();
            Assert.Equal("Page Setup", pageSetup);
            main.Close();
        }
    }
}
