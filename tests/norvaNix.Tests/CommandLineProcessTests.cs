using System.Collections.Generic;
using System.Threading;
using norvaNix;
using Xunit;

public class CommandLineProcessTests
{
    [Fact]
    public void RunsCommandAndReportsItsLinesAndExitCode()
    {
        var proc = new CommandLineProcess();
        var lines = new List<string>();
        var exited = new ManualResetEvent(false);
        int code = 0;
        proc.OutputLine += (s, e) => { lock (lines) lines.Add(e.OutputType + ":" + e.Text); };
        proc.Exited += (s, e) => { code = e.ExitCode; exited.Set(); };

        Assert.True(proc.Start("sh", "-c \"echo a; echo b >&2; exit 3\""));
        Assert.True(exited.WaitOne(10000));

        Assert.Equal(new[] { "StdOut:a", "StdErr:b" }, lines);
        Assert.Equal(3, code);
        Assert.Equal(3, proc.ExitCode);
        Assert.False(proc.IsRunning);
    }

    [Fact]
    public void AbortKillsARunningCommand()
    {
        var proc = new CommandLineProcess("sleep", "30");
        var aborted = new ManualResetEvent(false);
        var exited = new ManualResetEvent(false);
        proc.Aborted += (s, e) => aborted.Set();
        proc.Exited += (s, e) => exited.Set();

        Assert.True(proc.Start());
        Assert.True(proc.IsRunning);
        Assert.False(proc.Start());   // a running process is not started twice
        Assert.True(proc.Abort());

        Assert.True(aborted.WaitOne(5000));
        Assert.True(exited.WaitOne(5000));
        Assert.NotEqual(0, proc.ExitCode);
    }

    [Fact]
    public void ACommandThatCannotStartFails()
    {
        var proc = new CommandLineProcess();
        Assert.False(proc.Start("/nonexistent/command"));
        Assert.False(proc.IsRunning);
        Assert.False(proc.Start("   "));
        Assert.Null(proc.Command);
    }

    [Fact]
    public void CommandAndArgumentRulesRaiseCmdLineChanged()
    {
        var proc = new CommandLineProcess();
        var events = new List<string>();
        proc.CmdLineChanged += (s, e) => events.Add(e.Text);

        proc.Arguments = "-l";              // no command yet: ignored
        proc.UseComSpec = true;             // likewise
        Assert.Null(proc.Arguments);
        Assert.False(proc.UseComSpec);

        proc.Command = "  ls  ";
        proc.Command = "LS";                // same command, other case: nothing
        proc.Arguments = " -l ";
        proc.Arguments = "-L";              // same arguments, other case: nothing
        Assert.Equal("ls -l", proc.CommandLine);

        proc.Command = "echo";              // a new command clears the arguments
        Assert.Null(proc.Arguments);
        proc.Arguments = "   ";             // blank when none are set: nothing
        proc.Command = "";                  // blank clears the command

        Assert.Equal(new[] { "ls", "ls -l", "echo", null }, events);
        Assert.Null(proc.CommandLine);
    }
}
