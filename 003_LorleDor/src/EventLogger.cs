using System;namespace LorleDor.Diagnostics

{
    /// <summary>
    /// LogAction to be used when logging to the Event log
    /// </summary>
    public class EventLogger : Logger
    {

        //Must escalate a trap to the Parent manager to be able to create the log source
        internal EventLogger() { }

        /// <summary>
        /// Create an event logger using the given source
        /// </summary>
        /// <param name="Source">Source name</param>
        public EventLogger(string Source)
        {
            try
            {
                // Checking for or creating an event source usually needs administrative rights;
                // any failure here is reported as ArgumentException.
                if (!System.Diagnostics.EventLog.SourceExists(Source))
                    System.Diagnostics.EventLog.CreateEventSource(Source, "Application");
            }
            catch (Exception ex)
            {
                throw new ArgumentException("Invalid Source Name, or Permission Denied", ex);
            }
            _Source = Source;
        }

        /// <summary>
        /// An instance made by the internal constructor keeps the empty source, so it skips the
        /// event log and only raises the write event.
        /// </summary>
        private string _Source = "";

        public override void WriteLine(LogEntryType Type, string Text)
        {
            // The entry type is ignored; every line is written with the event log's default type.
            if (!string.IsNullOrEmpty(_Source)) System.Diagnostics.EventLog.WriteEntry(_Source, Text);
            // The write event is raised even when the event log is not written.
            RaiseWriteLog(Text);
        }

        public override void WriteLine(LogEntryType Type, string Format, params object[] args)
        {
            string logThis = "";

            try
            {
                // Text with braces that don't match args makes string.Format throw, and the error
                // is rethrown.
                logThis = string.Format(Format, args);
                if (!string.IsNullOrEmpty(_Source)) System.Diagnostics.EventLog.WriteEntry(_Source, logThis);
                RaiseWriteLog(logThis);
            }
            catch (Exception ex)
            {                
                throw ex;
            }
        }

        public override void WriteException(Exception ex)
        {
            WriteLine(LogEntryType.Error, ex.ToString());
        }

        public override LogType Type
        {
            get { return LogType.EventLog; }
        }

        /// <summary>
        /// Exposes the source name, so a logger's configuration can be read back.
        /// </summary>
        public override string Settings
        {
            get { return _Source; }
        }

    }
}
