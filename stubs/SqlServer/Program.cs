// Stand-in for Microsoft SQL Server: a small TDS 7.4 server over SQLite for the VB folders, which reach it
// through System.Data.SqlClient ("Data Source=127.0.0.1,<port>"). Start:
//   mono SqlServer.exe [--port N] [--db FILE] [--scripts DIR]
// The defaults come from App.config (Port, DatabaseFile, ScriptFolder). A missing database file is made from
// the scripts (019_ObtazaSecurity/src/Database, copied to the output's Database folder).
using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServer
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            string baseFolder = AppDomain.CurrentDomain.BaseDirectory;
            int port = int.Parse(Setting(args, "port", "Port", "14330"));
            string databaseFile = Path.GetFullPath(Path.Combine(baseFolder, Setting(args, "db", "DatabaseFile", "ObtazaSecurity.db")));
            string scriptFolder = Path.GetFullPath(Path.Combine(baseFolder, Setting(args, "scripts", "ScriptFolder", "Database")));

            var engine = new SqlEngine(scriptFolder);
            if (!File.Exists(databaseFile))
            {
                try
                {
                    using (var session = new SetupSession(databaseFile))
                        engine.CreateDatabase(session);
                }
                catch (Exception)
                {
                    File.Delete(databaseFile);
                    throw;
                }
                Console.WriteLine("Created {0} from {1}", databaseFile, scriptFolder);
            }

            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("Listening on 127.0.0.1:{0}, database {1}", port, databaseFile);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                client.NoDelay = true;
                var thread = new Thread(() => Serve(client, engine, databaseFile)) { IsBackground = true };
                thread.Start();
            }
        }

        private static void Serve(TcpClient client, SqlEngine engine, string databaseFile)
        {
            try
            {
                using (var session = new TdsSession(client, engine, databaseFile))
                    session.Run();
            }
            catch (IOException)
            {
                // the client went away
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                client.Close();
            }
        }

        /// <summary>A command-line option "--name value", else the appSetting, else the default.</summary>
        private static string Setting(string[] args, string option, string key, string defaultValue)
        {
            int index = Array.IndexOf(args, "--" + option);
            if (index >= 0 && index + 1 < args.Length) return args[index + 1];
            return ConfigurationManager.AppSettings[key] ?? defaultValue;
        }

        /// <summary>The connection the scripts run on when the database is made.</summary>
        private sealed class SetupSession : ISqlSession, IDisposable
        {
            private readonly Mono.Data.Sqlite.SqliteConnection _connection;

            public SetupSession(string databaseFile)
            {
                _connection = TdsSession.OpenDatabase(databaseFile);
            }

            public Mono.Data.Sqlite.SqliteConnection Connection
            {
                get { return _connection; }
            }

            public void BeginTransaction() { Exec("BEGIN"); }
            public void CommitTransaction() { Exec("COMMIT"); }
            public void RollbackTransaction() { Exec("ROLLBACK"); }

            private void Exec(string sql)
            {
                using (var command = _connection.CreateCommand())
                {
                    command.CommandText = sql;
                    command.ExecuteNonQuery();
                }
            }

            public void Dispose()
            {
                _connection.Dispose();
            }
        }
    }
}
