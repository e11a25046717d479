// A stand-in for SQL Server for this project's tests and runs: it speaks TDS 7.4 on 127.0.0.1 to
// SqlClient, answers the SQL Browser (UDP) with its TCP port, and hands the work to SQLite
// (Microsoft.Data.Sqlite over Debian's libsqlite3), one SQLite file per database in the data folder.
// Start: mono SqlServer.exe --data DIR [--port 1433] [--browser-port 1434]   (port 0 = a free one)
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        static int Main(string[] args)
        {
            string data = null; int port = 1433, browser = 1434;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i])
                {
                    case "--data": data = args[i + 1]; break;
                    case "--port": port = int.Parse(args[i + 1]); break;
                    case "--browser-port": browser = int.Parse(args[i + 1]); break;
                }
            }
            if (data == null) { Console.Error.WriteLine("usage: SqlServer.exe --data DIR [--port 1433] [--browser-port 1434]"); return 2; }
            Directory.CreateDirectory(data);
            SQLitePCL.raw.SetProvider(new SQLitePCL.SQLite3Provider_sqlite3());
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            port = ((IPEndPoint)listener.LocalEndpoint).Port;
            if (browser > 0)
            {
                var udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, browser));
                new Thread(() => Browse(udp, port)) { IsBackground = true }.Start();
            }
            Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" + port + (browser > 0 ? ", browser on udp 127.0.0.1:" + browser : "") + ", data " + Path.GetFullPath(data));
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(() => new TdsSession(client, Path.GetFullPath(data)).Run()) { IsBackground = true }.Start();
            }
        }

        // SQL Browser: any instance name asked for (CLNT_UCAST_INST / CLNT_UCAST_EX) is this server's TCP port.
        static void Browse(UdpClient udp, int port)
        {
            while (true)
            {
                IPEndPoint from = null;
                byte[] req;
                try { req = udp.Receive(ref from); } catch (SocketException) { continue; }
                if (req.Length == 0 || (req[0] != 4 && req[0] != 3 && req[0] != 2)) continue;
                string inst = req[0] == 4 ? Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0') : "MSSQLSERVER";
                var text = Encoding.ASCII.GetBytes("ServerName;" + Environment.MachineName + ";InstanceName;" + inst +
                    ";IsClustered;No;Version;15.0.2000.5;tcp;" + port + ";;");
                var resp = new byte[text.Length + 3];
                resp[0] = 5; resp[1] = (byte)text.Length; resp[2] = (byte)(text.Length >> 8);
                Buffer.BlockCopy(text, 0, resp, 3, text.Length);
                udp.Send(resp, resp.Length, from);
            }
        }
    }
}
