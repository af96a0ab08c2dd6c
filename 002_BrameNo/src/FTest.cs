/*
 * Diagnostic window whose constructor shows a message box with the argument count, a blank line,
 * then each argument in single quotes on its own line, or null. For {"1", "x"} the text is 2, a
 * blank line, '1', 'x'; a null array shows NULL.
 */
using System.Drawing;
using System.Windows.Forms;

namespace BrameNo
{
    public class FTest : Form
    {
        private System.ComponentModel.IContainer components;

        public FTest(string[] args)
        {
            InitializeComponent();
            string text = "";
            if (args == null) text = "NULL";
            else
            {
                text = args.Length.ToString() + "\n\n";
                for (int i = 0; i < args.Length; i++)
                {
                    if (args[i] != null) text += "'" + args[i].ToString() + "'\n";
                    else text += "null\n";
                }
            }
            // The box appears from the constructor, before the form itself is shown.
            MessageBox.Show(text, "Test info");
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // FTest
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(284, 261);
            this.Name = "FTest";
            this.Text = "FTest";
            this.ResumeLayout(false);
        }
    }
}
