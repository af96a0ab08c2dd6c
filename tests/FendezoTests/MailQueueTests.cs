/*
 * Tests the database modes of FendezoMail against the TdsServer loopback server. Each test copies
 * MailSendSar.xml to a temporary file, serves it through Connect, and passes the resulting
 * connection string to FMain. It then reads the file back with Stored to check what the program
 * wrote to the queue rows. A test that edits the data file does so before calling Connect.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BrameNo;
using SqlServerStandIn;
using Xunit;

namespace FendezoTests
{
    [Collection("Windows")]
    public sealed class MailQueueTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance for each test, so each test works on its own copy, and no
        /// test's writes reach another.
        /// </summary>
        readonly string dataFile = Path.GetTempFileName();
        /// <summary>
        /// This is set only by Connect; it stays null in a test that never connects, hence the null
        /// check in Dispose.
        /// </summary>
        TdsServer server;

        public MailQueueTests()
        {
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MailSendSar.xml"), dataFile, true);
        }

        /// <summary>Starts the stand-in on the data file as it stands now; returns its connection string.</summary>
        string Connect()
        {
            server = new TdsServer(0, new MailStore(dataFile));
            return "Data Source=127.0.0.1," + server.Port + ";Initial Catalog=PrData40D;User ID=fendezo;Password=fendezo";
        }

        public void Dispose()
        {
            server?.Stop();
        }

        DataRow[] Stored(string id)
        {
            DataSet data = new DataSet();
            data.ReadXml(dataFile);
            // The cast to string shows that the ID column is read back as text, so rows are
            // matched by the string id.
            return data.Tables[0].Select().Where(r => (string)r["MailSendSarID"] == id).ToArray();
        }

        [Fact]
        public void QueuedMailIsShownEditedSentAndRecorded()
        {
            string connection = Connect();
            File.WriteAllLines(Ui.TranslationFile, new[] { "SEND=Send now" });
            Ui.ResetTranslations();
            using (SmtpListener smtp = new SmtpListener())
            {
                Ui.StoreSettings(smtp.Port);
                // The third argument must match a version number, since "7" gives the version
                // message in UnknownIdOrWrongVersionShowsItsMessageAndEnds. The fifth selects the
                // queue row, where "99" finds no data.
                FMain main = Ui.StartFendezoMail("3", "ACCESS_KEY_PLACEHOLDER", "1", connection, "1");
                Assert.Equal("client@example.com", Ui.Find<TextBox>(main, "tbxTo").Text);
                Assert.True(Ui.Find<RadioButton>(main, "rbtnHighPriority").Checked);
                Assert.Equal("Send now", Ui.Find<Button>(main, "btnSend").Text);
                Ui.Find<TextBox>(main, "tbxSubject").Text = "Edited subject";
                Ui.Find<Button>(main, "btnSend").PerformClick();

                Assert.Contains("Subject: Edited subject", smtp.Mails.Single().Data);
                DataRow row = Stored("1").Single();
                // All values are compared as text, as they are read back from the XML, including
                // the flags "True" and "False".
                Assert.Equal(new[] { "Edited subject", "HIGH", "True", "False", "sender@example.com" },
                    new[] { row["Subject"], row["Priority"], row["IsSent"], row["IsError"], row["SentFromEmail"] });
                main.Close();
            }
            File.Delete(Ui.TranslationFile);
            Ui.ResetTranslations();
        }

        [Fact]
        public void FailedSendIsRecordedWithItsError()
        {
            // Port 1, where the test expects no SMTP server, makes the send fail. The error shown
            // in rtbxInfo must equal the ErrMessage stored in the row.
            Ui.StoreSettings(1);
            string connection = Connect();
            FMain main = Ui.StartFendezoMail("3", "ACCESS_KEY_PLACEHOLDER", "1", connection, "1");
            Ui.Find<Button>(main, "btnSend").PerformClick();
            DataRow row = Stored("1").Single();
            Assert.Equal(Ui.Find<RichTextBox>(main, "rtbxInfo").Text, row["ErrMessage"]);
            Assert.Equal(new[] { "False", "True" }, new[] { row["IsSent"], row["IsError"] });
            main.Close();
        }

        [Fact]
        public void UnknownIdOrWrongVersionShowsItsMessageAndEnds()
        {
            FMain main = null;
            string connection = Connect();
            // An unknown row id shows exactly one message and disposes the window; a wrong version
            // does the same with a different message.
            Assert.Equal("Negauti duomenys iš duomenų bazės", Ui.Messages(() => main = Ui.StartFendezoMail("3", "ACCESS_KEY_PLACEHOLDER", "1", connection, "99")).Single());
            Assert.True(main.IsDisposed);
            Assert.StartsWith("Netinkama FendezoMail.exe versija", Ui.Messages(() => main = Ui.StartFendezoMail("3", "ACCESS_KEY_PLACEHOLDER", "7", connection, "1")).Single());
            Assert.True(main.IsDisposed);
        }

        [Fact]
        public void AutomaticModeSendsEveryMailOfTheBatchAndRecordsEachResult()
        {
            DataSet data = new DataSet();
            data.ReadXml(dataFile);
            string missing = Path.Combine(Path.GetTempPath(), "missing-attachment.pdf");
            // Row 3 is pointed at an attachment path that the test never creates, so its send
            // fails while row 2's succeeds.
            data.Tables[0].Select().Single(r => (string)r["MailSendSarID"] == "3")["AttachPath"] = missing;
            data.WriteXml(dataFile);
            using (SmtpListener smtp = new SmtpListener())
            {
                Ui.StoreSettings(smtp.Port);
                FMain main = Ui.StartFendezoMail("5", "<LAUNCH_KEY>", "1", Connect(), "2");
                // Only row 2's mail reaches the listener; row 3 fails on its attachment without a
                // mail being sent, and both rows record their own result.
                Assert.Equal("first@example.com", smtp.Mails.Single().Recipients.Single());
                DataRow sent = Stored("2").Single();
                Assert.Equal(new[] { "OK", "True", "False" }, new[] { sent["ErrMessage"], sent["IsSent"], sent["IsError"] });
                DataRow failed = Stored("3").Single();
                Assert.Contains(missing, failed["ErrMessage"].ToString());
                Assert.Equal(new[] { "False", "True" }, new[] { failed["IsSent"], failed["IsError"] });
                Assert.True(main.IsDisposed);
            }
        }
    }
}
