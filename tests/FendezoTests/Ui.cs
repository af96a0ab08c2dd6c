/*
 * Lets tests drive WinForms windows from the test thread: finding controls by name, pumping the
 * message loop, and answering modal windows, message boxes and file dialogs through timers. The
 * timer helpers must be set up before the click that opens the window. A WinForms timer only ticks
 * while a message loop runs, and the click itself blocks in the modal loop. Other members reach
 * program state by reflection and save mail settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BrameNo;
using BrameNo.LorveNo;

namespace FendezoTests
{
    /// <summary>
    /// Starts the windows as the programs do and reaches into them by control name.
    /// </summary>
    public static class Ui
    {
        public static T Find<T>(Control parent, string name) where T : Control
        {
            // Searches all nested controls; Single throws when the name is missing or occurs more
            // than once.
            return (T)parent.Controls.Find(name, true).Single();
        }

        public static void Pump()
        {
            // Five DoEvents rounds let queued messages, such as those raised while a window first
            // shows, be handled; the count is fixed and does not wait for an empty queue.
            for (int i = 0; i < 5; i++) Application.DoEvents();
        }

        public static FMain StartFendezoMail(params string[] args)
        {
            FMain form = new FMain(args);
            form.Show();
            Pump();
            return form;
        }

        /// <summary>Runs action on the first open form of type T once it is shown (also inside ShowDialog).</summary>
        public static void WhenShown<T>(Action<T> action) where T : Form
        {
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // Takes the last visible form of type T listed in OpenForms and keeps polling
                // every 50 ms until one exists.
                T form = Application.OpenForms.OfType<T>().LastOrDefault(f => f.Visible);
                if (form == null) return;
                // The timer is stopped and disposed before action runs, so a handler that itself
                // opens a modal window is not entered a second time.
                timer.Stop();
                timer.Dispose();
                action(form);
            };
            timer.Start();
        }

        /// <summary>Runs action, closing each message box it shows; returns their texts.</summary>
        public static List<string> Messages(Action action)
        {
            Pump(); // Mono: the quit an earlier Application.Exit queued would end the message box's loop
            List<string> texts = new List<string>();
            Timer closer = new Timer { Interval = 50 };
            closer.Tick += (s, e) =>
            {
                // Message boxes are found by their form type name; ToList copies the matches
                // because closing them changes OpenForms during the loop.
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                {
                    // The text is read from a non-public field of the box form through reflection.
                    texts.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box));
                    box.Close();
                }
            };
            closer.Start();
            try
            {
                action();
                Pump();
            }
            finally
            {
                // Disposing in finally stops the closer even when action throws, so it cannot
                // close boxes a later test wants to see.
                closer.Dispose();
            }
            return texts;
        }

        /// <summary>Answers the next file dialog with path, through its file name box and the given button.</summary>
        public static void ChooseFile(string path, string button)
        {
            Timer timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                // Polls every 100 ms for the last visible form that has a button with the given
                // text.
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Controls.OfType<Button>().Any(b => b.Text == button));
                if (dialog == null) return;
                Label label = dialog.Controls.OfType<Label>().Single(l => l.Text == "File name:");
                // The file name box is the combo box placed nearest in height to the label that
                // reads File name:.
                dialog.Controls.OfType<ComboBox>().OrderBy(c => Math.Abs(c.Top - label.Top)).First().Text = path;
                timer.Stop();
                timer.Dispose();
                // The timer is already stopped, so pressing the button cannot trigger a second
                // answer.
                dialog.Controls.OfType<Button>().Single(b => b.Text == button).PerformClick();
            };
            timer.Start();
        }

        public static string ConfigFile
        {
            // Reads a static property of the program's Program type by reflection.
            get { return (string)typeof(FMain).Assembly.GetType("BrameNo.Program").GetProperty("ConfigFile").GetValue(null); }
        }

        public static void ResetTranslations()
        {
            // Sets the non-public static dictionary field to null so state left by an earlier test
            // does not carry over.
            typeof(FMain).Assembly.GetType("BrameNo.Program").GetField("dictionary", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
        }

        public static string TranslationFile
        {
            get { return (string)typeof(FMain).Assembly.GetType("BrameNo.Program").GetProperty("TranslationFile").GetValue(null); }
        }

        public static void StoreSettings(int port, string priority = "NORMAL")
        {
            // Saves mail settings that send to the loopback listener on the given port without
            // SSL; priority defaults to NORMAL.
            MailPars pars = new MailPars(false) { Host = "127.0.0.1", Port = port, SSL = false, Email = "sender@example.com", Username = "sender@example.com", Psw = "secret", DefaultPriority = priority };
            pars.Save();
        }
    }
}
