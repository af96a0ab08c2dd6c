// Stand-in for the Report Viewer control: shows the report's plain text rendering, and prints it through the
// system's print and page setup dialogs.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    public class ReportViewer : UserControl
    {
        private readonly TextBox output = new TextBox();
        private PageSettings pageSettings = new PageSettings();

        public ReportViewer()
        {
            LocalReport = new LocalReport();
            ServerReport = new ServerReport();
            output.Name = "output";
            output.Multiline = true;
            output.ReadOnly = true;
            output.ScrollBars = ScrollBars.Both;
            output.Font = new Font(FontFamily.GenericMonospace, 10);
            output.Dock = DockStyle.Fill;
            Controls.Add(output);
        }

        public ProcessingMode ProcessingMode { get; set; }
        public LocalReport LocalReport { get; private set; }
        public ServerReport ServerReport { get; private set; }
        public PageCountMode PageCountMode { get; set; }
        public bool ShowBackButton { get; set; }
        public bool ShowExportButton { get; set; }
        public bool ShowPrintButton { get; set; }

        public event CancelEventHandler RenderingBegin;
        public event RenderingCompleteEventHandler RenderingComplete;

        private Report CurrentReport
        {
            get { return ProcessingMode == ProcessingMode.Local ? (Report)LocalReport : ServerReport; }
        }

        public void RefreshReport()
        {
            CancelEventArgs begin = new CancelEventArgs();
            if (RenderingBegin != null) RenderingBegin(this, begin);
            if (begin.Cancel) return;
            Exception error = null;
            try
            {
                output.Text = CurrentReport.RenderText().Replace("\r\n", "\n").Replace("\n", Environment.NewLine);
                output.Select(0, 0);
            }
            catch (Exception ex)
            {
                error = ex;
                output.Text = ex.Message;
            }
            if (RenderingComplete != null) RenderingComplete(this, new RenderingCompleteEventArgs(new Warning[0], error));
        }

        /// <summary>The system's print dialog; the rendering is printed on the printer chosen.</summary>
        public DialogResult PrintDialog()
        {
            using (PrintDocument document = new PrintDocument())
            using (PrintDialog dialog = new PrintDialog())
            {
                document.DefaultPageSettings = pageSettings;
                dialog.Document = document;
                DialogResult result = dialog.ShowDialog(this);
                if (result == DialogResult.OK)
                {
                    List<MemoryStream> pages = new List<MemoryStream>();
                    Warning[] warnings;
                    CurrentReport.Render("Image", null, (name, extension, encoding, mimeType, willSeek) =>
                    {
                        MemoryStream page = new MemoryStream();
                        pages.Add(page);
                        return page;
                    }, out warnings);
                    int next = 0;
                    document.PrintPage += (s, e) =>
                    {
                        pages[next].Position = 0;
                        using (Image page = Image.FromStream(pages[next++]))
                        {
                            // Scaled to fit the margins with the page's own proportions, whatever the paper's orientation.
                            float scale = Math.Min((float)e.MarginBounds.Width / page.Width, (float)e.MarginBounds.Height / page.Height);
                            e.Graphics.DrawImage(page, e.MarginBounds.Left, e.MarginBounds.Top, page.Width * scale, page.Height * scale);
                        }
                        e.HasMorePages = next < pages.Count;
                    };
                    document.Print();
                }
                return result;
            }
        }

        /// <summary>The system's page setup dialog for the pages that PrintDialog prints.</summary>
        public DialogResult PageSetupDialog()
        {
            using (PageSetupDialog dialog = new PageSetupDialog())
            {
                dialog.PageSettings = (PageSettings)pageSettings.Clone();
                DialogResult result = dialog.ShowDialog(this);
                if (result == DialogResult.OK) pageSettings = dialog.PageSettings;
                return result;
            }
        }
    }
}
