/*
 * Runs a report viewer window that loads a report named on the command line, fills it with data
 * and parameters, and lets the user export, print or mail the result. The constructor reads six
 * arguments. A first argument of "Local" selects local processing with an OLE DB connection
 * string, a report path under the program directory, a name=value parameter string and an export
 * file name; any other value leaves the mode unset. FMain_Load then prepares the report, fills the
 * export type list and enables the viewer; a malformed parameter string, a missing report file or
 * an unknown mode ends the program there. For local reports, AddDataSources reads the RDL XML,
 * runs each dataset's query through CreateReportDataSource with the matching argument values, and
 * lr_SubreportProcessing repeats this for each subreport file. The viewer's rendering events
 * switch the export, print and mail buttons off and on.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Data.OleDb;
using Microsoft.Reporting.WinForms;
using System.Drawing.Printing;
using System.Xml;
using System.Reflection;

namespace Fendezo32RS
{
    public partial class FMain : Form
    {
        /// <summary>
        /// Processing mode of the report. The constructor sets Local for a first argument of
        /// "Local" and None otherwise. ExportFile, btnPrintQuick_Click and FMain_Load branch on it,
        /// and the Server branches read serverAddress and address.
        /// </summary>
        enum Tipas { None, Local, Server }

        /// <summary>
        /// OLE DB connection string, taken from the second argument in local mode.
        /// CreateReportDataSource opens a new connection with it for every dataset query.
        /// </summary>
        string connectionString;
        /// <summary>
        /// rdlPath ends up as the program directory plus the report's subdirectory, with a trailing
        /// backslash. Appending rdlFileName, or a subreport name plus ".rdl", therefore gives a
        /// full file path. par holds the raw parameter string that the constructor splits.
        /// </summary>
        string serverAddress = "", address = "", srsReportName = "", rdlFileName = "", rdlPath = "", par = "", subReportName = "", vart = "";
        /// <summary>
        /// mailAttachmentPath is the folder where SendAttached writes the exported file before
        /// opening the mail window.
        /// </summary>
        string mailSendFrom = "", mailSendTo = "", mailBCC = "", mailCC = "", mailServer = "", mailSenderUser = "", mailSenderPassword = "", mailAttachmentPath = "";
        int? mailPort, mailSendType;
        bool? mailEnableSSL;
        string sendTo = "", sendBCC = "", sendCC = "", sendSubject = "", sendBody = "";
        int? sendMsgType;

        /// <summary>
        /// Raw "name=value" segments of par after splitting on '&amp;'.
        /// </summary>
        string[] inputParam;

        /// <summary>
        /// Parallel lists of argument names and values, matched differently by three readers.
        /// PrepareLocalReport compares names case-sensitively and sets each match, so with a
        /// duplicate name the last value wins. PrepareServerReport also compares case-sensitively
        /// but stops at the first match. CreateReportDataSource compares case-insensitively and
        /// adds a query parameter for every match.
        /// </summary>
        List<string> inputParamNames = new List<string>();
        List<string> inputParamValues = new List<string>();
        /// <summary>
        /// Display strings of the export list. GetFileType and GetFileTypeExtension switch on
        /// exactly these texts, so a renamed entry must be renamed in both of them as well.
        /// </summary>
        List<string> exportTypes;

        /// <summary>
        /// loaded turns true only near the end of FMain_Load and gates saving the export type. exit
        /// is set by a malformed parameter segment or a failed load, and it makes FMain_Load close
        /// the program.
        /// </summary>
        bool loaded, exit;

        /// <summary>
        /// Taken from arg5. It is the initial name in the save dialog and the first choice for the
        /// mailed attachment's name.
        /// </summary>
        string exportFileName = "";

        Tipas tipas;

        /// <summary>
        /// Kept so the clipboard handlers can copy the launch arguments back out.
        /// </summary>
        string arg0, arg1, arg2, arg3, arg4, arg5;

        /// <summary>
        /// Directory of the running assembly. It is set only in local mode; otherwise it stays null
        /// and the attachment folder is not created.
        /// </summary>
        string exeDirectory;

        public FMain(string arg0, string arg1, string arg2, string arg3, string arg4, string arg5)
        {
            // Shown in lblVersija as "v" followed by the four-part assembly version.
            var a = Assembly.GetExecutingAssembly();
            string v = "v" + a.GetName().Version.ToString();

            this.arg0 = arg0;
            this.arg1 = arg1;
            this.arg2 = arg2;
            this.arg3 = arg3;
            this.arg4 = arg4;
            this.arg5 = arg5;

            string[] s;

            // Only "Local" configures anything. With any other first argument all paths and par
            // stay empty, and FMain_Load reports the unknown type and exits.
            switch (arg0)
            {
                case "Local":
                    {
                        tipas = Tipas.Local;
                        connectionString = arg1;
                        // Example: arg2 "Ataskaitos\Saskaita.rdl" gives rdlFileName "Saskaita.rdl"
                        // and rdlPath "Ataskaitos", which the next lines turn into the program
                        // directory plus "\Ataskaitos\". A bare file name gives an empty
                        // directory, and rdlPath becomes the program directory plus one backslash.
                        rdlFileName = Path.GetFileName(arg2);
                        rdlPath = Path.GetDirectoryName(arg2);
                        exportFileName = arg5;
                        exeDirectory = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
                        // The backslash is added only to a non-empty directory, so a bare file
                        // name does not produce a doubled separator after the program directory.
                        if (rdlPath.Length > 0) { rdlPath += "\\"; };
                        rdlPath = exeDirectory + "\\" + rdlPath;
                        par = arg3;
                        break;
                    }
                default:
                    {
                        tipas = Tipas.None;
                        break;
                    }
            }


            // The parameter string has the form "name=value&name=value". Each segment must split
            // into exactly two parts on '='. A value containing '=', a segment without one, or an
            // empty segment from a trailing '&' sets exit, and FMain_Load then closes the program.
            // Example: "Nr=5&Kodas=A" gives names [Nr, Kodas] and values [5, A]. The two lists
            // stay parallel by index and keep duplicates. With an empty string both lists stay
            // empty.
            if (par.Length > 0)
            {
                inputParamNames = new List<string>();
                inputParamValues = new List<string>();
                inputParam = par.Split('&');
                for (int i=0; i < inputParam.Length; i++)
                {
                    s = inputParam[i].Split('=');
                    if (s.Length == 2)
                    {
                        inputParamNames.Add(s[0]);
                        inputParamValues.Add(s[1]);
                    } else
                    {
                        // The loop keeps going after a bad segment, so valid segments are still
                        // collected, but exit already ends the run in FMain_Load.
                        exit = true;
                    }
                }
            }
            
            // mailAttachmentPath starts empty, so this branch runs at start-up. A Failai folder is
            // created under the program directory only when that directory is known.
            if (!Directory.Exists(mailAttachmentPath))
            {
                if (Directory.Exists(exeDirectory))
                {
                    mailAttachmentPath = exeDirectory + "\\Failai\\";
                    if (!Directory.Exists(mailAttachmentPath))
                    {
                        Directory.CreateDirectory(mailAttachmentPath);
                    }
                }
            }

            // InitializeComponent creates the controls, so the label and viewer assignments below
            // must follow it.
            InitializeComponent();

            lblVersija.Text = v;

            // The viewer stays disabled until FMain_Load has prepared the report; it enables it at the
            // end. The form itself stays enabled: Mono leaves a maximized window that was disabled at
            // creation disabled for good, and no mouse click reaches its controls.
            viewerInstance.RenderingComplete += new RenderingCompleteEventHandler(viewerInstance_RenderingComplete);
            viewerInstance.Enabled = false;
        }
        /// <summary>
        /// Binds the three export types to the list and reselects the type saved in user settings.
        /// FMain_Load calls it before setting loaded, which keeps the binding's own selection
        /// changes from being saved.
        /// </summary>
        private void LoadCommon()
        {
            exportTypes = new List<string>();
            exportTypes.Add("PDF");
            exportTypes.Add("MS Word");
            exportTypes.Add("MS Excel");

            lbxFailoTipas.DataSource = exportTypes;
            lbxFailoTipas.ValueMember = "";
            lbxFailoTipas.SelectedItem = Properties.Settings.Default.FileType;
        }
        /// <summary>
        /// Switches the viewer to local processing and builds the report from the RDL file. The
        /// definition is loaded first. AddDataSources then parses the same file to run its queries
        /// and list its subreports, each subreport definition is loaded by name, and finally
        /// argument values are pushed into matching report parameters. Queries take the argument
        /// values directly, not the report parameters set afterwards. Only UriFormatException is
        /// caught here; other failures reach the catch in FMain_Load.
        /// </summary>
        private void PrepareLocalReport()
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;

                viewerInstance.ProcessingMode = ProcessingMode.Local;

                LocalReport lr = viewerInstance.LocalReport;

                using (FileStream fs = File.OpenRead(rdlPath + rdlFileName))
                {
                    lr.LoadReportDefinition(fs);
                }

                // Lets image items that refer to images outside the report definition be shown.
                lr.EnableExternalImages = true;

                List<string> SubReports = new List<string>();
                AddDataSources(rdlPath + rdlFileName, lr.DataSources, ref SubReports);

                if (SubReports != null)
                {
                    if (SubReports.Count > 0)
                    {

                        lr.ShowDetailedSubreportMessages = true;
                        // Each subreport is read from rdlPath plus its name plus ".rdl". A missing
                        // file throws FileNotFoundException, which ends this method and is shown
                        // by FMain_Load.
                        for (int s = 0; s < SubReports.Count; s++)
                        {
                            using (FileStream fs = File.OpenRead(rdlPath + SubReports[s] + ".rdl"))
                            {
                                lr.LoadSubreportDefinition(SubReports[s], fs);
                                lr.SubreportProcessing += new SubreportProcessingEventHandler(lr_SubreportProcessing);
                            }
                        }
                    }
                }

                ReportParameterInfoCollection rpis = lr.GetParameters();

                string p = "";

                // All three type branches do the same thing: every argument whose name equals the
                // parameter name exactly sets it, so a later duplicate overrides an earlier one. p
                // keeps the last value tried, for the error message. A failure on one parameter is
                // reported, and the loop moves on to the next.
                for (int i1 = 0; i1 < rpis.Count; i1++)
                {
                    try
                    {
                        switch (rpis[i1].DataType.ToString())
                        {
                            case "Integer":
                                {
                                    for (int j1 = 0; j1 < inputParamNames.Count; j1++)
                                    {
                                        string inpName = inputParamNames[j1];
                                        if (inpName == rpis[i1].Name)
                                        {
                                            p = inputParamValues[j1];
                                            lr.SetParameters(new ReportParameter(inpName, inputParamValues[j1]));
                                        }
                                    }
                                    break;
                                }
                            case "String":
                                {
                                    for (int j1 = 0; j1 < inputParamNames.Count; j1++)
                                    {
                                        string inpName = inputParamNames[j1];
                                        if (inpName == rpis[i1].Name)
                                        {
                                            p = inputParamValues[j1];
                                            lr.SetParameters(new ReportParameter(inpName, inputParamValues[j1]));
                                        }
                                    }
                                    break;
                                }
                            default:
                                {
                                    for (int j1 = 0; j1 < inputParamNames.Count; j1++)
                                    {
                                        string inpName = inputParamNames[j1];
                                        if (inpName == rpis[i1].Name)
                                        {
                                            p = inputParamValues[j1];
                                            lr.SetParameters(new ReportParameter(inpName, inputParamValues[j1]));
                                        }
                                    }
                                    break;
                                }

                        }
                    }
                    catch (Microsoft.Reporting.WinForms.LocalProcessingException cpex)
                    {
                        MessageBox.Show("Klaida nustatant parametrus (" + rpis[i1].Name + " > " + p + "): " + cpex.Message, GlbSettings.AppName);
                    }
                }

                // Only repaints the viewer control; the report itself is rendered by RefreshReport
                // in FMain_Load.
                viewerInstance.Invalidate();
                viewerInstance.Refresh();

                this.Cursor = Cursors.Default;
            }
            catch (UriFormatException)
            {
                this.Cursor = Cursors.Default;
                MessageBox.Show("Ataskaitos paleidimo klaida", GlbSettings.AppName);

            }
        }
        /// <summary>
        /// Reads an RDL file as XML in two independent passes, each with its own catch, so a
        /// failure in one still lets the other run. The first pass collects the ReportName of every
        /// Subreport element into subReports. The second walks the children of the first DataSets
        /// element and builds one data source per dataset Query, under the dataset's name, through
        /// CreateReportDataSource. An exception in the second pass, such as a failed query, shows a
        /// message and skips the remaining datasets.
        /// </summary>
        private void AddDataSources(string reportPath, ReportDataSourceCollection rDataSources, ref List<string> subReports)
        {
            XmlDocument xmldocument = new XmlDocument();
            xmldocument.Load(reportPath);
            XmlNodeList nodes;
            XmlNodeList node;

            /////// SUBREPORTS
            try
            {
                // GetElementsByTagName searches the whole document, so subreports nested anywhere
                // are found. A subreport used twice is listed twice.
                nodes = xmldocument.GetElementsByTagName("Subreport");
                if (nodes != null)
                {
                    if (nodes.Count > 0)
                    {
                        for (int i = 0; i < nodes.Count; i++)
                        {
                            node = nodes[i].ChildNodes;
                            if (node != null)
                            {
                                for (int j = 0; j < node.Count; j++)
                                {

                                    switch (node[j].Name)
                                    {
                                        case "ReportName":
                                            {
                                                subReports.Add(node[j].InnerText);
                                                break;
                                            }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (SystemException ex)
            {
                MessageBox.Show("Klaida užkraunant (Subreport): " + ex.Message, GlbSettings.AppName);
            }


            /////// DATA SCHEMA
            try
            {
                nodes = xmldocument.GetElementsByTagName("DataSets");
                if (nodes != null)
                {
                    if (nodes.Count > 0)
                    {
                        //DataSets contains DataSet childs, one for each DataSet
                        XmlNode xmlDataSets = nodes[0];
                        for (int i = 0; i < xmlDataSets.ChildNodes.Count; i++)    //Looping for each DataSet
                        {
                            // Defaults used when the Query lacks these elements: command type
                            // "Text" and an empty command text.
                            string name = "DataSet1";
                            string strCmdType = "Text";
                            string strComText = "";

                            List<string> lstQueryParamNames = new List<string>();

                            //Any DataSet contains Query, Fields indormation
                            name = xmlDataSets.ChildNodes[i].Attributes["Name"].Value.ToString();          //Get DataSet Name
                            for (int j = 0; j < xmlDataSets.ChildNodes[i].ChildNodes.Count; j++)
                            {
                                //Focus to Query tag
                                if (xmlDataSets.ChildNodes[i].ChildNodes[j].Name == "Query")
                                {
                                    XmlNode xmlQuery = xmlDataSets.ChildNodes[i].ChildNodes[j];
                                    for (int k = 0; k < xmlQuery.ChildNodes.Count; k++)
                                    {
                                        switch (xmlQuery.ChildNodes[k].Name)
                                        {
                                            case "DataSourceName":  //Get the name of pointed DataSource
                                                {
                                                    string dataSourceName = xmlQuery.ChildNodes[k].ChildNodes[0].Value.ToString();
                                                    break;
                                                }
                                            case "CommandType":
                                                {
                                                    strCmdType = xmlQuery.ChildNodes[k].ChildNodes[0].Value.ToString();
                                                    break;
                                                }
                                            case "CommandText":     //DataSet query
                                                {
                                                    strComText = xmlQuery.ChildNodes[k].ChildNodes[0].Value.ToString();
                                                    break;
                                                }
                                            case "QueryParameters":     //DataSet query parameters
                                                {
                                                    for (int l = 0; l < xmlQuery.ChildNodes[k].ChildNodes.Count; l++)
                                                    {
                                                        string queryParamName = xmlQuery.ChildNodes[k].ChildNodes[l].Attributes["Name"].Value.ToString();

                                                        // Every "@" is removed, so "@Nr" becomes "Nr", the
                                                        // form compared against argument names.
                                                        lstQueryParamNames.Add(queryParamName.Replace("@", ""));
                                                    }
                                                    break;
                                                }
                                        }
                                    }

                                    string lstQueryParamNamesConcat = "";
                                    if (lstQueryParamNames != null)
                                    {
                                        for (int k = 0; k < lstQueryParamNames.Count; k++)
                                        {
                                            lstQueryParamNamesConcat = lstQueryParamNamesConcat + lstQueryParamNames[k] + "&";
                                        }
                                    }
                                    if (lstQueryParamNamesConcat.EndsWith("&"))
                                    {
                                        lstQueryParamNamesConcat = lstQueryParamNamesConcat.Substring(0, lstQueryParamNamesConcat.Length - 1);
                                    }

                                    // An existing data source with the same name is removed first.
                                    // A repeated call on a collection that already holds it
                                    // therefore replaces the data instead of adding a second
                                    // source with that name.
                                    for (int k = 0; k < rDataSources.Count; k++)
                                    {
                                        if (rDataSources[k].Name == name)
                                        {
                                            rDataSources.Remove(rDataSources[k]);
                                            break;
                                        }
                                    }

                                    // A data source is built only for a dataset that has a Query
                                    // child; datasets without one get none.
                                    rDataSources.Add(CreateReportDataSource(name, strCmdType, strComText, lstQueryParamNames));

                                }
                            }
                        }
                    }
                }
            }
            catch (SystemException ex)
            {
                MessageBox.Show("Klaida kuriant duomenų šaltinį: " + ex.Message, GlbSettings.AppName);
            }

        }
        /// <summary>
        /// Raised by the local report for a subreport. e.ReportPath carries the subreport's name,
        /// and its file is parsed from rdlPath the same way as the main report. Its queries are
        /// filled from the command-line values, not from parameters the parent passes in
        /// e.Parameters, and any nested subreport names found are dropped.
        /// </summary>
        private void lr_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            List<string> SubReports = new List<string>();
            AddDataSources(rdlPath + e.ReportPath + ".rdl", e.DataSources, ref SubReports);
        }
        /// <summary>
        /// Runs one dataset query over OLE DB and wraps the resulting table as a ReportDataSource
        /// named after the dataset. The command type is StoredProcedure only for that exact text
        /// and Text for anything else. Exceptions from connecting or querying are not caught here;
        /// they reach AddDataSources.
        /// </summary>
        private ReportDataSource CreateReportDataSource(string dataSourceName, string commandType, string commandText, List<string> queryParamNames)
        {
            ReportDataSource rds = null;

            using (OleDbConnection myConnection = new OleDbConnection())
            {
                OleDbCommand myCommand = new OleDbCommand();
                OleDbDataAdapter myDa = new OleDbDataAdapter();
                DataSet myDS = new DataSet();
                DataTable dt = new DataTable();

                myConnection.ConnectionString = connectionString;
                myCommand.Connection = myConnection;
                myCommand.CommandText = commandText;

                switch (commandType)
                {
                    case "Text":
                        {
                            myCommand.CommandType = CommandType.Text;
                            break;
                        }
                    case "StoredProcedure":
                        {
                            myCommand.CommandType = CommandType.StoredProcedure;
                            break;
                        }
                    default:
                        {
                            myCommand.CommandType = CommandType.Text;
                            break;
                        }

                }

                // Parameters are added in the order of the query's own parameter list, and the OLE
                // DB provider binds them by position, not by name. Example: query parameters [Nr,
                // Kodas] and arguments "kodas=A&nr=5" add @nr=5 and then @kodas=A. A query
                // parameter with no matching argument adds nothing, so later values take its
                // position. All values are passed as strings.
                if (queryParamNames != null && inputParamNames != null && inputParamValues != null)
                {
                    for (int i1 = 0; i1 < queryParamNames.Count; i1++)
                    {
                        for (int i2 = 0; i2 < inputParamNames.Count; i2++)
                        {
                            if (inputParamNames[i2].ToUpper() == queryParamNames[i1].ToUpper())
                            {
                                myCommand.Parameters.Add(new OleDbParameter("@" + inputParamNames[i2], inputParamValues[i2]));
                            }
                        }
                    }
                }

                myDa.SelectCommand = myCommand;
                // Fill opens and closes the connection itself, so it is never opened explicitly.
                // Only dt becomes the data source's value.
                myDa.Fill(dt);
                myDa.Fill(myDS);

                rds = new ReportDataSource();
                rds.Name = dataSourceName;
                rds.Value = dt;

            }
            return rds;
        }

        /// <summary>
        /// Switches the viewer to remote processing against serverAddress and the report path in
        /// address. It passes the matching argument values in one SetParameters call and then
        /// refreshes. An invalid server address raises UriFormatException, which is caught here and
        /// shown as a generic message.
        /// </summary>
        private void PrepareServerReport()
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;

                viewerInstance.ProcessingMode = ProcessingMode.Remote;

                // Example: "Finansai/Saskaita" becomes "/Finansai/Saskaita". A bare "Saskaita"
                // with no slash is left unchanged.
                if (!address.StartsWith("/") && address.Contains("/"))
                {
                    address = "/" + address;
                }

                ServerReport sr = viewerInstance.ServerReport;
                sr.ReportServerUrl = new Uri(serverAddress);
                sr.ReportPath = address;

                ReportParameterInfoCollection rpis = sr.GetParameters();

                string p = "";

                List<ReportParameter> paramArray = new List<ReportParameter>();

                for (int ir = 0; ir < rpis.Count; ir++)
                {
                    // Only parameters marked to prompt the user are considered. Each takes the
                    // first argument with an exactly equal name, and unmatched parameters are left
                    // out of paramArray.
                    if (rpis[ir].PromptUser)
                    {
                        try
                        {
                            switch (rpis[ir].DataType.ToString())
                            {
                                case "String":
                                    {
                                        break;
                                    }
                                case "Integer":
                                    {
                                        break;
                                    }
                            }

                            if (inputParamNames != null)
                            {
                                for (int i1 = 0; i1 < inputParamNames.Count; i1++)
                                {
                                    string inpName = inputParamNames[i1];
                                    if (inpName == rpis[ir].Name)
                                    {
                                        p = inputParamValues[i1];
                                        ReportParameter rp = new ReportParameter(inpName);
                                        rp.Values.Add(inputParamValues[i1]);
                                        paramArray.Add(rp);
                                        break;
                                    }
                                }
                            }

                        }
                        catch (Microsoft.Reporting.WinForms.LocalProcessingException cpex)
                        {
                            MessageBox.Show("Klaida nustatant parametrus (" + rpis[ir].Name + " > " + p + "): " + cpex.Message, GlbSettings.AppName);
                        }
                    }
                }
                sr.SetParameters(paramArray);
                viewerInstance.RefreshReport();
                this.Cursor = Cursors.Default;
            }
            catch (UriFormatException)
            {
                this.Cursor = Cursors.Default;
                MessageBox.Show("Ataskaitos paleidimo klaida", GlbSettings.AppName);

            }
        }
        /// <summary>
        /// Asks for a target file and exports the current report into it. GetFileType gives the
        /// render format name ("PDF", "Word" or "Excel"), which both selects the dialog filter and
        /// is passed to ExportFile. An empty result, already reported, ends here, and a cancelled
        /// dialog writes nothing.
        /// </summary>
        private void Export()
        {
            string failoTipas = GetFileType();
            if (failoTipas != "")
            {
                SaveFileDialog dialog = new SaveFileDialog();

                if (exportFileName != "")
                {
                    dialog.FileName = exportFileName;
                }

                dialog.Title = failoTipas + " failo išsaugojimas";
                switch (failoTipas)
                {
                    case "PDF":
                        {
                            dialog.Filter = "PDF failai (*.pdf) | *.pdf";
                            break;
                        }
                    case "Excel":
                        {
                            dialog.Filter = "MS Excel failai (*.xls) | *.xls";
                            break;
                        }
                    case "Word":
                        {
                            dialog.Filter = "MS Word failai (*.doc) | *.doc";
                            break;
                        }
                }
                if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    ExportFile(viewerInstance, failoTipas, dialog.FileName);
                }
            }
        }
        /// <summary>
        /// Maps the selected display text to the viewer's render format name, e.g. "MS Word" to
        /// "Word". Any other text returns an empty string after a message.
        /// </summary>
        private string GetFileType()
        {
            string failoTipas = "", exportTypeTxt = "";
            exportTypeTxt = lbxFailoTipas.SelectedItem.ToString();

            switch (exportTypeTxt)
            {
                case "PDF":
                    {
                        failoTipas = "PDF";
                        break;
                    }
                case "MS Word":
                    {
                        failoTipas = "Word";
                        break;
                    }
                case "MS Excel":
                    {
                        failoTipas = "Excel";
                        break;
                    }
                default:
                    {
                        failoTipas = "";
                        break;
                    }
            }

            if (failoTipas == "")
            {
                MessageBox.Show("Pirmiau pasirinkite failo tipą", GlbSettings.AppName);
            }

            return failoTipas;
        }
        /// <summary>
        /// Same mapping as GetFileType but to a file extension, e.g. "MS Excel" to ".xls". The
        /// three cases must stay in step with GetFileType and LoadCommon.
        /// </summary>
        private string GetFileTypeExtension()
        {
            string failoTipas = "", exportTypeTxt = "";
            exportTypeTxt = lbxFailoTipas.SelectedItem.ToString();

            switch (exportTypeTxt)
            {
                case "PDF":
                    {
                        failoTipas = ".pdf";
                        break;
                    }
                case "MS Word":
                    {
                        failoTipas = ".doc";
                        break;
                    }
                case "MS Excel":
                    {
                        failoTipas = ".xls";
                        break;
                    }
                default:
                    {
                        failoTipas = "";
                        break;
                    }
            }

            if (failoTipas == "")
            {
                MessageBox.Show("Pirmiau pasirinkite failo tipą", GlbSettings.AppName);
            }

            return failoTipas;
        }
        /// <summary>
        /// Renders the current report into filePath, overwriting any file there. Returns false when
        /// no report mode is set or when rendering or writing fails; failures are shown in a
        /// message box.
        /// </summary>
        public bool ExportFile(ReportViewer viewer, string exportType, string filePath)
        {
            try
            {
                Warning[] warnings = null;
                string[] streamids = null;
                string mimeType = string.Empty;
                string encoding = string.Empty;
                string filenameExtension = string.Empty;

                byte[] bytes = null;

                // Local and Server each render their own report with default device settings. None
                // returns false without a message.
                if (tipas == Tipas.Local)
                {
                    bytes = viewer.LocalReport.Render(exportType, null, out mimeType, out encoding, out filenameExtension, out streamids, out warnings);
                } else
                {
                    if (tipas == Tipas.Server)
                    {
                        bytes = viewer.ServerReport.Render(exportType, null, out mimeType, out encoding, out filenameExtension, out streamids, out warnings);
                    } else
                    {
                        return false;
                    }
                }

                if (bytes != null)
                {
                    FileStream stream = new FileStream(filePath, FileMode.Create);
                    stream.Write(bytes, 0, bytes.Length);
                    stream.Close();
                } else
                {
                    MessageBox.Show("Klaida eksportuojant: nepavyko suformuoti failo informacijos", GlbSettings.AppName);
                    return false;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Klaida eksportuojant: " + ex.Message, GlbSettings.AppName);
                return false;
            }

            return true;
        }


        /// <summary>
        /// Stores the chosen type in user settings only once loading is done. Selection changes
        /// raised while LoadCommon binds the list therefore do not overwrite the saved choice.
        /// </summary>
        private void lbxFailoTipas_SelectedValueChanged(object sender, EventArgs e)
        {
            if (loaded && lbxFailoTipas.SelectedItem != null)
            {
                Properties.Settings.Default.FileType = lbxFailoTipas.SelectedItem.ToString();
                Properties.Settings.Default.Save();
            }
        }
        private void btnExport_Click(object sender, EventArgs e)
        {
            Export();
        }

        
        private void RefreshMailSendPars()
        {
        }
        /// <summary>
        /// Exports the report into the attachment folder and opens the mail window with that file
        /// attached. The file name is exportFileName if set, else the report file name without
        /// ".rdl", else srsReportName, else "Attachment", followed by the selected type's
        /// extension. For example, "Saskaita.rdl" exported as PDF becomes "Saskaita.pdf" in
        /// mailAttachmentPath. An existing file of that name is deleted first, and a failed export
        /// stops before the window opens.
        /// </summary>
        private void SendAttached()
        {
            string attachmentPath = mailAttachmentPath;
            // When the constructor could not set up the folder, as when exeDirectory is unknown,
            // the path is empty and this check stops with a message.
            if (!Directory.Exists(attachmentPath))
            {
                MessageBox.Show("Klaida užkraunant el. pranešimo parametrus: nenurodytas arba nurodytas neegzistuojantis prisegamų dokumentų kelias (" + attachmentPath + ")", GlbSettings.AppName);
                return;
            }

            string exportType, fileName;

            try
            {
                exportType = GetFileType();
                fileName = "Ataskaita";
                if (exportFileName != "")
                {
                    fileName = exportFileName;
                } 
                else if (rdlFileName != "")
                {
                    // Replace removes every ".rdl" in the name, not only a trailing one.
                    fileName = rdlFileName.Replace(".rdl", "");
                } 
                else if (srsReportName != "")
                {
                    fileName = srsReportName;
                }
                else
                {
                    fileName = "Attachment";
                }
                fileName = fileName + GetFileTypeExtension();
                attachmentPath = attachmentPath + fileName;
                if (File.Exists(attachmentPath))
                {
                    File.Delete(attachmentPath);
                }
                // ExportFile shows its own error message, so a false result simply returns.
                if (!ExportFile(viewerInstance, exportType, attachmentPath))
                {
                    return;
                }
            } catch (SystemException ex)
            {
                MessageBox.Show("Klaida eksportuojant ataskaitą į failą: " + ex.Message, GlbSettings.AppName);
                return;
            }

            // The same CloseWindow instance is handed to both the mail control and the modal
            // window. The window is titled with the application name and the button's text.
            Events.CloseWindow uclPar = new Events.CloseWindow();
            Control ucl = new BrameNo.UC.UCSendMail(uclPar, mailSendTo, mailCC, mailBCC, sendSubject, sendBody, attachmentPath);
            Fendezo32RS.ModalForm.ModalWindow mW = new Fendezo32RS.ModalForm.ModalWindow(GlbSettings.AppName + " - " + btnSendAttached.Text, ucl, uclPar);

            mW.ShowDialog();


        }

        private void btnSendAttached_Click(object sender, EventArgs e)
        {
            SendAttached();
        }
        private void btnPrint_Click(object sender, EventArgs e)
        {
            // Opens the viewer's own print dialog for choosing a printer.
            viewerInstance.PrintDialog();
        }
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            viewerInstance.RefreshReport();
        }

        /// <summary>
        /// Prints the current local or server report through ReportPrintDocument without a dialog.
        /// In None mode nothing happens.
        /// </summary>
        private void btnPrintQuick_Click(object sender, EventArgs e)
        {
            switch (tipas)
            {
                case Tipas.Local:
                    {
                        if (viewerInstance.LocalReport != null)
                        {
                            ReportPrintDocument ps = new ReportPrintDocument(viewerInstance.LocalReport);
                            ps.Print();
                        }
                        break;
                    }
                case Tipas.Server:
                    {
                        if (viewerInstance.ServerReport != null)
                        {
                            ReportPrintDocument ps = new ReportPrintDocument(viewerInstance.ServerReport);
                            ps.Print();
                        }
                        break;
                    }
            }
        }
        /// <summary>
        /// Application.Exit after Close also ends the message loop.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
            System.Windows.Forms.Application.Exit();
        }

        private void btnPageSetup_Click(object sender, EventArgs e)
        {
            viewerInstance.PageSetupDialog();
        }

        private void FMain_Activated(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Builds the report while the form loads. The exit flag from parameter parsing is checked
        /// first. Then the mode decides the preparation, the export list is filled, the viewer is
        /// refreshed and enabled, and loaded is set. A failure inside PrepareLocalReport is only
        /// reported and the window stays open; a missing report file or an unknown mode sets exit.
        /// For server reports, PrepareServerReport runs last, after the viewer is enabled.
        /// </summary>
        private void FMain_Load(object sender, EventArgs e)
        {
            // A malformed parameter segment found by the constructor ends the program before
            // anything is loaded.
            if (exit)
            {
                Close();
                System.Windows.Forms.Application.Exit();
                return;
            }

            this.Cursor = Cursors.WaitCursor;


            switch (tipas)
            {
                case Tipas.Local:
                    {
                        // The path is the program directory plus the report's relative path, as
                        // built in the constructor.
                        if (File.Exists(rdlPath + rdlFileName))
                        {
                            try
                            {
                                this.Text = GlbSettings.AppName + " (" + rdlFileName + " lokali ataskaita)";
                                PrepareLocalReport();
                            }
                            catch (SystemException ex)
                            {
                                MessageBox.Show("Klaida užkraunant lokalią ataskaitą: " + ex.Message, GlbSettings.AppName);
                            }
                        }
                        else
                        {
                            exit = true;
                            MessageBox.Show("Nerastas " + rdlPath + rdlFileName + " failas", GlbSettings.AppName);
                        }

                        break;
                    }
                case Tipas.Server:
                    {
                        try
                        {
                            // The server branch only sets the title here; the report itself is
                            // prepared at the end of this method.
                            this.Text = GlbSettings.AppName + " (serverio ataskaita)";
                        }
                        catch (SystemException ex)
                        {
                            exit = true;
                            MessageBox.Show("Klaida užkraunant serverio ataskaitą: " + ex.Message, GlbSettings.AppName);
                        }
                        break;
                    }
                default:
                    {
                        exit = true;
                        MessageBox.Show("Tokio ataskaitos tipo atidaryti negalima, jo atidarymas nėra numatytas", GlbSettings.AppName);
                        break;
                    }
            }

            // A missing report file or an unknown report type closes the program after its message.
            if (exit)
            {
                Close();
                System.Windows.Forms.Application.Exit();
                return;
            }

            this.Refresh();
            LoadCommon();
            this.Refresh();
            // Both modes do the same here: repaint the viewer and start rendering. Errors are
            // shown, and the cursor is restored either way.
            if (tipas == Tipas.Local)
            {
                try
                {
                    viewerInstance.Refresh();
                    viewerInstance.RefreshReport();
                    this.Cursor = Cursors.Default;
                }
                catch (SystemException ex)
                {
                    this.Cursor = Cursors.Default;
                    MessageBox.Show("Klaida: " + ex.Message, GlbSettings.AppName);
                }
            }
            else
            {
                if (tipas == Tipas.Server)
                {
                    try
                    {
                        viewerInstance.Refresh();
                        viewerInstance.RefreshReport();
                        this.Cursor = Cursors.Default;
                    }
                    catch (SystemException ex)
                    {
                        this.Cursor = Cursors.Default;
                        MessageBox.Show("Klaida: " + ex.Message, GlbSettings.AppName);
                    }
                }
            }
            this.Cursor = Cursors.Default;
            viewerInstance.Enabled = true;
            this.Enabled = true;
            this.Refresh();
            // Set only after LoadCommon, so from here on selections in the export list are saved.
            loaded = true;
            if (tipas == Tipas.Server)
            {
                PrepareServerReport();
            }
        }

        /// <summary>
        /// Copies arg1 through arg3 to the clipboard, each in double quotes and separated by
        /// spaces. For example, arguments c, r.rdl and Nr=5 give "c" "r.rdl" "Nr=5".
        /// </summary>
        private void label1_Click(object sender, EventArgs e)
        {
            Clipboard.SetText("\"" + arg1 + "\" \"" + arg2 + "\" \"" + arg3 + "\"", TextDataFormat.Text);
        }

        /// <summary>
        /// Rendering start disables the buttons that need a finished report; RenderingComplete
        /// turns them on again. Refresh and Close stay usable throughout.
        /// </summary>
        private void viewerInstance_RenderingBegin(object sender, System.ComponentModel.CancelEventArgs e)
        {
            ReportRenderingEnable(true);
        }
        private void viewerInstance_RenderingComplete(object sender, RenderingCompleteEventArgs e)
        {
            RefreshMailSendPars();
            ReportRenderingEnable(false);
        }

        /// <summary>
        /// True disables export, mail, both print buttons and page setup; false enables them again.
        /// </summary>
        private void ReportRenderingEnable(bool isRendering)
        {
            btnSendAttached.Enabled = !isRendering;

            btnExport.Enabled = !isRendering;
            btnPrint.Enabled = !isRendering;
            btnPrintQuick.Enabled = !isRendering;
            btnPageSetup.Enabled = !isRendering;
        }

        /// <summary>
        /// Copies arg0 through arg4, quoted and space-separated; label1_Click copies only arg1
        /// through arg3. This button is hidden in the form layout.
        /// </summary>
        private void btnLaikinasKopijuotiParametrus_Click(object sender, EventArgs e)
        {
            Clipboard.SetText("\"" + arg0 + "\" \"" + arg1 + "\" \"" + arg2 + "\" \"" + arg3 + "\" \"" + arg4 + "\"", TextDataFormat.Text);
        }
    }
}
