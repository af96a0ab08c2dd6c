/*
 * Drives the FendezoMail windows and mail classes end to end. Each test starts FMain with a mode
 * number, a key and the arguments for that mode, presses its buttons, and checks what the windows
 * show. Mails go to an SmtpListener on a local port, and the test checks the recipients and data
 * the listener received. Sending tests write the settings to Ui.ConfigFile first, through the
 * settings dialog or Ui.StoreSettings, so the order of those steps matters. MailPars, MailMsg and
 * MailSender are also tested directly, outside any window.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BrameNo;
using BrameNo.Common;
using BrameNo.LorveNo;
using Xunit;

namespace FendezoTests
{
    /// <summary>
    /// xUnit runs the tests of one collection one after another, so these tests and MailQueueTests
    /// never run in parallel. They share Ui.ConfigFile, Ui.TranslationFile and open windows.
    /// </summary>
    [Collection("Windows")]
    public class FendezoMailTests
    {
        const string Key = "<ACCESS_PASSWORD>";

        [Fact]
        public void SettingsDialogSavesAndSendsTestMail()
        {
            using (SmtpListener smtp = new SmtpListener())
            {
                // Removing the config file means the settings checked at the end can only have
                // come from this dialog.
                File.Delete(Ui.ConfigFile);
                FMain main = Ui.StartFendezoMail("2", Key, "x");
                FInputDialog input = null;
                Ui.WhenShown<FMailParameters>(dialog =>
                {
                    Ui.Find<TextBox>(dialog, "tbxHost").Text = "127.0.0.1";
                    Ui.Find<TextBox>(dialog, "tbxPort").Text = smtp.Port.ToString();
                    Ui.Find<CheckBox>(dialog, "chxSSL").Checked = false;
                    Ui.Find<TextBox>(dialog, "tbxEmail").Text = "me@example.com";
                    Ui.Find<TextBox>(dialog, "pbxPsw").Text = "pw";
                    Ui.Find<RadioButton>(dialog, "rbtnHighPriority").Checked = true;
                    // This is registered inside the dialog handler so that it handles the input
                    // dialog opened by the test-mail button. It keeps that dialog so MyInput can
                    // be checked after the window closes.
                    Ui.WhenShown<FInputDialog>(d => { input = d; d.MyInputText = "to@example.com"; ((Button)d.AcceptButton).PerformClick(); });
                    Ui.Find<Button>(dialog, "btnTestMailPars").PerformClick();
                    // LightGreen marks a successful send, as LightPink marks a failure in
                    // MissingAttachmentShowsItsError.
                    Assert.Equal(Color.LightGreen, Ui.Find<RichTextBox>(dialog, "rtbxInfo").BackColor);
                    Ui.Find<TextBox>(dialog, "tbxPort").Text = "abc";
                    // With port "abc", the test expects some form, not a mail, and simply closes
                    // it. smtp.Mails.Single() below then proves that this second click sent
                    // nothing.
                    Ui.WhenShown<Form>(box => box.Close());
                    Ui.Find<Button>(dialog, "btnTestMailPars").PerformClick();
                    // The valid port is put back before saving, so the stored settings point at
                    // the listener.
                    Ui.Find<TextBox>(dialog, "tbxPort").Text = smtp.Port.ToString();
                    Ui.Find<Button>(dialog, "btnSave").PerformClick();
                });
                // Every dialog step above runs within this click, so the assertions below see
                // their results.
                Ui.Find<Button>(main, "btnChangeMailSettings").PerformClick();

                Assert.True(input.MyInput);
                Assert.Equal("to@example.com", smtp.Mails.Single().Recipients.Single());
                Assert.Contains("Bandomasis", smtp.Mails[0].Data);
                Assert.Equal("127.0.0.1 - prievadas " + smtp.Port + " ", Ui.Find<TextBox>(main, "tbxHostPortSSL").Text);
                Assert.True(Ui.Find<RadioButton>(main, "rbtnHighPriority").Checked);
                // The reading constructor, as in MailParsKeepsSevenLines, gives back "pw". The
                // sixth line of the file, which that test shows holds the password, does not
                // contain "pw" as plain text.
                MailPars stored = new MailPars(true);
                Assert.Equal("pw", stored.Psw);
                Assert.NotEqual("pw", File.ReadAllLines(Ui.ConfigFile)[5]);
                main.Close();
            }
        }
    
        [Fact]
        public void ComposeWindowSendsFilledMailWithPriorityAndAttachments()
        {
            using (SmtpListener smtp = new SmtpListener())
            {
                Ui.StoreSettings(smtp.Port);
                string first = Path.GetTempFileName(), second = Path.GetTempFileName();
                File.WriteAllText(first, "first");
                File.WriteAllText(second, "second");
                // Attachments come last as one ';'-separated list. Here it holds two files, which
                // gives two list items.
                FMain main = Ui.StartFendezoMail("2", Key, "ignored@example.com", "to@example.com", "bcc@example.com", "cc@example.com",
                    "Subject line", "Body text", "ignored.host", "99", "u", "p", "false", first + ";" + second);
                Assert.Equal("to@example.com", Ui.Find<TextBox>(main, "tbxTo").Text);
                Assert.Equal("sender@example.com", Ui.Find<TextBox>(main, "tbxFrom").Text);
                ListBox attachments = Ui.Find<ListBox>(main, "lbxAttachments");
                Assert.Equal(2, attachments.Items.Count);
                attachments.SelectedIndex = 1;
                // Removing index 1 drops the second file, so the list is [first].
                Ui.Find<Button>(main, "btnRemove").PerformClick();
                string added = Path.GetTempFileName(), replacement = Path.GetTempFileName();
                Ui.ChooseFile(added, "Open");
                // The chosen file is appended, so the list is [first, added].
                Ui.Find<Button>(main, "btnAdd").PerformClick();
                attachments.SelectedIndex = 1;
                Ui.ChooseFile(replacement, "Open");
                // OnDoubleClick is protected, so it is called through reflection. Double-clicking
                // index 1 with replacement chosen swaps the entry, so the list is [first,
                // replacement].
                attachments.GetType().GetMethod("OnDoubleClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(attachments, new object[] { EventArgs.Empty });
                Assert.Equal(new[] { first, replacement }, attachments.Items.Cast<string>());
                Ui.Find<RadioButton>(main, "rbtnLowPriority").Checked = true;
                Ui.Find<Button>(main, "btnSend").PerformClick();

                Assert.Equal(Color.LightGreen, Ui.Find<RichTextBox>(main, "rtbxInfo").BackColor);
                SmtpListener.Mail mail = smtp.Mails.Single();
                // The recipients are sorted on both sides because the test does not fix their
                // order. Bcc addresses reach the envelope like the others.
                Assert.Equal(new[] { "to@example.com", "cc@example.com", "bcc@example.com" }.OrderBy(a => a), mail.Recipients.OrderBy(a => a));
                Assert.Contains("Subject: Subject line", mail.Data);
                // Low priority maps to X-Priority 5; high maps to 1, as
                // MailSenderReportsErrorsAndMapsPriority shows.
                Assert.Contains("X-Priority: 5", mail.Data);
                Assert.Contains(Path.GetFileName(first), mail.Data);
                Assert.Contains(Path.GetFileName(replacement), mail.Data);
                Assert.DoesNotContain(Path.GetFileName(second), mail.Data);
                Assert.DoesNotContain(Path.GetFileName(added), mail.Data);
                // An exclusive open throws IOException if the sender still holds the attachment
                // open, so this proves the file was released.
                using (File.Open(first, FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
                Ui.Find<Button>(main, "btnCancel").PerformClick();
                // Cancel may either dispose the window or only hide it; both pass.
                Assert.True(main.IsDisposed || !main.Visible);
            }
        }

        [Fact]
        public void ComposeWindowFillsFromNineAndThreeArguments()
        {
            // The second argument sets the default priority, which the nine-argument window shows
            // as High checked.
            Ui.StoreSettings(25, "HIGH");
            FMain nine = Ui.StartFendezoMail("2", Key, "f@example.com", "to@example.com", "", "", "S", "B", "");
            Assert.Equal("S", Ui.Find<TextBox>(nine, "tbxSubject").Text);
            Assert.True(Ui.Find<RadioButton>(nine, "rbtnHighPriority").Checked);
            FMain three = Ui.StartFendezoMail("2", Key, "x");
            Assert.Equal("", Ui.Find<TextBox>(three, "tbxTo").Text);
            Assert.Equal("127.0.0.1 - prievadas 25 ", Ui.Find<TextBox>(three, "tbxHostPortSSL").Text);
            Button send = Ui.Find<Button>(three, "btnSend");
            // The Send button's screen rectangle, mapped back into the form, must lie wholly
            // inside the client area, so the button stays visible in this layout.
            Assert.True(three.ClientRectangle.Contains(three.RectangleToClient(send.RectangleToScreen(send.ClientRectangle))));
            nine.Close();
            three.Close();
        }

        [Fact]
        public void MissingAttachmentShowsItsError()
        {
            Ui.StoreSettings(25);
            string present = Path.GetTempFileName();
            // One attachment exists and one does not. The error names the missing path, and the
            // open below checks that the existing file was not left locked.
            FMain main = Ui.StartFendezoMail("2", Key, "", "to@example.com", "", "", "S", "B", "", "25", "", "", "false", present + ";/no/such.pdf");
            Ui.Find<Button>(main, "btnSend").PerformClick();
            RichTextBox info = Ui.Find<RichTextBox>(main, "rtbxInfo");
            Assert.Equal("Nerastas failas: /no/such.pdf", info.Text);
            Assert.Equal(Color.LightPink, info.BackColor);
            using (File.Open(present, FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
            main.Close();
        }

        [Fact]
        public void AutomaticModeSendsAndEnds()
        {
            using (SmtpListener smtp = new SmtpListener())
            {
                Ui.StoreSettings(smtp.Port);
                // In mode 6 the mail goes out with no button pressed, and the window disposes
                // itself.
                FMain main = Ui.StartFendezoMail("6", "LAUNCH_KEY_PLACEHOLDER", "", "auto@example.com", "", "", "Auto", "Body", "", "25", "", "", "false", "");
                Assert.Equal("auto@example.com", smtp.Mails.Single().Recipients.Single());
                Assert.True(main.IsDisposed);
            }
        }

        [Fact]
        public void LogModeAppendsDatedLineAndEnds()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "old\n");
            // Log mode takes a file and a text and appends one line after "old". The line starts
            // with the long date and ends with " - logged text".
            FMain main = Ui.StartFendezoMail("1", "LOG_ACCESS_KEY_PLACEHOLDER", file, "logged text");
            string[] lines = File.ReadAllLines(file);
            Assert.Equal(2, lines.Length);
            Assert.EndsWith(" - logged text", lines[1]);
            Assert.StartsWith(DateTime.Now.ToLongDateString(), lines[1]);
            Assert.True(main.OK);
            Assert.True(main.IsDisposed);
        }

        [Fact]
        public void UrlModeRunsToItsLaunchAndCloses()
        {
            // FMain is built directly here so the FormClosing handler can be attached before Show.
            // The label text is captured just before the window closes itself.
            FMain main = new FMain(new[] { "4", "EXTENSION_ACCESS_KEY_PLACEHOLDER", "1", "http://localhost/" });
            string shown = null;
            main.FormClosing += (s, e) => shown = Ui.Find<Label>(main, "lblMSG").Text;
            main.Show();
            Ui.Pump();
            Assert.Equal("Atidaromas Microsoft Edge...\n\nhttp://localhost/", shown);
            Assert.True(main.IsDisposed);
        }

        [Fact]
        public void WrongKeyOrModeShowsNoWindow()
        {
            FMain wrongKey = null;
            // Ui.Messages returns the messages shown during the action. A wrong key shows none,
            // for both three and nine arguments, and only disposes the window.
            Assert.Empty(Ui.Messages(() => wrongKey = Ui.StartFendezoMail("2", "wrong", "x")));
            Assert.True(wrongKey.IsDisposed);
            Assert.Empty(Ui.Messages(() => wrongKey = Ui.StartFendezoMail("2", "wrong", "f", "t", "", "", "S", "B", "")));
            Assert.True(wrongKey.IsDisposed);
            // A mode that is not a number leaves OK false and disposes the window.
            FMain notNumber = Ui.StartFendezoMail("x", Key);
            Assert.False(notNumber.OK);
            Assert.True(notNumber.IsDisposed);
        }

        [Fact]
        public void FewerThanTwoArgumentsListThem()
        {
            bool testFormShown = false;
            Ui.WhenShown<FTest>(form => { testFormShown = true; form.Close(); });
            // Calling the assembly entry point with a single argument lists the arguments: the
            // count, a blank line, then each argument in quotes. For example, ["only"] gives
            // "1\n\n'only'\n". The FTest form is also shown and closed by the handler above.
            string listed = Ui.Messages(() => typeof(FMain).Assembly.EntryPoint.Invoke(null, new object[] { new[] { "only" } })).Single();
            Assert.True(testFormShown);
            Assert.Equal("1\n\n'only'\n", listed);
        }

        [Fact]
        public void TranslationFileGivesWindowTexts()
        {
            // Translation lines take the form KEY=text. ResetTranslations makes the new file take
            // effect, and the finally block deletes it and resets again so later tests see the
            // default texts.
            File.WriteAllLines(Ui.TranslationFile, new[] { "FENDEZO=Mail sending", "TO=Recipient (To)" });
            Ui.ResetTranslations();
            try
            {
                FMain main = Ui.StartFendezoMail("2", Key, "x");
                Assert.Equal("Mail sending", main.Text);
                Assert.Equal("Recipient (To)", Ui.Find<Label>(main, "lblTo").Text);
                main.Close();
            }
            finally
            {
                File.Delete(Ui.TranslationFile);
                Ui.ResetTranslations();
            }
        }

        [Fact]
        public void MailParsKeepsSevenLines()
        {
            // Seven properties are saved as seven lines, and reading them back gives each value in
            // its own type.
            new MailPars(false) { Host = "h", Port = 465, SSL = true, Email = "e@x", Username = "u", Psw = "p", DefaultPriority = "LOW" }.Save();
            Assert.Equal(7, File.ReadAllLines(Ui.ConfigFile).Length);
            MailPars read = new MailPars(true);
            Assert.Equal(new object[] { "h", 465, true, "e@x", "u", "p", "LOW" },
                new object[] { read.Host, read.Port, read.SSL, read.Email, read.Username, read.Psw, read.DefaultPriority });
        }

        [Fact]
        public void MailMsgSplitsListsOnSemicolons()
        {
            MailMsg msg = new MailMsg { ToList = "a@x; b@x;", CCList = "" };
            // Splitting on ';' neither trims nor drops empty parts, so "a@x; b@x;" gives "a@x", "
            // b@x" and "". An empty list gives null instead.
            Assert.Equal(new[] { "a@x", " b@x", "" }, msg.To);
            Assert.Null(msg.CC);
        }

        [Fact]
        public void MailSenderReportsErrorsAndMapsPriority()
        {
            using (SmtpListener smtp = new SmtpListener())
            {
                string[] to = { "to@example.com" };
                // A successful send returns "OK", and priority "high" gives X-Priority 1. An
                // unknown priority such as "odd" adds no X-Priority header.
                Assert.Equal("OK", MailSender.SendMail(null, "f@example.com", to, null, null, "s", "b", "127.0.0.1", smtp.Port, "u", "p", false, null, "high"));
                Assert.Contains("X-Priority: 1", smtp.Mails[0].Data);
                Assert.Equal("OK", MailSender.SendMail(null, "f@example.com", to, null, null, "s", "b", "127.0.0.1", smtp.Port, "u", "p", false, null, "odd"));
                Assert.DoesNotContain("X-Priority", smtp.Mails[1].Data);
                // A missing attachment returns "Nerastas failas: " followed by its path. An
                // invalid sender address returns some other text than "OK".
                Assert.Equal("Nerastas failas: /none", MailSender.SendMail(null, "f@example.com", to, null, null, "s", "b", "127.0.0.1", smtp.Port, "u", "p", false, new[] { "/none" }, null));
                Assert.NotEqual("OK", MailSender.SendMail(null, "not an address", to, null, null, "s", "b", "127.0.0.1", smtp.Port, "u", "p", false, null, null));
            }
        }
    }
}
