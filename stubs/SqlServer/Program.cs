// Stands in for SQL Server: a TDS endpoint on 127.0.0.1 that keeps each database in one SQLite
// file. Usage: SqlServerStandIn [port=1433] [data folder=./sqldata] [login password]
// With a login and password given, only that SQL login is accepted; without, any SQL login is.
// SQLSTANDIN_TRACE=1 prints each statement as SQLite receives it.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        public static string DataDir, Login, Password;
        public static readonly bool Trace = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") == "1";

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 1433;
            DataDir = Path.GetFullPath(args.Length > 1 ? args[1] : "sqldata");
            if (args.Length > 3) { Login = args[2]; Password = args[3]; }
            Directory.CreateDirectory(DataDir);
            Databases.Create("master", false);
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + port + ", data in " + DataDir);
            int spid = 51;
            while (true)
            {
                var client = listener.AcceptTcpClient();
                var session = new Session(client, spid++);
                new Thread(session.Run) { IsBackground = true }.Start();
            }
        }
    }
}
