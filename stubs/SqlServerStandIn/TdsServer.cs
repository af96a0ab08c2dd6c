// Stand-in for SQL Server: the part of TDS 7.4 that SqlClient uses here, on a loopback port. Prelogin
// (encryption not supported), login with SQL authentication, and RPC calls of stored procedures, answered from
// MailStore; anything else gets a TDS error.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    /// <summary>
    /// Listens on a loopback port and starts one background thread per client; each thread reads a
    /// whole TDS message, builds one reply in memory and sends it back in 4096-byte packets. Unlike
    /// SQL Server, it answers only prelogin, SQL-authentication login, attention and
    /// stored-procedure RPC calls, with RPC results taken from MailStore. A SQL batch or any other
    /// message type gets error 40000 and is not run.
    /// </summary>
    public class TdsServer
    {
        private const byte PreLogin = 0x12, Login7 = 0x10, Rpc = 0x03, Attention = 0x06, TabularResult = 0x04;
        private const byte IntN = 0x26, BitN = 0x68, DateTimeN = 0x6F, NVarChar = 0xE7;
        private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        private readonly TcpListener listener;
        private readonly MailStore store;

        public TdsServer(int port, MailStore store)
        {
            this.store = store;
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            new Thread(Accept) { IsBackground = true }.Start();
        }

        public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

        public void Stop()
        {
            listener.Stop();
        }

        private void Accept()
        {
            try
            {
                while (true)
                {
                    TcpClient client = listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                try
                {
                    byte type;
                    byte[] message;
                    while (ReadMessage(stream, out type, out message))
                    {
                        MemoryStream reply = new MemoryStream();
                        BinaryWriter w = new BinaryWriter(reply, Encoding.Unicode);
                        if (type == PreLogin) WritePreLogin(w);
                        else if (type == Login7) WriteLoginAck(w, message);
                        else if (type == Rpc) WriteRpcResult(w, message);
                        else if (type == Attention) WriteDone(w, 0xFD, 0x20, 0);
                        else WriteError(w, 0xFD, 40000, "Only stored procedure calls are served here.");
                        WriteMessage(stream, reply.ToArray());
                    }
                }
                catch (IOException) { }
            }
        }

        private static bool ReadMessage(Stream stream, out byte type, out byte[] message)
        {
            MemoryStream data = new MemoryStream();
            type = 0;
            message = null;
            while (true)
            {
                byte[] header = ReadExactly(stream, 8);
                if (header == null) return false;
                type = header[0];
                int length = (header[2] << 8) | header[3];
                byte[] body = ReadExactly(stream, length - 8);
                if (body == null) return false;
                data.Write(body, 0, body.Length);
                if ((header[1] & 0x01) != 0) break;
            }
            message = data.ToArray();
            return true;
        }

        private static byte[] ReadExactly(Stream stream, int count)
        {
            byte[] buffer = new byte[count];
            for (int read = 0; read < count;)
            {
                int n = stream.Read(buffer, read, count - read);
                if (n == 0) return null;
                read += n;
            }
            return buffer;
        }

        private static void WriteMessage(Stream stream, byte[] data)
        {
            const int room = 4096 - 8;
            byte packet = 1;
            for (int offset = 0; offset == 0 || offset < data.Length; offset += room)
            {
                int size = Math.Min(room, data.Length - offset);
                bool last = offset + size >= data.Length;
                byte[] header = { TabularResult, (byte)(last ? 1 : 0), (byte)((size + 8) >> 8), (byte)(size + 8), 0, 0x33, packet++, 0 };
                stream.Write(header, 0, 8);
                stream.Write(data, offset, size);
            }
            stream.Flush();
        }

        private static void WritePreLogin(BinaryWriter w)
        {
            // Options: version (6 bytes), encryption (not supported), instance, thread id, MARS.
            byte[][] options = { new byte[] { 12, 0, 0x0F, 0xA0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int offset = options.Length * 5 + 1;
            for (int i = 0; i < options.Length; i++)
            {
                w.Write((byte)i);
                w.Write(BigEndian((ushort)offset));
                w.Write(BigEndian((ushort)options[i].Length));
                offset += options[i].Length;
            }
            w.Write((byte)0xFF);
            foreach (byte[] option in options) w.Write(option);
        }

        private static ushort BigEndian(ushort value)
        {
            return (ushort)((value >> 8) | (value << 8));
        }

        private static void WriteLoginAck(BinaryWriter w, byte[] login)
        {
            // Any non-empty user name logs in, and the password is never read, whereas SQL Server
            // rejects wrong credentials with error 18456. Here only an empty user name fails.
            string user = LoginText(login, 40);
            if (user.Length == 0)
            {
                WriteError(w, 0xFD, 18456, "Login failed: SQL Server authentication is required.");
                return;
            }
            string database = LoginText(login, 68);
            WriteEnvChange(w, 1, Encoding.Unicode.GetBytes(database.Length > 0 ? database : "master"), true);
            WriteEnvChange(w, 7, Collation, false);
            WriteEnvChange(w, 4, Encoding.Unicode.GetBytes("4096"), true);
            byte[] program = Encoding.Unicode.GetBytes("SqlServerStandIn");
            w.Write((byte)0xAD);
            w.Write((ushort)(1 + 4 + 1 + program.Length + 4));
            w.Write((byte)1);
            w.Write(new byte[] { 0x74, 0, 0, 0x04 });
            w.Write((byte)(program.Length / 2));
            w.Write(program);
            w.Write(new byte[] { 12, 0, 0x0F, 0xA0 });
            if ((login[27] & 0x10) != 0)
            {
                w.Write((byte)0xAE);
                w.Write((byte)0xFF);
            }
            WriteDone(w, 0xFD, 0, 0);
        }

        private static string LoginText(byte[] login, int position)
        {
            int offset = BitConverter.ToUInt16(login, position), length = BitConverter.ToUInt16(login, position + 2);
            return Encoding.Unicode.GetString(login, offset, length * 2);
        }

        private static void WriteEnvChange(BinaryWriter w, byte type, byte[] value, bool unicode)
        {
            w.Write((byte)0xE3);
            w.Write((ushort)(1 + 1 + value.Length + 1));
            w.Write(type);
            w.Write((byte)(unicode ? value.Length / 2 : value.Length));
            w.Write(value);
            w.Write((byte)0);
        }

        private static void WriteDone(BinaryWriter w, byte token, ushort status, long count)
        {
            w.Write(token);
            w.Write(status);
            w.Write((ushort)0xC1);
            w.Write(count);
        }

        private static void WriteError(BinaryWriter w, byte doneToken, int number, string text)
        {
            byte[] message = Encoding.Unicode.GetBytes(text);
            byte[] server = Encoding.Unicode.GetBytes("SqlServerStandIn");
            w.Write((byte)0xAA);
            w.Write((ushort)(4 + 1 + 1 + 2 + message.Length + 1 + server.Length + 1 + 4));
            w.Write(number);
            w.Write((byte)1);
            w.Write((byte)16);
            w.Write((ushort)(message.Length / 2));
            w.Write(message);
            w.Write((byte)(server.Length / 2));
            w.Write(server);
            w.Write((byte)0);
            w.Write(0);
            WriteDone(w, doneToken, 0x02, 0);
        }

        private void WriteRpcResult(BinaryWriter w, byte[] message)
        {
            BinaryReader r = new BinaryReader(new MemoryStream(message), Encoding.Unicode);
            r.ReadBytes(r.ReadInt32() - 4);
            ushort nameLength = r.ReadUInt16();
            string procedure = nameLength == 0xFFFF ? "#" + r.ReadUInt16() : new string(r.ReadChars(nameLength));
            r.ReadUInt16();
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            while (r.BaseStream.Position < r.BaseStream.Length)
            {
                string name = new string(r.ReadChars(r.ReadByte()));
                r.ReadByte();
                parameters[name] = ReadValue(r);
            }
            int affected;
            List<object[]> rows;
            try
            {
                rows = store.Run(procedure, parameters, out affected);
            }
            catch (Exception ex) when (ex is InvalidOperationException || ex is ArgumentException)
            {
                WriteError(w, 0xFE, ex is ArgumentException ? 201 : 2812, ex.Message);
                return;
            }
            if (rows != null) WriteRows(w, rows);
            WriteDone(w, 0xFF, 0x10, rows != null ? rows.Count : affected);
            w.Write((byte)0x79);
            w.Write(0);
            WriteDone(w, 0xFE, 0, 0);
        }

        private static object ReadValue(BinaryReader r)
        {
            byte type = r.ReadByte();
            switch (type)
            {
                case IntN:
                case BitN:
                case DateTimeN:
                    r.ReadByte();
                    byte length = r.ReadByte();
                    if (length == 0) return null;
                    if (type == BitN) return r.ReadByte() != 0;
                    if (type == DateTimeN)
                        return length == 4 ? new DateTime(1900, 1, 1).AddDays(r.ReadUInt16()).AddMinutes(r.ReadUInt16())
                            : new DateTime(1900, 1, 1).AddDays(r.ReadInt32()).AddMilliseconds(r.ReadUInt32() * 10 / 3.0);
                    return length == 1 ? r.ReadByte() : length == 2 ? r.ReadInt16() : length == 4 ? r.ReadInt32() : (object)r.ReadInt64();
                case NVarChar:
                    ushort maxLength = r.ReadUInt16();
                    r.ReadBytes(5);
                    if (maxLength != 0xFFFF)
                    {
                        ushort size = r.ReadUInt16();
                        return size == 0xFFFF ? null : Encoding.Unicode.GetString(r.ReadBytes(size));
                    }
                    if (r.ReadUInt64() == ulong.MaxValue) return null;
                    MemoryStream text = new MemoryStream();
                    for (int chunk = r.ReadInt32(); chunk > 0; chunk = r.ReadInt32()) text.Write(r.ReadBytes(chunk), 0, chunk);
                    return Encoding.Unicode.GetString(text.ToArray());
                default:
                    // SQL Server accepts every TDS parameter type, but here only intn, bitn,
                    // datetimen and nvarchar values are read. Any other type ends reading of the
                    // call with this exception.
                    throw new InvalidOperationException("Parameter type 0x" + type.ToString("X2") + " is not served here.");
            }
        }

        /// <summary>
        /// Every procedure that returns rows gets the column metadata of MailStore.QueueColumns,
        /// with MailSendSarID as a 4-byte int and all other columns as nvarchar(max). SQL Server
        /// would describe each procedure's own result set.
        /// </summary>
        private static void WriteRows(BinaryWriter w, List<object[]> rows)
        {
            w.Write((byte)0x81);
            w.Write((ushort)MailStore.QueueColumns.Length);
            foreach (string column in MailStore.QueueColumns)
            {
                w.Write(0);
                w.Write((ushort)1);
                if (column == "MailSendSarID")
                {
                    w.Write(IntN);
                    w.Write((byte)4);
                }
                else
                {
                    w.Write(NVarChar);
                    w.Write((ushort)0xFFFF);
                    w.Write(Collation);
                }
                w.Write((byte)column.Length);
                w.Write(column.ToCharArray());
            }
            foreach (object[] row in rows)
            {
                w.Write((byte)0xD1);
                foreach (object value in row)
                {
                    if (value is int)
                    {
                        w.Write((byte)4);
                        w.Write((int)value);
                    }
                    else if (value is DBNull || value == null)
                    {
                        w.Write(ulong.MaxValue);
                    }
                    else
                    {
                        byte[] text = Encoding.Unicode.GetBytes((string)value);
                        w.Write((ulong)text.Length);
                        if (text.Length > 0)
                        {
                            w.Write(text.Length);
                            w.Write(text);
                        }
                        w.Write(0);
                    }
                }
            }
        }
    }
}
