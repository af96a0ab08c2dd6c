using System;
using System.Data;
using System.Data.SqlClient;

namespace BrameNo.DataAccess.UCSendMailSendSarItem
{
    /// <summary>
    /// The queued mails that MailSendInitSel returns: MailSendSarID, Recipients, CC, BCC, Subject,
    /// Message, AttachPath and Priority.
    /// </summary>
    public class dsMailSendSar : DataSet
    {
        public class MailSendInitSelDataTable : DataTable
        {
            public MailSendInitSelDataTable() : base("MailSendInitSel") { }

            public int Count { get { return Rows.Count; } }

            public DataRow this[int index] { get { return Rows[index]; } }
        }
    }
}

namespace BrameNo.DataAccess.UCSendMailSendSarItem.dsMailSendSarTableAdapters
{
    /// <summary>
    /// Runs the stored procedures MailSendInitSel, MailSendInfoUpd and MailSendRezUpd.
    /// </summary>
    public class MailSendInitSelTableAdapter
    {
        private SqlConnection connection;

        public SqlConnection Connection
        {
            get
            {
                if (connection == null) connection = new SqlConnection(Properties.Settings.Default.DBConnectionString);
                return connection;
            }
            set { connection = value; }
        }

        private SqlCommand Procedure(string name, params object[] namesAndValues)
        {
            SqlCommand command = new SqlCommand(name, Connection);
            command.CommandType = CommandType.StoredProcedure;
            for (int i = 0; i < namesAndValues.Length; i += 2)
                command.Parameters.AddWithValue((string)namesAndValues[i], namesAndValues[i + 1] ?? DBNull.Value);
            return command;
        }

        public dsMailSendSar.MailSendInitSelDataTable GetData(int? MailSendSarID)
        {
            dsMailSendSar.MailSendInitSelDataTable dataTable = new dsMailSendSar.MailSendInitSelDataTable();
            using (SqlDataAdapter adapter = new SqlDataAdapter(Procedure("MailSendInitSel", "@MailSendSarID", MailSendSarID)))
                adapter.Fill(dataTable);
            return dataTable;
        }

        public int MailSendInfoUpd(int? MailSendSarID, string Recipients, string CC, string BCC, string Subject, string Message, string AttachPath, string Priority)
        {
            return Execute(Procedure("MailSendInfoUpd", "@MailSendSarID", MailSendSarID, "@Recipients", Recipients, "@CC", CC, "@BCC", BCC,
                "@Subject", Subject, "@Message", Message, "@AttachPath", AttachPath, "@Priority", Priority));
        }

        public int MailSendRezUpd(int? MailSendSarID, DateTime? SentTime, string ErrMessage, bool? IsError, bool? IsSent, string SentFromEmail,
            string SentFromHostname, string SentUsingUsername, bool? SentUsingSSL, int? SentUsingPort)
        {
            return Execute(Procedure("MailSendRezUpd", "@MailSendSarID", MailSendSarID, "@SentTime", SentTime, "@ErrMessage", ErrMessage,
                "@IsError", IsError, "@IsSent", IsSent, "@SentFromEmail", SentFromEmail, "@SentFromHostname", SentFromHostname,
                "@SentUsingUsername", SentUsingUsername, "@SentUsingSSL", SentUsingSSL, "@SentUsingPort", SentUsingPort));
        }

        private int Execute(SqlCommand command)
        {
            bool wasClosed = Connection.State == ConnectionState.Closed;
            if (wasClosed) Connection.Open();
            try
            {
                return command.ExecuteNonQuery();
            }
            finally
            {
                if (wasClosed) Connection.Close();
            }
        }
    }
}
