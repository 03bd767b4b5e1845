// Stand-in for SQL Server (no SQL Server here): a TDS listener on loopback that System.Data.SqlClient
// and Entity Framework's SQL Server provider use unchanged. It hands each batch, sp_executesql and
// stored procedure call to PostgreSQL through Npgsql, turning T-SQL into PostgreSQL by general rules
// (TSql.cs), and sends PostgreSQL's rows back as TDS rows. The SQL Server system functions that the
// code calls are PostgreSQL objects of its own (sqlserver.sql). Settings: App.config.
using System;
using System.Configuration;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    public static class Program
    {
        public static void Main()
        {
            var port = int.Parse(ConfigurationManager.AppSettings["Port"]);
            var postgres = ConfigurationManager.ConnectionStrings["PostgreSQL"].ConnectionString;
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening at 127.0.0.1:{0}", port);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(new TdsSession(client, postgres).Run) { IsBackground = true }.Start();
            }
        }
    }
}
