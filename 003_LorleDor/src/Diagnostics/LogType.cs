namespace LorleDor.Diagnostics
{
    /// <summary>
    /// Enumeration defining the types of logging that may be performed by Logger.
    /// </summary>
    public enum LogType
    {
        /// <summary>
        /// No log updates are performed. Log updates will be ignored.
        /// </summary>
        None,
        /// <summary>
        /// Logged messages will be returned by LogUpdated events, allowing messages to be 
        /// displayed to registered event handlers such as a Debug window.
        /// </summary>
        DebugWindow,
        /// <summary>
        /// Logged messages will be written to a text file only.
        /// </summary>
        TextFile,
        /// <summary>
        /// Logged messages will be written to Microsoft's EventLog only.
        /// </summary>
        EventLog,
        /// <summary>
        /// Logged messages will be sent to the server, and available to LorleDor
        /// support, only.
        /// </summary>
        Web
    }
}
