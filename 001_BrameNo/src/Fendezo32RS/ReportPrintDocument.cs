using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using Microsoft.Reporting.WinForms;

namespace Fendezo32RS
{
    /// <summary>
    /// Prints a report on the default printer, page by page, from its rendering in the image
    /// format.
    /// </summary>
    public class ReportPrintDocument : PrintDocument
    {
        private readonly List<Stream> pages = new List<Stream>();
        private int currentPage;

        public ReportPrintDocument(LocalReport report) : this((Report)report) { }

        public ReportPrintDocument(ServerReport report) : this((Report)report) { }

        private ReportPrintDocument(Report report)
        {
            Warning[] warnings;
            report.Render("Image", "<DeviceInfo><OutputFormat>PNG</OutputFormat></DeviceInfo>", CreateStream, out warnings);
        }

        private Stream CreateStream(string name, string extension, Encoding encoding, string mimeType, bool willSeek)
        {
            MemoryStream page = new MemoryStream();
            pages.Add(page);
            return page;
        }

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            base.OnBeginPrint(e);
            currentPage = 0;
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            pages[currentPage].Position = 0;
            using (Image page = Image.FromStream(pages[currentPage]))
            {
                e.Graphics.DrawImage(page, e.PageBounds);
            }
            currentPage++;
            e.HasMorePages = currentPage < pages.Count;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (Stream page in pages) page.Dispose();
                pages.Clear();
            }
            base.Dispose(disposing);
        }
    }
}
