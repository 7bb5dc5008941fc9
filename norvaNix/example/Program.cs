using System;
using System.Linq;
using System.Threading;
using norvaNix;

// Runs the command line given as arguments through CommandLineProcess and prints each output
// line tagged stdout or stderr, then the exit code.
//   mono norvaNixExample.exe sh -c "echo a; echo b >&2; exit 3"
class Program
{
    static int Main(string[] args)
    {
        if (args.Length == 0)
        {
            Console.Error.WriteLine("usage: norvaNixExample command [arguments...]");
            return 2;
        }

        var exited = new ManualResetEvent(false);
        int code = CommandLineProcess.UndefinedCodeValue;
        var proc = new CommandLineProcess();
        proc.OutputLine += (s, e) =>
            Console.WriteLine((e.OutputType == CommandLineProcess.OutputType.StdErr ? "stderr: " : "stdout: ") + e.Text);
        proc.Exited += (s, e) => { code = e.ExitCode; exited.Set(); };

        string arguments = string.Join(" ", args.Skip(1).Select(Quote));
        if (!proc.Start(args[0], arguments))
        {
            Console.Error.WriteLine("cannot start: " + args[0]);
            return 1;
        }
        exited.WaitOne();
        Console.WriteLine("exit code: " + code);
        return 0;
    }

    static string Quote(string a) =>
        a.Length > 0 && a.IndexOfAny(new[] { ' ', '"', '\t', '\'', ';', '>', '<', '&', '|' }) < 0
            ? a : "\"" + a.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";
}
