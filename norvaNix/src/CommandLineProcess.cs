/*
 * Runs a command-line program as a child process with redirected input, output and error streams,
 * either directly or by typing its command line into the interpreter named by COMSPEC, and reports
 * its life through events. Command, Arguments and UseComSpec make up the command line; they cannot
 * be changed while the process runs, and each real change raises CmdLineChanged. DoStart starts
 * the process while holding a lock on the Process object, raises Started, and starts a listener
 * thread. That thread reads standard output line by line and then standard error, raising
 * OutputLine with optional code page re-decoding. When the process ends, OnProcessExited waits for
 * the lock and for the listener thread, then raises Exited; Abort kills the process and Close
 * releases it, raising Aborted and Closed.
 */
using System;
using System.Threading;
using System.Diagnostics;
using System.Globalization;
using System.Text;

namespace norvaNix
{
    public class CommandLineProcess
    {
        #region Protected constants

        /// <summary>
        /// Written first to the interpreter's input; the listener also looks for an echoed line
        /// ending with this text to stop dropping interpreter output.
        /// </summary>
        protected const string m_cstrEchoOff = "echo off";
        /// <summary>
        /// Written last so the interpreter ends after the command; an output line equal to it is
        /// dropped.
        /// </summary>
        protected const string m_cstrExit    = "exit";

        #endregion Protected constants

        #region Undefined values

        /// <summary>
        /// Equals int.MinValue; used as the exit code when the real one was not supplied or cannot
        /// be read.
        /// </summary>
        public static readonly int     UndefinedCodeValue   = -2147483648;
        /// <summary>
        /// Stands for an unknown time in the event args and when a Process time property throws.
        /// </summary>
        public static readonly DateTime UndefinedTimeValue   = DateTime.MinValue;
        /// <summary>
        /// Returned by Handle when no process handle can be read; Close refuses to act when it sees
        /// this value.
        /// </summary>
        public static readonly IntPtr  UndefinedHandleValue = IntPtr.Zero;

        #endregion Undefined values


        #region OutputLineType

        /// <summary>
        /// Tells which stream an OutputLine event's text came from; the listener only passes StdOut
        /// or StdErr.
        /// </summary>
        public enum OutputType
        {
            None,
            StdOut,
            StdErr
        }

        #endregion OutputLineType


        #region OutputLine - event handler

        public delegate void OutputLineEventHandler(object sender,
                                                    OutputLineEventArgs e);

        /// <summary>
        /// Carries one line and its stream; the one-argument constructor leaves Text null.
        /// </summary>
        public class OutputLineEventArgs : EventArgs
        {
            #region Data members

            public readonly OutputType OutputType;
            public readonly string     Text;

            #endregion Data members

            #region Constructors

            public OutputLineEventArgs(OutputType type, string text)
            {
                OutputType = type;
                Text      = text;
            }

            public OutputLineEventArgs(OutputType type)
            {
                OutputType = type;
                Text     = null;
            }

            #endregion Constructors
        }

        #endregion OutputLine - event handler


        #region CmdLineChanged - event handler

        public delegate void CmdLineChangedEventHandler(object sender,
                                                        CmdLineChangedEventArgs e);

        /// <summary>
        /// Carries the command line as CommandLine returns it, which is null when no command is
        /// set, plus the interpreter flag.
        /// </summary>
        public class CmdLineChangedEventArgs : EventArgs
        {
            #region Data members

            public readonly string Text;
            public readonly bool   UseComSpec;

            #endregion Data members

            #region Constructors

            public CmdLineChangedEventArgs()
            {
                Text      = null;
                UseComSpec = false;
            }
            public CmdLineChangedEventArgs(string text)
            {
                Text      = text;
                UseComSpec = false;
            }
            public CmdLineChangedEventArgs(string text, bool useComSpec)
            {
                Text      = text;
                UseComSpec = useComSpec;
            }

            #endregion Constructors
        }

        #endregion CmdLineChanged - event handler


        #region Started - event handler

        public delegate void StartedEventHandler(object sender,
                                                 StartedEventArgs e);

        public class StartedEventArgs : EventArgs
        {
            #region Data members

            public readonly DateTime StartTime;

            #endregion Data members

            #region Constructors

            public StartedEventArgs()
            {
                StartTime = CommandLineProcess.UndefinedTimeValue;
            }
            public StartedEventArgs(DateTime time)
            {
                StartTime = time;
            }

            #endregion Constructors
        }

        #endregion Started - event handler


        #region Exited - event handler

        public delegate void ExitedEventHandler(object sender,
                                                ExitedEventArgs e);

        /// <summary>
        /// Either field can hold its undefined value when it was not supplied or could not be read,
        /// so handlers should compare against UndefinedCodeValue and UndefinedTimeValue.
        /// </summary>
        public class ExitedEventArgs : EventArgs
        {
            #region Data members

            public readonly int  ExitCode;
            public readonly DateTime ExitTime;

            #endregion Data members

            #region Constructors

            public ExitedEventArgs()
            {
                ExitCode = UndefinedCodeValue;
                ExitTime = CommandLineProcess.UndefinedTimeValue;
            }
            public ExitedEventArgs(int code, DateTime time)
            {
                ExitCode = code;
                ExitTime = time;
            }
            public ExitedEventArgs(int code)
            {
                ExitCode = code;
                ExitTime = CommandLineProcess.UndefinedTimeValue;
            }
            public ExitedEventArgs(DateTime time)
            {
                ExitCode = UndefinedCodeValue;
                ExitTime = time;
            }

            #endregion Constructors
        }

        #endregion Exited - event handler


        #region Aborted - event handler

        public delegate void AbortedEventHandler(object sender,
                                                 AbortedEventArgs e);

        public class AbortedEventArgs : EventArgs
        {
            #region Data members

            public readonly DateTime AbortTime;

            #endregion Data members

            #region Constructors

            public AbortedEventArgs()
            {
                AbortTime = CommandLineProcess.UndefinedTimeValue;
            }
            public AbortedEventArgs(DateTime time)
            {
                AbortTime = time;
            }

            #endregion Constructors
        }

        #endregion Aborted - event handler


        #region Closed - event handler

        public delegate void ClosedEventHandler(object sender,
                                                ClosedEventArgs e);

        public class ClosedEventArgs : EventArgs
        {
            #region Data members

            public readonly DateTime CloseTime;

            #endregion Data members

            #region Constructors

            public ClosedEventArgs()
            {
                CloseTime = CommandLineProcess.UndefinedTimeValue;
            }
            public ClosedEventArgs(DateTime time)
            {
                CloseTime = time;
            }

            #endregion Constructors
        }

        #endregion Closed - event handler


        #region Protected data members

        /// <summary>
        /// One Process object is reused for every start; its redirect settings and Exited handler
        /// are set once in Init, and it is also the lock shared by DoStart and OnProcessExited.
        /// </summary>
        protected Process          m_proc       = new Process();
        protected string           m_strCommand;
        protected string           m_workingDirectory;
        protected string           m_strArguments;
        protected bool             m_bUseComSpec;
        /// <summary>
        /// Listener thread of the current run; null before the first start and again after
        /// OnProcessExited has stopped it.
        /// </summary>
        protected Thread           m_threadRec;
        /// <summary>
        /// When set, each output line is turned back into bytes with the stream's own encoding and
        /// decoded again with this one; null passes lines through as read.
        /// </summary>
        protected Encoding         m_encOutput;
        /// <summary>
        /// Holds the bytes of the last re-decoded line; it is replaced on every line, so its
        /// initial size has no effect.
        /// </summary>
        protected byte[]           m_buffer     = new byte[1024];

        #endregion Protected data members


        #region Private data members

        /// <summary>
        /// True while interpreter echo is being dropped; set before the listener starts and cleared
        /// only by the listener.
        /// </summary>
        private bool m_bBlockDosOutput;

        #endregion Private data members


        #region Properties

        /// <summary>
        /// The setter is ignored while running or when no command is set. Values are trimmed and a
        /// blank value becomes null. A value equal to the current one, ignoring case and
        /// surrounding spaces, is dropped without raising CmdLineChanged, so setting " -A " after
        /// "-a" changes nothing.
        /// </summary>
        public string Arguments
        {
            get
            {
                return m_strArguments;
            }
            set
            {
                if (IsRunning)
                    return;

                if (Command == null)
                    return;

                if (value == m_strArguments)
                    return;

                // Blank input while already null would only end up null again, so nothing is
                // raised.
                if (m_strArguments == null && value != null && value.Trim() == "")
                    return;

                if (value != null && m_strArguments != null && value.Trim().ToUpper() == m_strArguments.Trim().ToUpper())
                    return;

                if (value != null)
                    if (value.Trim().Length > 0)
                        m_strArguments = value.Trim();
                    else
                        m_strArguments = null;
                else
                    m_strArguments = null;

                RaiseCmdLineChangedEvent();
            }
        }

        /// <summary>
        /// Uses the same trimming and case-insensitive comparison as Arguments, but a real change
        /// also clears Arguments and UseComSpec, so those must be set after the command.
        /// </summary>
        public string Command
        {
            get
            {
                return m_strCommand;
            }
            set
            {
                if (IsRunning)
                    return;

                if (value == m_strCommand)
                    return;

                if (m_strCommand == null && value != null && value.Trim() == "")
                    return;

                if (value != null && m_strCommand != null && value.Trim().ToUpper() == m_strCommand.Trim().ToUpper())
                    return;

                if (value != null)
                    if (value.Trim().Length > 0)
                        m_strCommand = value.Trim();
                    else
                        m_strCommand = null;
                else
                    m_strCommand = null;

                // Arguments and the interpreter choice belong to the old command, so both are
                // reset even when the new command is null.
                m_strArguments = null;
                m_bUseComSpec = false;

                RaiseCmdLineChangedEvent();
            }
        }

        /// <summary>
        /// Applied at start only when not null; setting null keeps whatever directory StartInfo
        /// already holds from an earlier run.
        /// </summary>
        public string WorkingDirectory
        {
            get
            {
                return m_workingDirectory;
            }
            set
            {
                m_workingDirectory = value == null ? null : value.Trim();
            }
        }

        /// <summary>
        /// Joins command and arguments with one space, so "dir" and "/b" give "dir /b"; with the
        /// interpreter, this whole text is what gets typed into its input.
        /// </summary>
        public string CommandLine
        {
            get
            {
                if (Command == null)
                    return null;

                if (Arguments == null)
                    return Command;

                return Command + " " + Arguments;
            }
        }

        /// <summary>
        /// The current culture's OEM code page, which Init uses as the re-decoding encoding; an
        /// override can return a negative value to turn re-decoding off.
        /// </summary>
        public virtual int DefaultOutputCodepage
        {
            get
            {
                CultureInfo ci = CultureInfo.CurrentCulture;
                return ci.TextInfo.OEMCodePage;
            }
        }

        /// <summary>
        /// Process properties throw before a start or after Close, so this and the wrappers below
        /// return their undefined values instead.
        /// </summary>
        public int ExitCode
        {
            get
            {
                try
                {
                    return m_proc.ExitCode;
                }
                catch
                {
                    return UndefinedCodeValue;
                }
            }
        }

        public DateTime ExitTime
        {
            get
            {
                try
                {
                    return m_proc.ExitTime;
                }
                catch
                {
                    return UndefinedTimeValue;
                }
            }
        }

        public IntPtr Handle
        {
            get
            {
                try
                {
                    return m_proc.Handle;
                }
                catch
                {
                    return UndefinedHandleValue;
                }
            }
        }

        /// <summary>
        /// Reports false when no process was ever started, which is why IsRunning also checks Id.
        /// </summary>
        public bool HasExited
        {
            get
            {
                try
                {
                    return m_proc.HasExited;
                }
                catch
                {
                    return false;
                }
            }
        }

        public int Id
        {
            get
            {
                try
                {
                    return m_proc.Id;
                }
                catch
                {
                    return 0;
                }
            }
        }

        public bool IsRunning
        {
            get
            {
                // Before the first start, HasExited falls back to false but Id falls back to 0, so
                // this is false; the same holds after Close.
                return !HasExited && Id != 0;
            }
        }

        /// <summary>
        /// The getter returns -1 when no re-decoding encoding is set. The setter is ignored while
        /// running; a negative value turns re-decoding off, and a code page that
        /// Encoding.GetEncoding rejects leaves the current encoding unchanged.
        /// </summary>
        public int OutputCodepage
        {
            get
            {
                if (m_encOutput == null)
                    return -1;

                return m_encOutput.CodePage;
            }
            set
            {
                if (IsRunning)
                    return;

                if (value < 0)
                {
                    if (m_encOutput == null)
                        return;

                    m_encOutput = null;
                    return;
                }

                Encoding enc;

                try
                {
                    enc = Encoding.GetEncoding(value);
                }
                catch
                {
                    return;
                }

                m_encOutput = enc;
            }
        }

        public string ProcessName
        {
            get
            {
                try
                {
                    return m_proc.ProcessName;
                }
                catch
                {
                    return null;
                }
            }
        }

        public DateTime StartTime
        {
            get
            {
                try
                {
                    return m_proc.StartTime;
                }
                catch
                {
                    return UndefinedTimeValue;
                }
            }
        }

        /// <summary>
        /// Ignored while running or with no command; only a real change raises CmdLineChanged.
        /// </summary>
        public bool UseComSpec
        {
            get
            {
                return m_bUseComSpec;
            }
            set
            {
                if (IsRunning)
                    return;

                if (Command == null)
                    return;

                if (value == m_bUseComSpec)
                    return;

                m_bUseComSpec = value;

                RaiseCmdLineChangedEvent();
            }
        }

        #endregion Properties


        #region Events

        /// <summary>
        /// Raised on the listener thread, not on the thread that called Start.
        /// </summary>
        public event OutputLineEventHandler OutputLine;

        public event CmdLineChangedEventHandler CmdLineChanged;

        /// <summary>
        /// Raised on the starting thread, inside the lock, before the listener thread exists.
        /// </summary>
        public event StartedEventHandler Started;

        /// <summary>
        /// Raised from the Process Exited callback, after the listener thread has delivered all
        /// OutputLine events.
        /// </summary>
        public event ExitedEventHandler Exited;

        public event AbortedEventHandler Aborted;

        public event ClosedEventHandler Closed;

        #endregion Events


        #region Constructors

        public CommandLineProcess()
        {
            Init();
        }
        /// <summary>
        /// These constructors store the values untrimmed and raise no CmdLineChanged; DoStart sets
        /// the StartInfo file name again in any case.
        /// </summary>
        public CommandLineProcess(string command)
        {
            Init();
            m_proc.StartInfo.FileName = command;
            m_strCommand = command;
        }
        public CommandLineProcess(string command, string arguments)
        {
            Init();
            m_proc.StartInfo.FileName = command;
            m_proc.StartInfo.Arguments = arguments;
            m_strCommand = command;
            m_strArguments = arguments;
        }
        public CommandLineProcess(string command, string arguments, bool useComSpec)
        {
            Init();
            m_proc.StartInfo.FileName = command;
            m_proc.StartInfo.Arguments = arguments;
            m_strCommand = command;
            m_strArguments = arguments;
            m_bUseComSpec = useComSpec;
        }

        #endregion Constructors


        #region Public methods

        /// <summary>
        /// Returns false while running or without a command; otherwise returns the result of
        /// DoStart.
        /// </summary>
        public bool Start()
        {
            if (IsRunning)
                return false;

            if (Command == null)
                return false;

            return DoStart();
        }
        /// <summary>
        /// Goes through the Command setter, so the value is trimmed and Arguments and UseComSpec
        /// are cleared; a value equal to the current command ignoring case keeps them.
        /// </summary>
        public bool Start(string command)
        {
            if (IsRunning)
                return false;

            Command = command;
            if (Command == null)
                return false;

            return DoStart();
        }
        public bool Start(string command, bool useComSpec)
        {
            if (IsRunning)
                return false;

            if (command == null || command.Trim() == "")
            {
                // Clearing through the setter also resets the arguments and the interpreter flag.
                Command = null;
                return false;
            }

            // Unlike Start(string), these overloads store the command untrimmed and skip the
            // same-value check, so CmdLineChanged is always raised; this one runs it without
            // arguments.
            m_strCommand = command;
            m_strArguments = null;
            m_bUseComSpec = useComSpec;

            RaiseCmdLineChangedEvent();

            return DoStart();
        }
        /// <summary>
        /// Always runs the command directly, never through the interpreter.
        /// </summary>
        public bool Start(string command, string arguments)
        {
            if (IsRunning)
                return false;

            if (command == null || command.Trim() == "")
            {
                Command = null;
                return false;
            }

            m_strCommand = command;
            m_strArguments = arguments;
            m_bUseComSpec = false;

            RaiseCmdLineChangedEvent();

            return DoStart();
        }
        public bool Start(string command, string arguments, bool useComSpec)
        {
            if (IsRunning)
                return false;

            if (command == null || command.Trim() == "")
            {
                Command = null;
                return false;
            }

            m_strCommand = command;
            m_strArguments = arguments;
            m_bUseComSpec = useComSpec;

            RaiseCmdLineChangedEvent();

            return DoStart();
        }
        /// <summary>
        /// With the interpreter, m_proc is the interpreter itself, so a process named after the
        /// command is searched for. A single match is taken; from several matches, the earliest one
        /// started after the interpreter is taken; with no match, processes whose names begin with
        /// the command and are longer are searched the same way. If nothing is found, the
        /// interpreter is killed. Any exception returns false without raising Aborted.
        /// </summary>
        public bool Abort()
        {
            try
            {
                if (m_bUseComSpec)
                {
                    // Process names are compared as the system reports them, so the stored command
                    // text must equal such a name to match here.
                    Process[] processes = Process.GetProcessesByName(m_strCommand);
                    int n = processes.GetLength(0);
                    Process proc = null;
                    int nameLength = m_strCommand.Length;
                    if (n == 1)
                        proc = processes[0];
                    else if (n == 0)
                    {
                        Process[] allProcesses = Process.GetProcesses();
                        foreach (Process item in allProcesses)
                        {
                            // A process whose start time cannot be read, such as a protected
                            // system process, is passed over.
                            try
                            {
                                // Only processes started after the interpreter whose names extend
                                // the command, for example "ping6" for "ping", are candidates.
                                if (item.StartTime > m_proc.StartTime
                                    && item.ProcessName.Length > nameLength
                                    && item.ProcessName.Substring(0, nameLength) == m_strCommand)
                                {
                                    if (proc == null)
                                        proc = item;
                                    // Keeps the earliest start time seen so far among the
                                    // candidates.
                                    if (item.StartTime < proc.StartTime)
                                        proc = item;
                                }
                            }
                            catch
                            {
                            }
                        }
                    }
                    else
                    {
                        // Here a start time that cannot be read is not caught per process; the
                        // exception reaches the outer catch and Abort returns false.
                        foreach (Process item in processes)
                        {
                            if (item.StartTime > m_proc.StartTime)
                            {
                                if (proc == null)
                                    proc = item;
                                if (item.StartTime < proc.StartTime)
                                    proc = item;
                            }
                        }
                    }
                    if (proc != null)
                        proc.Kill();
                    else
                        m_proc.Kill();
                }
                else
                    m_proc.Kill();
            }
            catch
            {
                return false;
            }

            // Exited is raised separately by OnProcessExited when m_proc itself ends.
            RaiseAbortedEvent(DateTime.Now);

            return true;
        }
        /// <summary>
        /// Acts only after the process has ended and while its handle is still readable. After
        /// Process.Close, Handle throws and falls back to its undefined value, so a second Close
        /// returns false.
        /// </summary>
        public bool Close()
        {
            if (IsRunning)
                return false;

            if (Handle == UndefinedHandleValue)
                return false;

            try
            {
                m_proc.Close();
            }
            catch
            {
                return false;
            }

            RaiseClosedEvent(DateTime.Now);

            return true;
        }

        /// <summary>
        /// Returns a fixed type name, not the command line.
        /// </summary>
        public override string ToString()
        {
            return "norvaNix.CommandLineProcess";
        }

        #endregion Public methods


        #region Protected methods

        /// <summary>
        /// Redirects all three streams, which requires UseShellExecute to be false, hides any
        /// window, and hooks the Process Exited event, which only fires with EnableRaisingEvents
        /// set. It runs first in every constructor, after the field initializers, so m_proc exists
        /// but the command fields are not yet set.
        /// </summary>
        protected virtual void Init()
        {
            m_proc.StartInfo.CreateNoWindow = true;
            m_proc.StartInfo.RedirectStandardError = true;
            m_proc.StartInfo.RedirectStandardInput = true;
            m_proc.StartInfo.RedirectStandardOutput = true;
            m_proc.StartInfo.UseShellExecute = false;
            m_proc.StartInfo.ErrorDialog = false;

            m_proc.EnableRaisingEvents = true;
            m_proc.Exited += new EventHandler(OnProcessExited);

            // A negative code page from an override leaves output undecoded.
            if (DefaultOutputCodepage < 0)
            {
                m_encOutput = null;
                return;
            }

            try
            {
                m_encOutput = Encoding.GetEncoding(DefaultOutputCodepage);
            }
            catch
            {
                m_encOutput = null;
            }
        }

        /// <summary>
        /// With the interpreter, FileName becomes COMSPEC and StartInfo.Arguments is not touched;
        /// the command line is typed into standard input once the process is up. Any exception,
        /// including one from Process.Start, makes the method return false.
        /// </summary>
        protected virtual bool DoStart()
        {
            if (CommandLine == null)
                return false;

            try
            {
                if (m_bUseComSpec)
                    m_proc.StartInfo.FileName = Environment.GetEnvironmentVariable("COMSPEC");
                else
                {
                    m_proc.StartInfo.FileName = m_strCommand;
                    m_proc.StartInfo.Arguments = m_strArguments;
                }

                if (m_workingDirectory != null)
                    m_proc.StartInfo.WorkingDirectory = m_workingDirectory;

                // The process Exited handler waits on this lock, so it never runs before the
                // recording thread exists.
                lock (m_proc)
                {
                    // Process.Start returns false when no new process was started.
                    if (!m_proc.Start())
                        return false;

                    RaiseStartedEvent(StartTime);

                    StartOutputRecording();
                }

                // Written outside the lock. The listener drops interpreter echo up to the "echo
                // off" line and drops any line that is exactly "exit".
                if (m_bUseComSpec)
                {
                    m_proc.StandardInput.WriteLine(m_cstrEchoOff);
                    m_proc.StandardInput.WriteLine(CommandLine);
                    m_proc.StandardInput.WriteLine(m_cstrExit);
                }
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns false and leaves m_threadRec null when the thread cannot be created or started;
        /// DoStart does not check the result.
        /// </summary>
        protected virtual bool StartOutputRecording()
        {
            try
            {
                m_threadRec = new Thread(new ThreadStart(ReadProcessOutput));
                m_threadRec.Name = "CommandLineProcessListener";

                if (m_bUseComSpec)
                    m_bBlockDosOutput = true;

                m_threadRec.Start();

                return true;
            }
            catch
            {
                m_threadRec = null;
                return false;
            }
        }

        /// <summary>
        /// Aborts the listener if one is set and always clears the field. OnProcessExited calls
        /// this after Join, so the thread has normally finished already.
        /// </summary>
        protected virtual void StopOutputRecording()
        {
            if (m_threadRec == null)
                return;

            try
            {
                try
                {
                    m_threadRec.Abort();
                }
                catch
                {
                }
            }
            finally
            {
                m_threadRec = null;
            }
        }

        /// <summary>
        /// Runs on the listener thread until both redirected streams reach their end.
        /// </summary>
        protected virtual void ReadProcessOutput()
        {
            // Returns at once when no listener thread is recorded.
            if (m_threadRec == null)
                return;

            // Standard error is read to its end alongside standard output, so a child that fills
            // it never blocks.
            System.Threading.Tasks.Task<string> errText = m_proc.StandardError.ReadToEndAsync();

            // With no OutputLine listener the output is read to its end and thrown away, and
            // nothing is raised.
            if (OutputLine == null)
            {
                // Draining both streams lets the child finish writing and end instead of blocking
                // on a full pipe.
                m_proc.StandardOutput.ReadToEnd();
                // Waits so the error read has finished before this thread ends, which is what
                // OnProcessExited joins on.
                errText.Wait();
                return;
            }

            string strRead;

            try
            {
                // Standard output is reported to its end before standard error; stderr lines are
                // therefore always reported after every stdout line, whatever their real order.
                while ((strRead = m_proc.StandardOutput.ReadLine()) != null)
                {
                    if (m_bUseComSpec)
                    {
                        // While the command interpreter echoes its own prompt and the typed lines,
                        // output is dropped until the echoed "echo off", after its prompt, is seen;
                        // the lines after it are not echoed. The flag is set in
                        // StartOutputRecording before the thread starts so no early line slips
                        // through.
                        if (m_bBlockDosOutput)
                        {
                            // The echoed line is the prompt followed by "echo off", hence EndsWith
                            // rather than equality; that line is dropped as well.
                            if (strRead.EndsWith(m_cstrEchoOff))
                                m_bBlockDosOutput = false;
                            continue;
                        }
                        else if (strRead == m_cstrExit)
                            continue;
                    }

                    // When both encodings agree on ASCII, ASCII text comes out unchanged; any
                    // other character comes out as whatever the second encoding makes of the first
                    // encoding's bytes.
                    if (m_encOutput != null)
                    {
                        m_buffer = m_proc.StandardOutput.CurrentEncoding.GetBytes(strRead);
                        RaiseOutputLineEvent(OutputType.StdOut, m_encOutput.GetString(m_buffer));
                    }
                    else
                        RaiseOutputLineEvent(OutputType.StdOut, strRead);
                }
            }
            catch { }

            try
            {
                // Result waits for the read started at the top, so stderr lines are reported only
                // after the error stream has closed.
                System.IO.StringReader errReader = new System.IO.StringReader(errText.Result);
                while ((strRead = errReader.ReadLine()) != null)
                {
                    if (m_encOutput != null)
                    {
                        m_buffer = m_proc.StandardError.CurrentEncoding.GetBytes(strRead);
                        RaiseOutputLineEvent(OutputType.StdErr, m_encOutput.GetString(m_buffer));
                    }
                    else
                        RaiseOutputLineEvent(OutputType.StdErr, strRead);
                }
            }
            catch { }
        }

        /// <summary>
        /// This and the other Raise helpers call their handlers synchronously on the current
        /// thread, and only when at least one handler is attached.
        /// </summary>
        protected void RaiseAbortedEvent()
        {
            if (Aborted != null)
                Aborted(this, new AbortedEventArgs());
        }

        protected void RaiseAbortedEvent(DateTime time)
        {
            if (Aborted != null)
                Aborted(this, new AbortedEventArgs(time));
        }

        protected void RaiseOutputLineEvent(OutputType type)
        {
            if (OutputLine != null)
                OutputLine(this, new OutputLineEventArgs(type));
        }

        protected void RaiseOutputLineEvent(OutputType type, string text)
        {
            if (OutputLine != null)
                OutputLine(this, new OutputLineEventArgs(type, text));
        }

        protected void RaiseClosedEvent()
        {
            if (Closed != null)
                Closed(this, new ClosedEventArgs());
        }

        protected void RaiseClosedEvent(DateTime time)
        {
            if (Closed != null)
                Closed(this, new ClosedEventArgs(time));
        }

        protected void RaiseStartedEvent()
        {
            if (Started != null)
                Started(this, new StartedEventArgs());
        }

        protected void RaiseStartedEvent(DateTime time)
        {
            if (Started != null)
                Started(this, new StartedEventArgs(time));
        }

        protected void RaiseExitedEvent()
        {
            if (Exited != null)
                Exited(this, new ExitedEventArgs());
        }

        protected void RaiseExitedEvent(int code, DateTime time)
        {
            if (Exited != null)
                Exited(this, new ExitedEventArgs(code, time));
        }

        /// <summary>
        /// Sends the combined command line and interpreter flag as they stand after the change.
        /// </summary>
        protected void RaiseCmdLineChangedEvent()
        {
            if (CmdLineChanged != null)
                CmdLineChanged(this, new CmdLineChangedEventArgs(CommandLine, UseComSpec));
        }

        /// <summary>
        /// Handles the Process Exited callback. The exit time and code are read first; if either
        /// read throws, Exited is raised with empty args instead of the values.
        /// </summary>
        protected void OnProcessExited(object sender, EventArgs e)
        {
            int exitCode = UndefinedCodeValue;
            DateTime exitTime = UndefinedTimeValue;
            bool noArgs = true;

            try
            {
                exitTime = m_proc.ExitTime;
                exitCode = m_proc.ExitCode;
                noArgs = false;
            }
            catch
            {
                noArgs = true;
            }
            finally
            {
                // The recording thread reads the output to its end, so lines still buffered when
                // the process ends are read before Exited is raised; it is waited for here rather
                // than read a second time from this thread.
                lock (m_proc) { }
                if (m_threadRec != null)
                    m_threadRec.Join();

                // After Join the thread has ended, so this mainly clears m_threadRec for the next
                // run.
                StopOutputRecording();

                if (noArgs)
                    RaiseExitedEvent();
                else
                    RaiseExitedEvent(exitCode, exitTime);
            }
        }

        #endregion Protected methods
    }
}
