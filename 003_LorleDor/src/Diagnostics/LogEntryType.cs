namespace LorleDor.Diagnostics
{
    /// <summary>
    /// Means of defining log entry type.
    /// </summary>
    public enum LogEntryType
    {
        /// <summary>
        /// Denotes highest level of importance for log entries.
        /// </summary>
        Error = 1,
        /// <summary>
        /// Denotes medium level of importance for log entries.
        /// </summary>
        Info,
        /// <summary>
        /// Denotes lowest level of importance for log entries.
        /// </summary>
        Extra
    }
}
