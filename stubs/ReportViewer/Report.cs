// Stand-in for the Report Viewer's reports: reads the RDL's parameters and renders, for every format, the same
// plain text (report name, parameters, data source rows, subreports); the "Image" format gives PNG pages of it.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace Microsoft.Reporting.WinForms
{
    public abstract class Report
    {
        private const int LinesPerPage = 50;
        private readonly Dictionary<string, string> parameterValues = new Dictionary<string, string>();

        public abstract ReportParameterInfoCollection GetParameters();

        internal abstract string ReportName { get; }

        public void SetParameters(ReportParameter parameter)
        {
            SetParameters(new[] { parameter });
        }

        public void SetParameters(IEnumerable<ReportParameter> parameters)
        {
            ReportParameterInfoCollection infos = GetParameters();
            foreach (ReportParameter parameter in parameters)
            {
                ReportParameterInfo info = infos.FirstOrDefault(i => i.Name == parameter.Name);
                if (info == null)
                    throw new LocalProcessingException("The report has no parameter '" + parameter.Name + "'.");
                string value = parameter.Values.Count > 0 ? parameter.Values[0] : null;
                if (!Fits(info.DataType, value))
                    throw new LocalProcessingException("The value '" + value + "' is not valid for the " + info.DataType + " parameter '" + parameter.Name + "'.");
                parameterValues[parameter.Name] = value;
            }
        }

        private static bool Fits(ParameterDataType type, string value)
        {
            if (value == null) return true;
            switch (type)
            {
                case ParameterDataType.Integer: return int.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out _);
                case ParameterDataType.Float: return double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out _);
                case ParameterDataType.DateTime: return DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out _);
                case ParameterDataType.Boolean: return bool.TryParse(value, out _);
                default: return true;
            }
        }

        internal string RenderText()
        {
            StringBuilder text = new StringBuilder();
            text.AppendLine(ReportName);
            foreach (ReportParameterInfo info in GetParameters())
            {
                string value;
                parameterValues.TryGetValue(info.Name, out value);
                text.AppendLine(info.Name + " = " + value);
            }
            AppendContent(text);
            return text.ToString();
        }

        internal virtual void AppendContent(StringBuilder text) { }

        internal static void AppendRows(StringBuilder text, IEnumerable<ReportDataSource> dataSources)
        {
            foreach (ReportDataSource source in dataSources)
            {
                text.AppendLine("[" + source.Name + "]");
                DataTable table = source.Value as DataTable;
                if (table == null) continue;
                foreach (DataRow row in table.Rows)
                    text.AppendLine(string.Join(" | ", row.ItemArray.Select(v => Convert.ToString(v, CultureInfo.InvariantCulture))));
            }
        }

        public byte[] Render(string format, string deviceInfo, out string mimeType, out string encoding, out string fileNameExtension, out string[] streams, out Warning[] warnings)
        {
            mimeType = "text/plain";
            encoding = "utf-8";
            fileNameExtension = format == "Word" ? "doc" : format == "Excel" ? "xls" : format.ToLowerInvariant();
            streams = new string[0];
            warnings = new Warning[0];
            return Encoding.UTF8.GetBytes(RenderText());
        }

        /// <summary>The "Image" format: one PNG stream per page of the rendered text.</summary>
        public void Render(string format, string deviceInfo, CreateStreamCallback createStream, out Warning[] warnings)
        {
            warnings = new Warning[0];
            string[] lines = RenderText().TrimEnd().Split('\n');
            for (int page = 0; page * LinesPerPage < lines.Length; page++)
            {
                Stream stream = createStream("page" + (page + 1), "png", null, "image/png", true);
                using (Bitmap bitmap = new Bitmap(850, 1100))
                using (Graphics g = Graphics.FromImage(bitmap))
                using (Font font = new Font(FontFamily.GenericMonospace, 10))
                {
                    g.Clear(Color.White);
                    string pageText = string.Join("\n", lines.Skip(page * LinesPerPage).Take(LinesPerPage));
                    g.DrawString(pageText.Replace("\r", ""), font, Brushes.Black, 40, 40);
                    bitmap.Save(stream, ImageFormat.Png);
                }
            }
        }
    }

    public class LocalReport : Report
    {
        private XmlDocument definition;
        private string name = "";
        private readonly List<string> subreports = new List<string>();

        public LocalReport()
        {
            DataSources = new ReportDataSourceCollection();
        }

        public bool EnableExternalImages { get; set; }
        public bool ShowDetailedSubreportMessages { get; set; }
        public ReportDataSourceCollection DataSources { get; private set; }

        public event SubreportProcessingEventHandler SubreportProcessing;

        internal override string ReportName { get { return name; } }

        public void LoadReportDefinition(Stream definitionStream)
        {
            definition = new XmlDocument();
            definition.Load(definitionStream);
            FileStream file = definitionStream as FileStream;
            name = file != null ? Path.GetFileNameWithoutExtension(file.Name) : "Report";
        }

        public void LoadSubreportDefinition(string reportName, Stream definitionStream)
        {
            new XmlDocument().Load(definitionStream);
            if (!subreports.Contains(reportName)) subreports.Add(reportName);
        }

        public override ReportParameterInfoCollection GetParameters()
        {
            List<ReportParameterInfo> infos = new List<ReportParameterInfo>();
            if (definition != null)
            {
                foreach (XmlElement parameter in definition.GetElementsByTagName("ReportParameter"))
                {
                    XmlElement dataType = parameter["DataType"];
                    ParameterDataType type;
                    if (dataType == null || !Enum.TryParse(dataType.InnerText, out type)) type = ParameterDataType.String;
                    infos.Add(new ReportParameterInfo(parameter.GetAttribute("Name"), type, parameter["Prompt"] != null));
                }
            }
            return new ReportParameterInfoCollection(infos);
        }

        internal override void AppendContent(StringBuilder text)
        {
            AppendRows(text, DataSources);
            foreach (string subreport in subreports)
            {
                SubreportProcessingEventArgs args = new SubreportProcessingEventArgs(subreport);
                if (SubreportProcessing != null) SubreportProcessing(this, args);
                text.AppendLine("Subreport " + subreport);
                AppendRows(text, args.DataSources);
            }
        }
    }

    /// <summary>There is no report server here: a server report has its path as name and no parameters.</summary>
    public class ServerReport : Report
    {
        public Uri ReportServerUrl { get; set; }
        public string ReportPath { get; set; }

        internal override string ReportName { get { return ReportPath; } }

        public override ReportParameterInfoCollection GetParameters()
        {
            return new ReportParameterInfoCollection(new List<ReportParameterInfo>());
        }
    }
}
