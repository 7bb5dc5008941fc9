/*
 * Tests CommandLineProcess from the outside, covering direct starts, starts through the
 * interpreter that COMSPEC names, aborting, output and exit events, and the rules that normalise
 * the command and its arguments. Each test subscribes to the events before Start, then blocks on a
 * wait handle that Exited sets, because output and exit are reported asynchronously. The lists
 * that handlers fill are locked because the handlers may run off the test thread. The tests need
 * sh, echo, seq, sleep and chmod on the path.
 */
using System;
using System.Collections.Generic;
using System.IO;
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
        // Each entry is stream plus text, so a single equality checks both which pipe a line came
        // from and the order of arrival.
        proc.OutputLine += (s, e) => { lock (lines) lines.Add(e.OutputType + ":" + e.Text); };
        proc.Exited += (s, e) => { code = e.ExitCode; exited.Set(); };

        // The shell writes a to standard output and b to standard error, then exits with 3, which
        // both the Exited event and ExitCode must report.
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
        // A killed process is expected to end with a nonzero exit code.
        Assert.NotEqual(0, proc.ExitCode);
    }

    [Fact]
    public void ACommandThatCannotStartFails()
    {
        var proc = new CommandLineProcess();
        // A missing program and a blank command both make Start return false, and the blank one
        // leaves Command unset.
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

        // Traced: trimming gives ls, and adding -l gives ls -l. The case-only repeats raise
        // nothing. echo raises once even though it also clears the arguments. The blank arguments
        // raise nothing, and the empty command raises null.
        Assert.Equal(new[] { "ls", "ls -l", "echo", null }, events);
        Assert.Null(proc.CommandLine);
    }

    [Fact]
    public void FullPipesDoNotBlockTheCommand()
    {
        // 288 895 bytes on standard error before standard output closes, read by a listener.
        var proc = new CommandLineProcess();
        var lines = new List<string>();
        var exited = new ManualResetEvent(false);
        proc.OutputLine += (s, e) => { lock (lines) lines.Add(e.OutputType + ":" + e.Text); };
        proc.Exited += (s, e) => exited.Set();
        // The test expects done at index 0. The 50000 standard error lines follow at indexes 1 to
        // 50000, so the last one is 50000.
        Assert.True(proc.Start("sh", "-c \"seq 50000 >&2; echo done\""));
        Assert.True(exited.WaitOne(20000));
        Assert.Equal("StdOut:done", lines[0]);
        Assert.Equal("StdErr:50000", lines[50000]);

        // The same on both pipes with no listener at all.
        var quiet = new CommandLineProcess();
        var quietExited = new ManualResetEvent(false);
        quiet.Exited += (s, e) => quietExited.Set();
        Assert.True(quiet.Start("sh", "-c \"seq 50000; seq 50000 >&2\""));
        Assert.True(quietExited.WaitOne(20000));
        Assert.Equal(0, quiet.ExitCode);
    }

    [Fact]
    public void ANewCommandWithTheInterpreterFlagDropsTheEarlierArguments()
    {
        var proc = new CommandLineProcess();
        var lines = new List<string>();
        // An auto-reset event is used because the same handle is waited on for two runs in a row.
        var exited = new AutoResetEvent(false);
        proc.OutputLine += (s, e) => { lock (lines) lines.Add(e.Text); };
        proc.Exited += (s, e) => exited.Set();
        Assert.True(proc.Start("echo", "hello"));
        Assert.True(exited.WaitOne(10000));
        // This start passes no arguments, so hello is dropped and echo prints an empty line, the
        // second entry expected below.
        Assert.True(proc.Start("echo", false));
        Assert.True(exited.WaitOne(10000));
        Assert.Equal("echo", proc.CommandLine);
        Assert.Equal(new[] { "hello", "" }, lines);
    }

    [Fact]
    public void InterpreterModeReportsTheCommandsOutput()
    {
        // The interpreter that COMSPEC names, written here: it shows a banner, echoes the first
        // line it reads after its prompt, then runs the lines after it without echoing them.
        string comspec = Path.Combine(Path.GetTempPath(), "norvaNixComSpec.sh");
        // The script prints a banner and a blank line, echoes its first input after a /tmp>
        // prompt, then runs each later line until exit.
        File.WriteAllText(comspec, "#!/bin/sh\necho Interpreter\necho\nread l; echo \"/tmp>$l\"\n" +
                                   "while read l; do [ \"$l\" = exit ] && exit; sh -c \"$l\"; done\n");
        // chmod must finish before the script is started, or it would not yet be executable.
        System.Diagnostics.Process.Start("chmod", "+x " + comspec).WaitForExit();
        Environment.SetEnvironmentVariable("COMSPEC", comspec);

        var proc = new CommandLineProcess();
        var lines = new List<string>();
        var exited = new ManualResetEvent(false);
        proc.OutputLine += (s, e) => { lock (lines) lines.Add(e.OutputType + ":" + e.Text); };
        proc.Exited += (s, e) => exited.Set();
        Assert.True(proc.Start("echo", "a b", true));
        Assert.True(exited.WaitOne(10000));
        // Only the command's own output is expected, so the banner, the blank line and the prompt
        // echo must not be reported.
        Assert.Equal(new[] { "StdOut:a b" }, lines);
    }
}
