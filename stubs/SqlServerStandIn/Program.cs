// Stand-in for SQL Server, started from the README:
//   mono SqlServerStandIn.exe [port, default 14330] [data file, default MailSendSar.xml beside the program]
using System;
using System.IO;
using System.Threading;

namespace SqlServerStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 14330;
            string file = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MailSendSar.xml");
            TdsServer server = new TdsServer(port, new MailStore(file));
            Console.WriteLine("SQL Server stand-in on 127.0.0.1," + server.Port + " with " + file + " (Ctrl+C ends it)");
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
