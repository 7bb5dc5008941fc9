// Stand-in for SQL Server on PostgreSQL: listens for TDS clients and hands each connection to a Session.
// Usage: SqlServerStandIn [--settings FILE] [--port N] [--debug]   (--debug logs every request and its PostgreSQL text)
using System.Net;
using System.Net.Sockets;
using System.Text.Json;

namespace SqlServerStandIn;

/// <summary>What settings.json holds: the port, PostgreSQL's connection (without database), the default database
/// and the logins with their passwords.</summary>
sealed class Settings
{
    public int Port { get; set; } = 14333;
    public string Postgres { get; set; } = "Host=127.0.0.1;Port=5432;Username=syvoza;Password=syvoza";
    public string Database { get; set; } = "Detail";
    public Dictionary<string, string> Logins { get; set; } = [];
    public bool Debug { get; set; }

    public static Settings Load(string[] args)
    {
        string file = Path.Combine(AppContext.BaseDirectory, "settings.json");
        for (int i = 0; i < args.Length; i++) if (args[i] == "--settings") file = args[++i];
        var s = File.Exists(file) ? JsonSerializer.Deserialize<Settings>(File.ReadAllText(file), new JsonSerializerOptions { ReadCommentHandling = JsonCommentHandling.Skip }) : new Settings();
        s.Logins = new Dictionary<string, string>(s.Logins, StringComparer.OrdinalIgnoreCase);
        for (int i = 0; i < args.Length; i++)
        {
            if (args[i] == "--port") s.Port = int.Parse(args[++i]);
            else if (args[i] == "--debug") s.Debug = true;
        }
        return s;
    }
}

static class Log
{
    public static bool Debug;
    static readonly Lock Gate = new();

    public static void Write(int spid, string text)
    {
        lock (Gate) Console.WriteLine($"{DateTime.Now:HH:mm:ss.fff} [{spid}] {text}");
    }
}

static class Program
{
    static void Main(string[] args)
    {
        var settings = Settings.Load(args);
        Log.Debug = settings.Debug;
        var listener = new TcpListener(IPAddress.Loopback, settings.Port);
        listener.Start();
        Log.Write(0, $"SQL Server stand-in listening on 127.0.0.1:{settings.Port}, PostgreSQL database \"{settings.Database}\"");
        int spid = 50;
        while (true)
        {
            var client = listener.AcceptTcpClient();
            client.NoDelay = true;
            var session = new Session(client, settings, (ushort)(51 + Interlocked.Increment(ref spid) % 30000));
            new Thread(session.Run) { IsBackground = true }.Start();
        }
    }
}
