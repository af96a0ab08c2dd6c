// Stand-in for SQL Server: the mail queue table, kept in an XML data file that is loaded at start and written
// back after every change, and the three stored procedures that the mail windows call. Every mail has its own
// MailSendSarID; mails sent together share a BatchID.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SqlServerStandIn
{
    public class MailStore
    {
        public static readonly string[] QueueColumns = { "MailSendSarID", "Recipients", "CC", "BCC", "Subject", "Message", "AttachPath", "Priority" };
        private static readonly string[] ResultColumns = { "SentTime", "ErrMessage", "IsError", "IsSent", "SentFromEmail", "SentFromHostname", "SentUsingUsername", "SentUsingSSL", "SentUsingPort" };

        private readonly string file;
        private readonly DataSet data = new DataSet("MailSendSar");
        private readonly DataTable mails;

        public MailStore(string file)
        {
            this.file = file;
            mails = data.Tables.Add("Mail");
            foreach (string column in QueueColumns.Concat(ResultColumns).Concat(new[] { "BatchID" })) mails.Columns.Add(column);
            data.ReadXml(file, XmlReadMode.IgnoreSchema);
        }

        /// <summary>Runs a procedure with its named parameters; returns the rows it selects (or null) and how many rows it touched.
        /// MailSendInitSel selects the mail with the id and, after it, the other mails of its batch; the updates change that mail alone.</summary>
        public List<object[]> Run(string procedure, Dictionary<string, object> parameters, out int affected)
        {
            if (procedure != "MailSendInitSel" && procedure != "MailSendInfoUpd" && procedure != "MailSendRezUpd")
                throw new InvalidOperationException("Could not find stored procedure '" + procedure + "'.");
            lock (data)
            {
                string id = Convert.ToString(Value(parameters, "@MailSendSarID"));
                DataRow[] rows = mails.Select().Where(r => (string)r["MailSendSarID"] == id).ToArray();
                affected = rows.Length;
                switch (procedure)
                {
                    case "MailSendInitSel":
                        string batch = rows.Select(r => r["BatchID"] as string).FirstOrDefault();
                        rows = rows.Concat(mails.Select().Where(r => batch != null && r["BatchID"] as string == batch && !rows.Contains(r))).ToArray();
                        return rows.Select(r => QueueColumns.Select(c => c == "MailSendSarID" ? (object)int.Parse((string)r[c]) : r[c]).ToArray()).ToList();
                    case "MailSendInfoUpd":
                        Update(rows, parameters, QueueColumns.Skip(1));
                        return null;
                    default:
                        Update(rows, parameters, ResultColumns);
                        return null;
                }
            }
        }

        private static object Value(Dictionary<string, object> parameters, string name)
        {
            object value;
            if (!parameters.TryGetValue(name, out value)) throw new ArgumentException("Procedure expects parameter '" + name + "', which was not supplied.");
            return value;
        }

        private void Update(DataRow[] rows, Dictionary<string, object> parameters, IEnumerable<string> columns)
        {
            foreach (string column in columns)
            {
                object value = Value(parameters, "@" + column);
                string text = value is DateTime ? ((DateTime)value).ToString("yyyy-MM-ddTHH:mm:ss.fff") : Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
                foreach (DataRow row in rows) row[column] = value == null ? (object)DBNull.Value : text;
            }
            data.WriteXml(file);
        }
    }
}
