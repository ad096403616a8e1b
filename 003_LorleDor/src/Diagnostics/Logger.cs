/*
 * Each logger writes an entry to its own sink and then raises LogUpdated. All loggers share one
 * static Verbosity, and each concrete WriteLine checks it before writing anything. CreateLogger
 * picks the subclass from a LogType and a settings string, and Settings hands that string back, so
 * the pair can be stored and the logger made again.
 */
using System;
using System.IO;
using System.Net;

namespace LorleDor.Diagnostics
{
    /// <summary>
    /// Base of the loggers. Every entry written is raised through LogUpdated; entries whose type
    /// ranks above Verbosity are dropped.
    /// </summary>
    public abstract class Logger
    {
        /// <summary>
        /// Static, so one level governs every logger instance at once; it starts at Info.
        /// </summary>
        private static LogEntryType _verbosity = LogEntryType.Info;

        public static LogEntryType Verbosity
        {
            get { return _verbosity; }
            set { _verbosity = value; }
        }

        public event LoggerEventHandler LogUpdated;

        protected void RaiseWriteLog(string text)
        {
            // Copying the event to a local means a handler removed on another thread between the
            // null check and the call cannot cause a NullReferenceException.
            LoggerEventHandler eh = LogUpdated;
            if (eh != null) eh(this, new LoggerEventArgs(text));
        }

        public abstract void WriteLine(LogEntryType Type, string Text);

        public virtual void WriteLine(LogEntryType Type, string Format, params object[] args)
        {
            // Checking before string.Format means dropped entries are never formatted; the
            // overload called next checks the level again.
            if (Verbosity < Type) return;
            WriteLine(Type, string.Format(Format, args));
        }

        public virtual void WriteException(Exception ex)
        {
            // Logged at Error level, so it is dropped only when Verbosity ranks below Error.
            WriteLine(LogEntryType.Error, ex.ToString());
        }

        public abstract LogType Type { get; }

        /// <summary>
        /// What the logger needs to be made again (a file name, a URL, an event source).
        /// </summary>
        public abstract string Settings { get; }

        public static Logger CreateLogger(LogType type, string settings)
        {
            switch (type)
            {
                case LogType.DebugWindow: return new DebugLogger();
                case LogType.TextFile: return new TextLogger(settings);
                // An empty settings string uses the parameterless EventLogger.
                case LogType.EventLog: return string.IsNullOrEmpty(settings) ? new EventLogger() : new EventLogger(settings);
                case LogType.Web: return new WebLogger(settings);
                // Any LogType not listed above falls through to a NoLogger.
                default: return new NoLogger();
            }
        }
    }

    /// <summary>
    /// Writes to the debug output (a debugger's output window) and raises LogUpdated.
    /// </summary>
    public class DebugLogger : Logger
    {
        public override void WriteLine(LogEntryType Type, string Text)
        {
            if (Verbosity < Type) return;
            // The entry type's name is passed as the Debug category.
            System.Diagnostics.Debug.WriteLine(Text, Type.ToString());
            RaiseWriteLog(Text);
        }

        public override LogType Type { get { return LogType.DebugWindow; } }

        public override string Settings { get { return string.Empty; } }
    }

    /// <summary>
    /// Appends time-stamped entries to a text file.
    /// </summary>
    public class TextLogger : Logger
    {
        /// <summary>
        /// Static, so appends from every TextLogger instance and thread are serialized, even when
        /// they write to different files.
        /// </summary>
        private static readonly object fileLock = new object();
        private string _fileName = "";

        public TextLogger() { }

        public TextLogger(string FileName)
        {
            // Null is stored as "", so WriteLine needs only an empty check; with no file name,
            // entries are only raised through LogUpdated.
            _fileName = FileName ?? "";
        }

        public string FileName
        {
            get { return _fileName; }
            set { _fileName = value ?? ""; }
        }

        public override void WriteLine(LogEntryType Type, string Text)
        {
            if (Verbosity < Type) return;
            // Each line is a local timestamp, the type and the text, as in "<time> Error: text".
            if (!string.IsNullOrEmpty(_fileName))
                lock (fileLock) File.AppendAllText(_fileName, string.Format("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}{3}", DateTime.Now, Type, Text, Environment.NewLine));
            // Raised even when no file is set.
            RaiseWriteLog(Text);
        }

        public override LogType Type { get { return LogType.TextFile; } }

        public override string Settings { get { return _fileName; } }
    }

    /// <summary>
    /// Posts each entry to a web address for support to read; a failed post is dropped.
    /// </summary>
    public class WebLogger : Logger
    {
        private string _url = "";

        public WebLogger() { }

        public WebLogger(string Url)
        {
            _url = Url ?? "";
        }

        public string Url
        {
            get { return _url; }
            set { _url = value ?? ""; }
        }

        public override void WriteLine(LogEntryType Type, string Text)
        {
            if (Verbosity < Type) return;
            if (!string.IsNullOrEmpty(_url))
            {
                try
                {
                    // A blocking post with body "Type: Text"; only WebException is swallowed, and
                    // any other exception propagates to the caller.
                    using (WebClient client = new WebClient()) client.UploadString(_url, Type + ": " + Text);
                }
                catch (WebException) { }
            }
            // Raised whether the post succeeded or failed.
            RaiseWriteLog(Text);
        }

        public override LogType Type { get { return LogType.Web; } }

        public override string Settings { get { return _url; } }
    }
}
